''' <summary>
''' Stand-in for the device at the far end of the IrDA link, which is hardware these machines
''' lack. Device.exe TABLE LINK opens a pseudo-terminal, makes LINK a symbolic link to its slave
''' end and, until it is ended, answers each request line (ended by CR) with the answer that
''' TABLE gives it. TABLE holds one request=answer line each, e.g. "P20=42"; a request that it
''' lacks is not answered.
''' </summary>
Module Device
    Const O_RDWR As Integer = 2
    Const O_NOCTTY As Integer = &H100

    Declare Function posix_openpt Lib "libc" (ByVal flags As Integer) As Integer
    Declare Function grantpt Lib "libc" (ByVal fd As Integer) As Integer
    Declare Function unlockpt Lib "libc" (ByVal fd As Integer) As Integer
    Declare Function ptsname Lib "libc" (ByVal fd As Integer) As IntPtr
    Declare Function open Lib "libc" (ByVal path As String, ByVal flags As Integer) As Integer
    Declare Function symlink Lib "libc" (ByVal target As String, ByVal link As String) As Integer
    Declare Function read Lib "libc" (ByVal fd As Integer, ByVal buffer() As Byte, ByVal count As IntPtr) As IntPtr
    Declare Function write Lib "libc" (ByVal fd As Integer, ByVal buffer() As Byte, ByVal count As IntPtr) As IntPtr

    Sub Main(ByVal args() As String)
        Dim table As New Dictionary(Of String, String)
        For Each line As String In File.ReadAllLines(args(0))
            Dim pair() As String = line.Split("="c)
            If pair.Length = 2 Then table(pair(0)) = pair(1)
        Next

        Dim master As Integer = posix_openpt(O_RDWR Or O_NOCTTY)
        grantpt(master)
        unlockpt(master)
        Dim slave As String = Runtime.InteropServices.Marshal.PtrToStringAnsi(ptsname(master))
        ' The slave end is held open, so that the link stays up between two openings of the port.
        open(slave, O_RDWR Or O_NOCTTY)
        File.Delete(args(1))
        symlink(slave, args(1))

        Dim request As String = ""
        Dim c(0) As Byte
        While read(master, c, New IntPtr(1)).ToInt32() = 1
            If c(0) <> 13 Then
                request &= ChrW(c(0))
            Else
                If table.ContainsKey(request) Then
                    Dim answer() As Byte = Text.Encoding.ASCII.GetBytes(table(request) & vbCr)
                    write(master, answer, New IntPtr(answer.Length))
                End If
                request = ""
            End If
        End While
    End Sub
End Module
