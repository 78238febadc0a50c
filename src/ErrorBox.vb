' Shows an error box whose title, message and button text come from the Dictionary resources on
' load; its button closes it.
Imports System.Resources
Public Class ErrorBox

    Private Sub ErrorBox_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' GetString looks up each key for the current UI culture.
        Dim rm As ResourceManager = New ResourceManager(GetType(Dictionary))
        Me.Text = rm.GetString("lbError")
        lbMessage.Text = rm.GetString("lbIRDAError")
        fmOK.Text = rm.GetString("lbOK")
    End Sub

    Private Sub fmOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles fmOK.Click
        Me.Close()
    End Sub

End Class
