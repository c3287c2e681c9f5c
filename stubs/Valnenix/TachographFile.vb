' Stand-in for the maker's Valnenix library: TachographFile tells a tachograph download's kind and names it.
'
' Layout read (EU 3821/85 Annex 1B, 2016/799 Annex 1C):
' - Vehicle unit download: byte 0 = 76h, byte 1 = transfer type 01h..05h. For the overview transfer (76h 01h)
'   the data after the 2-byte header is member state certificate (194 bytes), VU certificate (194 bytes),
'   then the VIN (17 ASCII bytes), i.e. the VIN is at bytes 390..406 of the content.
' - Card download: the whole content is a run of elementary files, each: file ID (2 bytes, big-endian),
'   kind (1 byte: 00h data, 01h signature, 02h/03h the generation-2 equivalents), length (2 bytes,
'   big-endian), data. Data file 0501h (Application Identification) byte 0 is the card type:
'   1 driver, 2 workshop, 3 control, 4 company. Data file 0520h (Identification) byte 0 is the issuing
'   member state and bytes 1..16 the card number (ASCII). The first data file of each ID counts.

Namespace Valnenix.Files

    Public Class TachographFile

        Private _type As Types = Types.Unknown
        ' Card type byte from file 0501h (1 driver, 2 workshop, 3 control, 4 company); 0 when not a card.
        Private _cardType As Integer = 0
        ' Card number or VIN; empty when the content does not carry it.
        Private _identifier As String = ""

        Public Sub New(content As Byte())
            Try
                If content Is Nothing OrElse content.Length = 0 Then Return
                If content.Length >= 2 AndAlso content(0) = &H76 AndAlso content(1) >= &H1 AndAlso content(1) <= &H5 Then
                    _type = Types.VehicleUnitRecord
                    If content(1) = &H1 Then _identifier = ReadText(content, 2 + 194 + 194, 17)
                Else
                    ReadCard(content)
                End If
            Catch
                _type = Types.Unknown
                _cardType = 0
                _identifier = ""
            End Try
        End Sub

        Public ReadOnly Property Type As Types
            Get
                Return _type
            End Get
        End Property

        Public Function GetFileName(time As Date, convention As Integer) As String
            Dim invariant = Global.System.Globalization.CultureInfo.InvariantCulture
            Select Case convention
                Case 1
                    ' Kind word, time, identifier: Driver_20240315143000_DRV0000000001000.ddd
                    Return KindWord() & "_" & time.ToString("yyyyMMddHHmmss", invariant) & "_" & _identifier & ".ddd"
                Case 2
                    ' Identifier, day-first time, kind word in capitals: DRV0000000001000_15-03-2024_143000_DRIVER.TGD
                    Return _identifier & "_" & time.ToString("dd-MM-yyyy_HHmmss", invariant) & "_" & KindWord().ToUpperInvariant() & ".TGD"
                Case Else
                    ' 0 (and any other number): C or V, identifier, time to the minute: C_DRV0000000001000_20240315_1430.DDD
                    Return KindLetter() & "_" & _identifier & "_" & time.ToString("yyyyMMdd_HHmm", invariant) & ".DDD"
            End Select
        End Function

        Private Sub ReadCard(content As Byte())
            Dim cardType As Integer = -1
            Dim number As String = ""
            Dim offset As Integer = 0
            Do While offset < content.Length
                If content.Length - offset < 5 Then Return
                Dim fileId As Integer = (CInt(content(offset)) << 8) Or content(offset + 1)
                Dim kind As Integer = content(offset + 2)
                Dim length As Integer = (CInt(content(offset + 3)) << 8) Or content(offset + 4)
                offset += 5
                If length > content.Length - offset Then Return
                Select Case kind
                    Case &H0, &H2
                        If fileId = &H501 AndAlso cardType < 0 AndAlso length >= 1 Then cardType = content(offset)
                        If fileId = &H520 AndAlso number.Length = 0 AndAlso length >= 17 Then number = ReadText(content, offset + 1, 16)
                    Case &H1, &H3
                    Case Else
                        Return
                End Select
                offset += length
            Loop
            Select Case cardType
                Case 1
                    _type = Types.CardDriverActivity
                Case 2
                    _type = Types.CardWorkshop
                Case 3, 4
                    _type = Types.CardTachographData
                Case Else
                    Return
            End Select
            _cardType = cardType
            _identifier = number
        End Sub

        ' ASCII text at offset, spaces and NULs trimmed, anything but letters, digits and '-' made '_';
        ' empty when the bytes are not all there.
        Private Shared Function ReadText(content As Byte(), offset As Integer, count As Integer) As String
            If offset < 0 OrElse content.Length - offset < count Then Return ""
            Dim text = New Global.System.Text.StringBuilder(count)
            For i = offset To offset + count - 1
                text.Append(ChrW(content(i)))
            Next
            Dim trimmed = text.ToString().Trim(" "c, ChrW(0))
            Dim safe = New Global.System.Text.StringBuilder(trimmed.Length)
            For Each c In trimmed
                If (c >= "A"c AndAlso c <= "Z"c) OrElse (c >= "a"c AndAlso c <= "z"c) OrElse (c >= "0"c AndAlso c <= "9"c) OrElse c = "-"c Then
                    safe.Append(c)
                Else
                    safe.Append("_"c)
                End If
            Next
            Return safe.ToString()
        End Function

        Private Function KindLetter() As String
            Select Case _type
                Case Types.VehicleUnitRecord
                    Return "V"
                Case Types.Unknown
                    Return "X"
                Case Else
                    Return "C"
            End Select
        End Function

        Private Function KindWord() As String
            Select Case _type
                Case Types.VehicleUnitRecord
                    Return "Vehicle"
                Case Types.CardDriverActivity
                    Return "Driver"
                Case Types.CardWorkshop
                    Return "Workshop"
                Case Types.CardTachographData
                    Return If(_cardType = 3, "Control", "Company")
                Case Else
                    Return "Unknown"
            End Select
        End Function

    End Class

End Namespace
