' Stand-in for the maker's Valnenix library: ByteArray reads big-endian numbers, times and slices from a byte array.

Namespace Valnenix.System

    Public Class ByteArray

        Private ReadOnly _bytes As Byte()

        Public Sub New(bytes As Byte())
            If bytes Is Nothing Then Throw New Global.System.ArgumentNullException(NameOf(bytes))
            _bytes = bytes
        End Sub

        Public ReadOnly Property Length As Integer
            Get
                Return _bytes.Length
            End Get
        End Property

        ' Four bytes at offset, most significant first.
        Public Function ToInt32(offset As Integer) As Integer
            CheckRange(offset, 4)
            Return (CInt(_bytes(offset)) << 24) Or (CInt(_bytes(offset + 1)) << 16) Or (CInt(_bytes(offset + 2)) << 8) Or CInt(_bytes(offset + 3))
        End Function

        ' Four bytes at offset, most significant first: unsigned seconds since 1970-01-01 00:00 UTC (TimeReal).
        Public Function ToTimeReal(offset As Integer) As Date
            CheckRange(offset, 4)
            Dim seconds As UInteger = (CUInt(_bytes(offset)) << 24) Or (CUInt(_bytes(offset + 1)) << 16) Or (CUInt(_bytes(offset + 2)) << 8) Or CUInt(_bytes(offset + 3))
            Return New Date(1970, 1, 1, 0, 0, 0, Global.System.DateTimeKind.Utc).AddSeconds(seconds)
        End Function

        ' A copy of count bytes starting at offset.
        Public Function Subbyte(offset As Integer, count As Integer) As Byte()
            CheckRange(offset, count)
            Dim result(count - 1) As Byte
            Global.System.Array.Copy(_bytes, offset, result, 0, count)
            Return result
        End Function

        Private Sub CheckRange(offset As Integer, count As Integer)
            If offset < 0 OrElse count < 0 OrElse offset > _bytes.Length - count Then
                Throw New Global.System.ArgumentOutOfRangeException(NameOf(offset))
            End If
        End Sub

    End Class

End Namespace
