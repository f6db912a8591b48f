''' <summary>
''' Dialog that lets the caller pick a folder and an include-image flag, with every caption supplied
''' by the caller. The constructor stores the values in the public X fields, Load copies them into
''' the controls, and the handlers write changes back to Xpath and XincludeImgCheck. returnOK is
''' reset on Load and set only by Button2, so after closing the caller reads returnOK and the
''' fields.
''' </summary>
Public Class ConfigForm
    Public Xpath, XgroupBox, XbrowseButton, XinclueImage, Xtitre As String
    Public XincludeImgCheck, returnOK As Boolean

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim foldrBrow As New FolderBrowserDialog
        With foldrBrow
            ' A cancelled browse leaves Xpath and the label unchanged.
            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                Label1.Text = .SelectedPath
                Xpath = .SelectedPath
            End If
        End With
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        returnOK = True
        ' Closing any other way leaves returnOK False.
        Close()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        XincludeImgCheck = CheckBox1.Checked
    End Sub


    Private Sub ConfigForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Setting Checked here can raise CheckedChanged, which writes the same value back to
        ' XincludeImgCheck.
        CheckBox1.Checked = XincludeImgCheck
        CheckBox1.Text = XinclueImage
        Button1.Text = XbrowseButton
        Label1.Text = Xpath
        GroupBox1.Text = XgroupBox
        Me.Text = Xtitre
        returnOK = False
    End Sub

    ''' <summary>
    ''' The values are stored before InitializeComponent and only reach the controls when Load runs.
    ''' </summary>
    Public Sub New(ByVal path As String, ByVal includeImgCheck As Boolean, ByVal groupBox As String, ByVal browseButton As String, ByVal inclueImage As String, ByVal titre As String)

        Xpath = path
        XincludeImgCheck = includeImgCheck
        XgroupBox = groupBox
        XbrowseButton = browseButton
        XinclueImage = inclueImage
        Xtitre = titre
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Leaves every X field empty and the flag False, so Load shows blank captions.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub


End Class
