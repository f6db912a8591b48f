Imports System.Windows.Forms
Imports ACT7COM
Imports Xunit

Public Class ConfigFormTests
    Inherits Answering

    <Fact>
    Public Sub ShowsItsValuesAndOkReturnsTheCheckBox()
        ' The arguments are the folder, the initial check state, three captions and the window
        ' title. The expected string shows GroupBox1 carrying the first caption and Label1 the
        ' folder.
        Dim form As New ConfigForm("/scans", False, "Folder", "Browse", "Include image", "Settings")
        Dim shown As String = Nothing
        Answers.Enqueue(Sub(dialog)
                            shown = String.Join("|", Find(dialog, "GroupBox1").Text, Find(dialog, "Label1").Text,
                                Find(dialog, "Button1").Text, Find(dialog, "CheckBox1").Text)
                            ' Ticking the box and pressing OK must come back through both
                            ' XincludeImgCheck and returnOK.
                            DirectCast(Find(dialog, "CheckBox1"), CheckBox).Checked = True
                            dialog.AcceptButton.PerformClick()
                        End Sub)
        form.ShowDialog()

        Assert.Equal({"Settings"}, Titles)
        Assert.Equal("Folder|/scans|Browse|Include image", shown)
        Assert.True(form.XincludeImgCheck)
        Assert.True(form.returnOK)
    End Sub

    <Fact>
    Public Sub CancelLeavesReturnOKFalse()
        ' The box starts ticked. Cancel must leave returnOK False and the check state untouched.
        Dim form As New ConfigForm("/scans", True, "Folder", "Browse", "Include image", "Settings")
        Answers.Enqueue(Sub(dialog) dialog.CancelButton.PerformClick())
        form.ShowDialog()

        Assert.False(form.returnOK)
        Assert.True(form.XincludeImgCheck)
    End Sub
End Class
