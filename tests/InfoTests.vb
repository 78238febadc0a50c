Imports System.IO
Imports SMART_4._0
Imports Xunit

' All tests stand in one class, so that xunit runs them one after the other: forms are not
' thread-safe.
Public Class InfoTests
    ''' <summary>
    ''' Device.exe makes this path a symbolic link to its pseudo-terminal, and the form opens it as
    ''' its COM port.
    ''' </summary>
    Const Link As String = "/tmp/ttyIR.test"
    Const Full As String = "I=7 9|P20=42|P21=13|P27=5|P28=6|P48=171|P49=1|P58=2|P59=255|V24=412|P97=18|P98=52|P99=86|V25=261|V26=0"
    Const Numbers As String = "Fab.-Nr.: 00013 00042" & vbCrLf & "Elektronik-Fab.-Nr.: 00006 00005"
    Const Features As String = "Smartcode-Funktionen:" & vbCrLf & "   Funktion 0x0001" & vbCrLf & "   Funktion 0x0004" & vbCrLf & "   Funktion 0x0100"

    ''' <summary>
    ''' Starts Device.exe on Link with the table given as request=answer pairs split by "|",
    ''' updates info through it and ends the device again.
    ''' </summary>
    Private Shared Function Update(ByVal table As String, Optional ByVal info As Info = Nothing) As Info
        If info Is Nothing Then info = New Info
        File.WriteAllText(Link & ".txt", table.Replace("|", vbLf))
        ' The old link is deleted first, so the wait below ends only once the newly started device
        ' has made its own link.
        File.Delete(Link)
        Dim device As Process = Process.Start("mono", String.Format("""{0}"" {1}.txt {1}", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Device.exe"), Link))
        Threading.SpinWait.SpinUntil(Function() File.Exists(Link), 10000)
        info.fmComPort.Text = Link
        info.Infoupdate()
        device.Kill()
        device.WaitForExit()
        Return info
    End Function

    Private Shared Function ErrorBoxes() As Integer
        Return Application.OpenForms.OfType(Of ErrorBox)().Count()
    End Function

    <Fact>
    Public Sub StartLabelsInfoFromDictionary()
        Dim info As New Info
        info.Show()
        Assert.Equal("Info", info.Text)
        Assert.Equal("Aktualisieren", info.fmUpdate.Text)
        info.Close()
    End Sub

    <Fact>
    Public Sub UpdateShowsDeviceIdentity()
        ' The expected text is the table values in hex: 171 gives AB, 255 gives FF, 18, 52 and 86
        ' give 12 34 56, and 412 gives firmware 4.12.
        Dim expected As String = Numbers & vbCrLf & "Elektronik-Serie: AB-1-2-FF" & vbCrLf & "Firmware: 4.12" & vbCrLf & "SMARTCODE: 12 34 56" & vbCrLf & Features
        Dim info As Info = Update(Full)
        Assert.Equal(expected, info.InfoText.Text)
        ' A second update of the same form yields the same text, so the text is replaced rather
        ' than appended to.
        Update(Full, info)
        Assert.Equal(expected, info.InfoText.Text)
    End Sub

    <Fact>
    Public Sub OldFirmwareReadsFeaturesFromTwoBytesAndZeroSerialPartHidesSerial()
        ' Firmware 305 is below Firmware_Smartcodes (400), so the features come from P98=5 (0x0001
        ' and 0x0004) and P99=1 (0x0100), the same set as V25=261 (0x0105) in Full.
        Dim info As Info = Update("I=7 9|P20=42|P21=13|P27=5|P28=6|P48=171|P49=0|P58=2|P59=255|V24=305|P98=5|P99=1")
        Assert.Equal(Numbers & vbCrLf & "Firmware: 3.05" & vbCrLf & Features, info.InfoText.Text)
    End Sub

    <Fact>
    Public Sub FailedUpdateShowsErrorBoxAndClosesPort()
        Dim before As Integer = ErrorBoxes()
        Dim info As New Info
        ' No port name is set, so this update fails and opens one ErrorBox.
        info.Infoupdate()
        Assert.Equal(before + 1, ErrorBoxes())
        ' Without P58 the device stays silent and the read times out, so only the serial numbers
        ' read before it are shown.
        Update(Full.Replace("P58=2|", ""), info)
        Assert.Equal(before + 2, ErrorBoxes())
        Assert.Equal(Numbers, info.InfoText.Text)
        ' This update succeeds with no new ErrorBox, so the port must be openable again after the
        ' failed one.
        Update(Full, info)
        Assert.Equal(before + 2, ErrorBoxes())
        Assert.Contains("Firmware: 4.12", info.InfoText.Text)
    End Sub
End Class
