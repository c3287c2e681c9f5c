' Wraps a SOAP web service in the digiCentral.Website namespace as one client class, Service,
' whose endpoint comes from the application settings. Each remote operation has a blocking method
' and two Async overloads. The blocking method calls Invoke and unpacks the returned object array
' by position. The Async overloads call InvokeAsync and, on completion, raise a typed event
' carrying a matching CompletedEventArgs object that keeps the same array and throws any stored
' error or cancellation before a property is read. A private flag records whether default
' credentials were chosen by the caller or turned on by the constructor, so that moving Url off a
' localhost endpoint drops them only in the second case.
Option Strict Off
Option Explicit On


Namespace digiCentral.UpgradeService
    
    ''' <summary>
    ''' The binding name and namespace here pair with the SoapDocumentMethod attributes on each
    ''' operation below. DebuggerStepThrough makes the debugger step over these members instead of
    ''' into them.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ServiceSoap", [Namespace]:="digiCentral.Website")>  _
    Public Class Service
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' One cached completion callback per operation, created on the first async call and reused
        ''' afterwards; InvokeAsync calls it when that operation finishes.
        ''' </summary>
        Private IsApplicationUpgradeAvailableOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion callback for GetApplicationUpgradeAsync, built on its first call.
        ''' </summary>
        Private GetApplicationUpgradeOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion callback for GetApplicationUpgradeChecksumAsync, built on its first call.
        ''' </summary>
        Private GetApplicationUpgradeChecksumOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion callback for IsFirmwareUpgradeAvailableAsync, built on its first call.
        ''' </summary>
        Private IsFirmwareUpgradeAvailableOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion callback for GetFirmwareUpgradeAsync, built on its first call.
        ''' </summary>
        Private GetFirmwareUpgradeOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion callback for GetFirmwareFilenameAsync, built on its first call.
        ''' </summary>
        Private GetFirmwareFilenameOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' False only while default credentials are on because the constructor saw a local URL. Any
        ''' assignment through the shadowing UseDefaultCredentials property, or a non-local URL at
        ''' construction, makes it true, and the Url setter then leaves credentials alone.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Sub New()
            ' The base constructor must run before Url is assigned, since the setter reads
            ' MyBase.Url.
            MyBase.New
            ' This assignment goes through the shadowing Url setter below, so its credential check
            ' also runs for this first value.
            Me.Url = My.MySettings.Default.digiCentral_Archive_Sync_digiCentral_Upgrades_Service
            ' A localhost endpoint on port 1024 or above gets default credentials automatically.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' This goes through the shadowing setter, which sets the flag to true. The next
                ' line must come after it to reset the flag to false; in the other order the flag
                ' would end up true and a later Url change would never drop these credentials.
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For a non-local endpoint the flag is set so that later Url changes never touch
                ' the credential setting.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows hides the base property, so only assignments made through a reference typed as
        ''' Service reach this setter. An assignment through a base-class reference skips the
        ''' credential reset.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Example: the object is built for localhost on port 8080, so credentials are on
                ' and the flag is false. Setting Url to a remote host makes all three tests true
                ' and turns the credentials off. If the caller had set UseDefaultCredentials at
                ' any point, the flag is true and nothing changes.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' The base property is set directly so the flag stays false. Going through the
                    ' shadowing setter would mark this internal change as the caller's choice.
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Any assignment marks the choice as explicit, including setting it to false, so the Url
        ''' setter will no longer override it.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        '''<remarks/>
        Public Event IsApplicationUpgradeAvailableCompleted As IsApplicationUpgradeAvailableCompletedEventHandler
        
        '''<remarks/>
        Public Event GetApplicationUpgradeCompleted As GetApplicationUpgradeCompletedEventHandler
        
        '''<remarks/>
        Public Event GetApplicationUpgradeChecksumCompleted As GetApplicationUpgradeChecksumCompletedEventHandler
        
        '''<remarks/>
        Public Event IsFirmwareUpgradeAvailableCompleted As IsFirmwareUpgradeAvailableCompletedEventHandler
        
        '''<remarks/>
        Public Event GetFirmwareUpgradeCompleted As GetFirmwareUpgradeCompletedEventHandler
        
        '''<remarks/>
        Public Event GetFirmwareFilenameCompleted As GetFirmwareFilenameCompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("digiCentral.Website/IsApplicationUpgradeAvailable", RequestNamespace:="digiCentral.Website", ResponseNamespace:="digiCentral.Website", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function IsApplicationUpgradeAvailable(ByVal applicationTitle As String, ByVal major As Byte, ByVal minor As Byte) As Boolean
            ' Invoke uses the method name to find this method's SOAP attribute. The argument array
            ' must follow the signature's order. results(0) holds the service's return value,
            ' which is cast to Boolean here.
            Dim results() As Object = Me.Invoke("IsApplicationUpgradeAvailable", New Object() {applicationTitle, major, minor})
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub IsApplicationUpgradeAvailableAsync(ByVal applicationTitle As String, ByVal major As Byte, ByVal minor As Byte)
            ' Forwards with no user state, so the completion event's UserState is Nothing.
            Me.IsApplicationUpgradeAvailableAsync(applicationTitle, major, minor, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub IsApplicationUpgradeAvailableAsync(ByVal applicationTitle As String, ByVal major As Byte, ByVal minor As Byte, ByVal userState As Object)
            ' The delegate is created once and then reused by every later call to this method.
            If (Me.IsApplicationUpgradeAvailableOperationCompleted Is Nothing) Then
                Me.IsApplicationUpgradeAvailableOperationCompleted = AddressOf Me.OnIsApplicationUpgradeAvailableOperationCompleted
            End If
            ' userState travels with the call, comes back in the event args, and is the key
            ' CancelAsync uses to cancel this call. The callback runs through the synchronization
            ' context captured when the call starts, for example the UI thread.
            Me.InvokeAsync("IsApplicationUpgradeAvailable", New Object() {applicationTitle, major, minor}, Me.IsApplicationUpgradeAvailableOperationCompleted, userState)
        End Sub
        
        Private Sub OnIsApplicationUpgradeAvailableOperationCompleted(ByVal arg As Object)
            ' This reads the hidden delegate field that Visual Basic creates for the event. With
            ' no handler attached, the result and any error are dropped without notice.
            If (Not (Me.IsApplicationUpgradeAvailableCompletedEvent) Is Nothing) Then
                ' arg is the InvokeCompletedEventArgs that InvokeAsync passes to its callback; its
                ' Results array is handed to the typed args unchanged.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent IsApplicationUpgradeAvailableCompleted(Me, New IsApplicationUpgradeAvailableCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("digiCentral.Website/GetApplicationUpgrade", RequestNamespace:="digiCentral.Website", ResponseNamespace:="digiCentral.Website", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetApplicationUpgrade(ByVal applicationTitle As String, ByVal major As Byte, ByVal minor As Byte, ByRef newMajor As Byte, ByRef newMinor As Byte) As String
            ' Only the three input values are sent; the incoming values of the ByRef newMajor and
            ' newMinor are ignored.
            Dim results() As Object = Me.Invoke("GetApplicationUpgrade", New Object() {applicationTitle, major, minor})
            ' The response array is positional: 0 is the return value, then the ByRef parameters
            ' in signature order, so newMajor is 1 and newMinor is 2.
            newMajor = CType(results(1),Byte)
            newMinor = CType(results(2),Byte)
            ' Returned after the ByRef outputs are filled, so callers can read all three together.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetApplicationUpgradeAsync(ByVal applicationTitle As String, ByVal major As Byte, ByVal minor As Byte)
            ' Same as the overload below with a user state of Nothing.
            Me.GetApplicationUpgradeAsync(applicationTitle, major, minor, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetApplicationUpgradeAsync(ByVal applicationTitle As String, ByVal major As Byte, ByVal minor As Byte, ByVal userState As Object)
            ' The delegate is created once and then reused by every later call to this method.
            If (Me.GetApplicationUpgradeOperationCompleted Is Nothing) Then
                Me.GetApplicationUpgradeOperationCompleted = AddressOf Me.OnGetApplicationUpgradeOperationCompleted
            End If
            ' Results reach GetApplicationUpgradeCompletedEventArgs, which exposes newMajor and
            ' newMinor as properties instead of ByRef parameters.
            Me.InvokeAsync("GetApplicationUpgrade", New Object() {applicationTitle, major, minor}, Me.GetApplicationUpgradeOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetApplicationUpgradeOperationCompleted(ByVal arg As Object)
            ' No handler means the outcome, including any error, is discarded.
            If (Not (Me.GetApplicationUpgradeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetApplicationUpgradeCompleted(Me, New GetApplicationUpgradeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("digiCentral.Website/GetApplicationUpgradeChecksum", RequestNamespace:="digiCentral.Website", ResponseNamespace:="digiCentral.Website", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetApplicationUpgradeChecksum(ByVal applicationTitle As String, ByVal major As Byte, ByVal minor As Byte, ByRef newMajor As Byte, ByRef newMinor As Byte, ByRef fileChecksum As String) As String
            ' Only three inputs are sent; the checksum comes back as a fourth response element.
            Dim results() As Object = Me.Invoke("GetApplicationUpgradeChecksum", New Object() {applicationTitle, major, minor})
            newMajor = CType(results(1),Byte)
            newMinor = CType(results(2),Byte)
            ' Position 3 follows newMajor at 1 and newMinor at 2, matching the ByRef order in the
            ' signature.
            fileChecksum = CType(results(3),String)
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetApplicationUpgradeChecksumAsync(ByVal applicationTitle As String, ByVal major As Byte, ByVal minor As Byte)
            ' Same as the overload below with a user state of Nothing.
            Me.GetApplicationUpgradeChecksumAsync(applicationTitle, major, minor, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetApplicationUpgradeChecksumAsync(ByVal applicationTitle As String, ByVal major As Byte, ByVal minor As Byte, ByVal userState As Object)
            ' The delegate is created once and then reused by every later call to this method.
            If (Me.GetApplicationUpgradeChecksumOperationCompleted Is Nothing) Then
                Me.GetApplicationUpgradeChecksumOperationCompleted = AddressOf Me.OnGetApplicationUpgradeChecksumOperationCompleted
            End If
            ' The checksum and version outputs are read later from the event args' fileChecksum,
            ' newMajor and newMinor properties.
            Me.InvokeAsync("GetApplicationUpgradeChecksum", New Object() {applicationTitle, major, minor}, Me.GetApplicationUpgradeChecksumOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetApplicationUpgradeChecksumOperationCompleted(ByVal arg As Object)
            ' No handler means the outcome, including any error, is discarded.
            If (Not (Me.GetApplicationUpgradeChecksumCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetApplicationUpgradeChecksumCompleted(Me, New GetApplicationUpgradeChecksumCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("digiCentral.Website/IsFirmwareUpgradeAvailable", RequestNamespace:="digiCentral.Website", ResponseNamespace:="digiCentral.Website", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function IsFirmwareUpgradeAvailable(ByVal serialNumber As String, ByVal major As Byte, ByVal minor As Byte, ByVal build As Char, ByVal languageMajor As Byte, ByVal languageMinor As Byte) As Boolean
            ' Six values are sent in signature order, with build as a single Char; the firmware
            ' calls all share this parameter list.
            Dim results() As Object = Me.Invoke("IsFirmwareUpgradeAvailable", New Object() {serialNumber, major, minor, build, languageMajor, languageMinor})
            ' results(0) is the only response value for this operation.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub IsFirmwareUpgradeAvailableAsync(ByVal serialNumber As String, ByVal major As Byte, ByVal minor As Byte, ByVal build As Char, ByVal languageMajor As Byte, ByVal languageMinor As Byte)
            ' Same as the overload below with a user state of Nothing.
            Me.IsFirmwareUpgradeAvailableAsync(serialNumber, major, minor, build, languageMajor, languageMinor, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub IsFirmwareUpgradeAvailableAsync(ByVal serialNumber As String, ByVal major As Byte, ByVal minor As Byte, ByVal build As Char, ByVal languageMajor As Byte, ByVal languageMinor As Byte, ByVal userState As Object)
            ' The delegate is created once and then reused by every later call to this method.
            If (Me.IsFirmwareUpgradeAvailableOperationCompleted Is Nothing) Then
                Me.IsFirmwareUpgradeAvailableOperationCompleted = AddressOf Me.OnIsFirmwareUpgradeAvailableOperationCompleted
            End If
            ' The argument array must keep the same order as the blocking
            ' IsFirmwareUpgradeAvailable.
            Me.InvokeAsync("IsFirmwareUpgradeAvailable", New Object() {serialNumber, major, minor, build, languageMajor, languageMinor}, Me.IsFirmwareUpgradeAvailableOperationCompleted, userState)
        End Sub
        
        Private Sub OnIsFirmwareUpgradeAvailableOperationCompleted(ByVal arg As Object)
            ' No handler means the outcome, including any error, is discarded.
            If (Not (Me.IsFirmwareUpgradeAvailableCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent IsFirmwareUpgradeAvailableCompleted(Me, New IsFirmwareUpgradeAvailableCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("digiCentral.Website/GetFirmwareUpgrade", RequestNamespace:="digiCentral.Website", ResponseNamespace:="digiCentral.Website", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetFirmwareUpgrade(ByVal serialNumber As String, ByVal major As Byte, ByVal minor As Byte, ByVal build As Char, ByVal languageMajor As Byte, ByVal languageMinor As Byte) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' The base64Binary attribute on the return type makes the response text decode into a
            ' Byte array.
            Dim results() As Object = Me.Invoke("GetFirmwareUpgrade", New Object() {serialNumber, major, minor, build, languageMajor, languageMinor})
            ' The whole payload is returned as one array held in memory.
            Return CType(results(0),Byte())
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetFirmwareUpgradeAsync(ByVal serialNumber As String, ByVal major As Byte, ByVal minor As Byte, ByVal build As Char, ByVal languageMajor As Byte, ByVal languageMinor As Byte)
            ' Same as the overload below with a user state of Nothing.
            Me.GetFirmwareUpgradeAsync(serialNumber, major, minor, build, languageMajor, languageMinor, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetFirmwareUpgradeAsync(ByVal serialNumber As String, ByVal major As Byte, ByVal minor As Byte, ByVal build As Char, ByVal languageMajor As Byte, ByVal languageMinor As Byte, ByVal userState As Object)
            ' The delegate is created once and then reused by every later call to this method.
            If (Me.GetFirmwareUpgradeOperationCompleted Is Nothing) Then
                Me.GetFirmwareUpgradeOperationCompleted = AddressOf Me.OnGetFirmwareUpgradeOperationCompleted
            End If
            ' The decoded bytes arrive through GetFirmwareUpgradeCompletedEventArgs.Result.
            Me.InvokeAsync("GetFirmwareUpgrade", New Object() {serialNumber, major, minor, build, languageMajor, languageMinor}, Me.GetFirmwareUpgradeOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetFirmwareUpgradeOperationCompleted(ByVal arg As Object)
            ' No handler means the outcome, including any error, is discarded.
            If (Not (Me.GetFirmwareUpgradeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetFirmwareUpgradeCompleted(Me, New GetFirmwareUpgradeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("digiCentral.Website/GetFirmwareFilename", RequestNamespace:="digiCentral.Website", ResponseNamespace:="digiCentral.Website", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetFirmwareFilename(ByVal serialNumber As String, ByVal major As Byte, ByVal minor As Byte, ByVal build As Char, ByVal languageMajor As Byte, ByVal languageMinor As Byte) As String
            ' Takes the same six inputs as GetFirmwareUpgrade and returns a String from
            ' results(0).
            Dim results() As Object = Me.Invoke("GetFirmwareFilename", New Object() {serialNumber, major, minor, build, languageMajor, languageMinor})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetFirmwareFilenameAsync(ByVal serialNumber As String, ByVal major As Byte, ByVal minor As Byte, ByVal build As Char, ByVal languageMajor As Byte, ByVal languageMinor As Byte)
            ' Same as the overload below with a user state of Nothing.
            Me.GetFirmwareFilenameAsync(serialNumber, major, minor, build, languageMajor, languageMinor, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetFirmwareFilenameAsync(ByVal serialNumber As String, ByVal major As Byte, ByVal minor As Byte, ByVal build As Char, ByVal languageMajor As Byte, ByVal languageMinor As Byte, ByVal userState As Object)
            ' The delegate is created once and then reused by every later call to this method.
            If (Me.GetFirmwareFilenameOperationCompleted Is Nothing) Then
                Me.GetFirmwareFilenameOperationCompleted = AddressOf Me.OnGetFirmwareFilenameOperationCompleted
            End If
            ' The argument array must keep the same order as the blocking GetFirmwareFilename.
            Me.InvokeAsync("GetFirmwareFilename", New Object() {serialNumber, major, minor, build, languageMajor, languageMinor}, Me.GetFirmwareFilenameOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetFirmwareFilenameOperationCompleted(ByVal arg As Object)
            ' No handler means the outcome, including any error, is discarded.
            If (Not (Me.GetFirmwareFilenameCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetFirmwareFilenameCompleted(Me, New GetFirmwareFilenameCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Cancels the pending async call started with this userState. Its completion event
            ' then reports Cancelled, and reading Result throws.
            MyBase.CancelAsync(userState)
        End Sub
        
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Nothing or an empty URL counts as not local, so the constructor and setter take the
            ' non-local path.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' A relative or malformed string makes the Uri constructor throw UriFormatException,
            ' which reaches the constructor or the Url setter.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class IsApplicationUpgradeAvailableCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' The Results array from InvokeCompletedEventArgs, with the same positions the blocking
        ''' method reads.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The base class stores the error, the cancelled flag and the user state that
            ' RaiseExceptionIfNecessary checks.
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                ' Throws a TargetInvocationException wrapping the stored error, or
                ' InvalidOperationException if the call was cancelled, so the cast only runs after
                ' a successful call.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetApplicationUpgradeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' The response array: 0 is the download result, 1 is newMajor, 2 is newMinor.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Built only by Service's completion callback.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Every property checks for error or cancellation first, so none can read a
                ' missing array.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property newMajor() As Byte
            Get
                Me.RaiseExceptionIfNecessary
                ' Position 1 matches the blocking method's newMajor output.
                Return CType(Me.results(1),Byte)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property newMinor() As Byte
            Get
                Me.RaiseExceptionIfNecessary
                ' Position 2 matches the blocking method's newMinor output.
                Return CType(Me.results(2),Byte)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetApplicationUpgradeChecksumCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' The response array: 0 result, 1 newMajor, 2 newMinor, 3 fileChecksum.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The base class stores the error, the cancelled flag and the user state for the
            ' checks below.
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Throws the stored error or a cancellation error before the cast.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property newMajor() As Byte
            Get
                Me.RaiseExceptionIfNecessary
                ' Position 1 matches the blocking method's newMajor output.
                Return CType(Me.results(1),Byte)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property newMinor() As Byte
            Get
                Me.RaiseExceptionIfNecessary
                ' Position 2 matches the blocking method's newMinor output.
                Return CType(Me.results(2),Byte)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property fileChecksum() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' Position 3 matches the ByRef fileChecksum of the blocking method.
                Return CType(Me.results(3),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class IsFirmwareUpgradeAvailableCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds one element, the Boolean answer, at position 0.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The base class stores the error, the cancelled flag and the user state for the check
            ' below.
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                ' Throws the stored error or a cancellation error before the cast.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetFirmwareUpgradeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the decoded byte array at position 0.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The base class stores the error, the cancelled flag and the user state for the check
            ' below.
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Byte()
            Get
                ' Throws the stored error or a cancellation error before the cast.
                Me.RaiseExceptionIfNecessary
                ' Returns the stored array, so changes made by one handler are seen by any other
                ' handler of the same event.
                Return CType(Me.results(0),Byte())
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub IsApplicationUpgradeAvailableCompletedEventHandler(ByVal sender As Object, ByVal e As IsApplicationUpgradeAvailableCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub GetApplicationUpgradeCompletedEventHandler(ByVal sender As Object, ByVal e As GetApplicationUpgradeCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub GetApplicationUpgradeChecksumCompletedEventHandler(ByVal sender As Object, ByVal e As GetApplicationUpgradeChecksumCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub IsFirmwareUpgradeAvailableCompletedEventHandler(ByVal sender As Object, ByVal e As IsFirmwareUpgradeAvailableCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub GetFirmwareUpgradeCompletedEventHandler(ByVal sender As Object, ByVal e As GetFirmwareUpgradeCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub GetFirmwareFilenameCompletedEventHandler(ByVal sender As Object, ByVal e As GetFirmwareFilenameCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetFirmwareFilenameCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the returned string at position 0.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The base class stores the error, the cancelled flag and the user state for the check
            ' below.
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Throws the stored error or a cancellation error before the cast.
                Me.RaiseExceptionIfNecessary
                ' Position 0 is the return value of the GetFirmwareFilename operation.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
End Namespace
