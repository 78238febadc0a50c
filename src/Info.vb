' Shows device information in a form, read only when the update button is clicked. Infoupdate
' opens the port named in fmComPort through Main, reads a fixed sequence of parameters and values,
' and builds InfoText line by line using labels from the Dictionary resources. Any open or read
' that does not return IRDAOK jumps to SoftFail, which shows an ErrorBox. Both exits close the
' port, and Beschriftung sets the translated captions when the form loads.
Imports System.Resources
Public Class Info
    Dim LongId, ShortId As Integer
    ''' <summary>
    ''' Status that Main's open and read calls return on success; Infoupdate compares every call
    ''' against this value.
    ''' </summary>
    Private Shared IRDAOK As Byte = 1
    Private Shared IRDAFailed As Byte = 0

    Public Sub Beschriftung()
        ' Captions come from the resources tied to the Dictionary type, so GetString follows the
        ' current UI culture.
        Dim rm As ResourceManager = New ResourceManager(GetType(Dictionary))
        Me.Text = rm.GetString("lbInfo")
        fmUpdate.Text = rm.GetString("lbUpdate")
    End Sub

    Private Sub Info_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Only captions are set on load; device data is read only when fmUpdate is clicked.
        Call Beschriftung()
    End Sub

    Sub Infoupdate()
        Dim serial1, serial2, serial3, serial4, firmware, temp7, temp8, temp9 As Integer
        Dim errbox As ErrorBox
        Dim rm As ResourceManager = New ResourceManager(GetType(Dictionary))

        ' The port must be open before any read below; if opening fails, control goes straight to
        ' SoftFail.
        If Main.ComPortOpen(Me.fmComPort.Text, ShortId, LongId) <> IRDAOK Then GoTo SoftFail

        If Main.IRDAReadParameter(20, temp9) <> IRDAOK Then GoTo SoftFail
        If Main.IRDAReadParameter(21, temp8) <> IRDAOK Then GoTo SoftFail
        ' This is an assignment, not an append, so each update restarts the text here. If a
        ' failure jumps out earlier, the previous text stays. Numbers are zero-padded to five
        ' digits (42 becomes 00042), and parameter 21 is printed before parameter 20.
        InfoText.Text = rm.GetString("lbFabNr") & ": " & Format(temp8, "00000")
        InfoText.Text += " " & Format(temp9, "00000")

        If Main.IRDAReadParameter(27, temp9) <> IRDAOK Then GoTo SoftFail
        If Main.IRDAReadParameter(28, temp8) <> IRDAOK Then GoTo SoftFail
        InfoText.Text = InfoText.Text & vbCrLf & rm.GetString("lbElFabNr") & ": " & Format(temp8, "00000")
        InfoText.Text += " " & Format(temp9, "00000")

        If Main.IRDAReadParameter(48, serial1) <> IRDAOK Then GoTo SoftFail
        If Main.IRDAReadParameter(49, serial2) <> IRDAOK Then GoTo SoftFail
        If Main.IRDAReadParameter(58, serial3) <> IRDAOK Then GoTo SoftFail
        If Main.IRDAReadParameter(59, serial4) <> IRDAOK Then GoTo SoftFail
        ' Printed only when all four parts are nonzero; each part is shown in hexadecimal, so 255
        ' appears as FF.
        If serial1 <> 0 And serial2 <> 0 And serial3 <> 0 And serial4 <> 0 Then
            InfoText.Text = InfoText.Text & vbCrLf & rm.GetString("lbElSerie") & ": " & Hex(serial1) & "-" & Hex(serial2) & "-" & Hex(serial3) & "-" & Hex(serial4)
        End If

        If Main.IRDAReadValue(24, firmware) <> IRDAOK Then GoTo SoftFail
        InfoText.Text = InfoText.Text & vbCrLf & "Firmware: " & Main.FirmwareToString(firmware)

        ' The firmware value decides both whether the SMARTCODE line appears and where the feature
        ' mask below comes from.
        If firmware >= Main.Firmware_Smartcodes Then
            If Main.IRDAReadParameter(97, temp7) <> IRDAOK Then GoTo SoftFail
            If Main.IRDAReadParameter(98, temp8) <> IRDAOK Then GoTo SoftFail
            If Main.IRDAReadParameter(99, temp9) <> IRDAOK Then GoTo SoftFail
            InfoText.Text = InfoText.Text & vbCrLf & "SMARTCODE: " & Hex(temp7) & " " & Hex(temp8) & " " & Hex(temp9)
        End If
        'Code Feature
        If firmware < Main.Firmware_Smartcodes Then
            If Main.IRDAReadParameter(98, temp9) <> IRDAOK Then GoTo SoftFail
            If Main.IRDAReadParameter(99, temp8) <> IRDAOK Then GoTo SoftFail
            ' Older firmware keeps the mask in two parameters, combined as low plus high times
            ' 256: a low part of 5 and a high part of 2 give 517.
            temp9 = temp9 + temp8 * 256.0
        Else
            ' Newer firmware reads the mask directly as value 25; the feature lines below test
            ' only temp9.
            If Main.IRDAReadValue(25, temp9) <> IRDAOK Then GoTo SoftFail
            If Main.IRDAReadValue(26, temp8) <> IRDAOK Then GoTo SoftFail
        End If
        InfoText.Text = InfoText.Text & vbCrLf & rm.GetString("SmartcodeFeatures") & ":"
        ' Each line tests one character of temp9's binary string. Position 16 pairs with key
        ' Smartcode0x0001 and position 1 with Smartcode0x8000, so the string is read highest bit
        ' first. For a 16-character string, a mask of 5 sets positions 16 and 14 and lists the
        ' 0x0001 and 0x0004 features.
        If Mid(Main.ConvertDecimalToBinaryDouble(temp9), 16, 1) = 1 Then InfoText.Text = InfoText.Text & vbCrLf & "   " & rm.GetString("Smartcode0x0001")
        If Mid(Main.ConvertDecimalToBinaryDouble(temp9), 15, 1) = 1 Then InfoText.Text = InfoText.Text & vbCrLf & "   " & rm.GetString("Smartcode0x0002")
        If Mid(Main.ConvertDecimalToBinaryDouble(temp9), 14, 1) = 1 Then InfoText.Text = InfoText.Text & vbCrLf & "   " & rm.GetString("Smartcode0x0004")
        If Mid(Main.ConvertDecimalToBinaryDouble(temp9), 13, 1) = 1 Then InfoText.Text = InfoText.Text & vbCrLf & "   " & rm.GetString("Smartcode0x0008")
        If Mid(Main.ConvertDecimalToBinaryDouble(temp9), 12, 1) = 1 Then InfoText.Text = InfoText.Text & vbCrLf & "   " & rm.GetString("Smartcode0x0010")
        If Mid(Main.ConvertDecimalToBinaryDouble(temp9), 11, 1) = 1 Then InfoText.Text = InfoText.Text & vbCrLf & "   " & rm.GetString("Smartcode0x0020")
        If Mid(Main.ConvertDecimalToBinaryDouble(temp9), 10, 1) = 1 Then InfoText.Text = InfoText.Text & vbCrLf & "   " & rm.GetString("Smartcode0x0040")
        If Mid(Main.ConvertDecimalToBinaryDouble(temp9), 9, 1) = 1 Then InfoText.Text = InfoText.Text & vbCrLf & "   " & rm.GetString("Smartcode0x0080")
        If Mid(Main.ConvertDecimalToBinaryDouble(temp9), 8, 1) = 1 Then InfoText.Text = InfoText.Text & vbCrLf & "   " & rm.GetString("Smartcode0x0100")
        If Mid(Main.ConvertDecimalToBinaryDouble(temp9), 7, 1) = 1 Then InfoText.Text = InfoText.Text & vbCrLf & "   " & rm.GetString("Smartcode0x0200")
        If Mid(Main.ConvertDecimalToBinaryDouble(temp9), 6, 1) = 1 Then InfoText.Text = InfoText.Text & vbCrLf & "   " & rm.GetString("Smartcode0x0400")
        If Mid(Main.ConvertDecimalToBinaryDouble(temp9), 5, 1) = 1 Then InfoText.Text = InfoText.Text & vbCrLf & "   " & rm.GetString("Smartcode0x0800")
        If Mid(Main.ConvertDecimalToBinaryDouble(temp9), 4, 1) = 1 Then InfoText.Text = InfoText.Text & vbCrLf & "   " & rm.GetString("Smartcode0x1000")
        If Mid(Main.ConvertDecimalToBinaryDouble(temp9), 3, 1) = 1 Then InfoText.Text = InfoText.Text & vbCrLf & "   " & rm.GetString("Smartcode0x2000")
        If Mid(Main.ConvertDecimalToBinaryDouble(temp9), 2, 1) = 1 Then InfoText.Text = InfoText.Text & vbCrLf & "   " & rm.GetString("Smartcode0x4000")
        If Mid(Main.ConvertDecimalToBinaryDouble(temp9), 1, 1) = 1 Then InfoText.Text = InfoText.Text & vbCrLf & "   " & rm.GetString("Smartcode0x8000")

        ' The success path also closes the port opened above before leaving.
        Main.IRDAComPortClose()
        Exit Sub

SoftFail:
        ' Reached from any failed open or read; text already written to InfoText before the
        ' failure is left in place.
        errbox = New ErrorBox
        errbox.Show()
        Main.IRDAComPortClose()
        Exit Sub
    End Sub

    Private Sub fmUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles fmUpdate.Click
        Infoupdate()
    End Sub

End Class
