''' <summary>
''' The start of the program and the IrDA link on the COM port. Each request is one ASCII line
''' ended by CR and each answer one line ended by CR: "I" asks for the ids ("7 9"), "P&lt;nr&gt;"
''' for parameter nr and "V&lt;nr&gt;" for value nr ("42"). An unknown request is not answered.
''' </summary>
Module Main
    ''' <summary>Firmware 4.00 is the first with smartcodes.</summary>
    Public Const Firmware_Smartcodes As Integer = 400
    ' 9600 baud, 8N1 are the SerialPort's defaults.
    Private Port As New System.IO.Ports.SerialPort With {.ReadTimeout = 1000, .NewLine = vbCr}

    ''' <summary>
    ''' Opens Info on the port named by the first argument.
    ''' </summary>
    <STAThread()> _
    Sub Main(ByVal args() As String)
        Dim form As New Info
        If args.Length > 0 Then form.fmComPort.Text = args(0)
        Application.Run(form)
    End Sub

    ''' <summary>
    ''' Opens the port and asks the device for its ids. 1 when it answered, else 0 and the port
    ''' is closed again.
    ''' </summary>
    Function ComPortOpen(ByVal portName As String, ByRef ShortId As Integer, ByRef LongId As Integer) As Byte
        Try
            Port.PortName = portName
            Port.Open()
            Dim ids() As String = Ask("I").Split(" "c)
            ShortId = CInt(ids(0))
            LongId = CInt(ids(1))
            Return 1
        Catch ex As Exception
            IRDAComPortClose()
            Return 0
        End Try
    End Function

    Function IRDAReadParameter(ByVal nr As Integer, ByRef value As Integer) As Byte
        Return ReadNumber("P" & nr, value)
    End Function

    Function IRDAReadValue(ByVal nr As Integer, ByRef value As Integer) As Byte
        Return ReadNumber("V" & nr, value)
    End Function

    ''' <summary>
    ''' 1 with the answer in value; 0 on a timeout, an error or no open port.
    ''' </summary>
    Private Function ReadNumber(ByVal request As String, ByRef value As Integer) As Byte
        Try
            value = CInt(Ask(request))
            Return 1
        Catch ex As Exception
            Return 0
        End Try
    End Function

    Private Function Ask(ByVal request As String) As String
        Port.Write(request & vbCr)
        Return Port.ReadLine()
    End Function

    Sub IRDAComPortClose()
        If Port.IsOpen Then Port.Close()
    End Sub

    ''' <summary>
    ''' The firmware word is major * 100 + minor: 412 gives "4.12".
    ''' </summary>
    Function FirmwareToString(ByVal fw As Integer) As String
        Return (fw \ 100) & "." & Format(fw Mod 100, "00")
    End Function

    ''' <summary>
    ''' The low 16 bits of value as 16 binary digits, most significant first.
    ''' </summary>
    Function ConvertDecimalToBinaryDouble(ByVal value As Double) As String
        Return Convert.ToString(CLng(value) And &HFFFF, 2).PadLeft(16, "0"c)
    End Function
End Module
