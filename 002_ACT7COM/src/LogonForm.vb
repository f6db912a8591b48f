Public Class LogonForm
    ' Shared, so Act7 reads what was entered through the class name after the dialog closes.
    Public Shared usrname, usrpsw As String

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Button1 has DialogResult OK, so the dialog closes with OK after this.
        usrname = TextBox1.Text
        usrpsw = TextBox2.Text
    End Sub

    Public Sub New(ByVal userName As String, ByVal password As String, ByVal labelUser As String, ByVal labelPassword As String, ByVal title As String)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        TextBox1.Text = userName
        TextBox2.Text = password
        Label1.Text = labelUser
        Label2.Text = labelPassword
        Me.Text = title

    End Sub

End Class
