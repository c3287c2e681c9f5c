''' <summary>
''' How an account identifies itself to its proxy server.
''' </summary>
Public Enum ProxyIdentificationMethods
    None = 0
    [Default] = 1
    Specific = 2
End Enum
