Imports System.IO
Imports System.Reflection
Imports Act.Framework
Imports Act.Framework.Notes
Imports Act.Framework.SupplementalFiles
Imports ACT7COM
Imports Xunit

''' <summary>Act7 against the ACT! framework stand-in, with PAD and picture files written here.</summary>
Public Class Act7Tests
    Inherits Answering

    ''' <summary>
    ''' xUnit builds a new test class instance for each test, so every test gets its own folder
    ''' under the temp path, named by a fresh Guid. Its PAD and picture files never meet those of
    ''' another test.
    ''' </summary>
    Private ReadOnly folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())).FullName
    ''' <summary>
    ''' Each test starts with a new Act7, so no logon or contact carries over between tests.
    ''' </summary>
    Private ReadOnly act As New Act7

    ''' <summary>
    ''' Each argument becomes one line of the PAD file, in the stub's user=password form. A second
    ''' call in the same test overwrites contacts.pad.
    ''' </summary>
    Private Function PadFile(ByVal ParamArray users() As String) As String
        Dim file As String = Path.Combine(folder, "contacts.pad")
        System.IO.File.WriteAllLines(file, users)
        Return file
    End Function

    ''' <summary>
    ''' Always passes "bob" and "wrong". Logon succeeds only when the first user's password is
    ''' empty, or when a queued answer changes the password in the dialog.
    ''' </summary>
    Private Sub LogOn(ByVal ParamArray users() As String)
        act.LoginToACTDatabase(PadFile(users), "bob", "wrong", "Log on", "User", "Password")
    End Sub

    ''' <summary>
    ''' Every contact gets the same fixed values except the first name, note and picture. The job
    ''' title holds a CR LF, which the read-back test expects as a single space.
    ''' </summary>
    Private Sub AddContact(ByVal first As String, ByVal note As String, ByVal attach As String)
        act.AddContact(first, "Lee", "555-0100", "555-0101", "Springfield", "IL", "62701", "USA", first & " Inc",
            "555-0102", "info@example.com", "example.com", "1 Main St", "Head of" & vbCrLf & "Sales", note, attach)
    End Sub

    <Fact>
    Public Sub LogsOnWithoutDialogWhenTheFirstUserHasNoPassword()
        ' The first line "ann=" has an empty password, so no dialog is needed. The second user is
        ' never looked at.
        LogOn("ann=", "bob=secret")

        Assert.Empty(Titles)
        Assert.Equal(0, act.CountContacts())
    End Sub

    <Fact>
    Public Sub LogsOnThroughTheDialogWithTheRightPassword()
        Dim shown As String = Nothing
        ' The answer runs once the logon dialog is visible. It records the labels and the
        ' prefilled "bob" and "wrong", types the password that matches "bob=secret", then presses
        ' OK.
        Answers.Enqueue(Sub(dialog)
                            shown = String.Join("|", Find(dialog, "Label1").Text, Find(dialog, "TextBox1").Text,
                                Find(dialog, "Label2").Text, Find(dialog, "TextBox2").Text)
                            Find(dialog, "TextBox2").Text = "secret"
                            dialog.AcceptButton.PerformClick()
                        End Sub)
        LogOn("bob=secret")

        Assert.Equal({"Log on"}, Titles)
        Assert.Equal("User|bob|Password|wrong", shown)
        Assert.Equal(0, act.CountContacts())
    End Sub

    <Fact>
    Public Sub CancelAndAWrongPasswordEndTheLogon()
        ' Cancel must end the logon with the message "login cancelled". The second attempt presses
        ' OK with the prefilled "wrong", which matches no PAD line.
        Answers.Enqueue(Sub(dialog) dialog.CancelButton.PerformClick())
        Assert.Equal("login cancelled", Record.Exception(Sub() LogOn("bob=secret")).Message)
        Answers.Enqueue(Sub(dialog) dialog.AcceptButton.PerformClick())
        Assert.Throws(Of InvalidLogonException)(Sub() LogOn("bob=secret"))

        ' Each of the two attempts opens the dialog and then one more form. With no answers left,
        ' Answering closes those extra forms. Their titles end in the method name and in the
        ' exception type name.
        Assert.Equal(4, Titles.Count)
        Assert.EndsWith("(LoginToACTDatabase)", Titles(1))
        Assert.EndsWith("(InvalidLogonException)", Titles(3))
        ' A failed logon leaves no session behind.
        Assert.Throws(Of NotLoggedOnException)(Sub() act.CountContacts())
    End Sub

    <Fact>
    Public Sub AddedContactsAreCountedAndReadBack()
        LogOn("ann=")
        Dim picture As String = Path.Combine(folder, "card.png")
        ' The contents do not matter here. The stub only checks that the file exists.
        System.IO.File.WriteAllBytes(picture, {137, 80, 78, 71})
        AddContact("Ann", "Met at the fair", picture)
        ' An empty picture path must add the contact without raising any form, as the empty Titles
        ' check confirms.
        AddContact("Bob", "", "")

        Assert.Equal(2, act.CountContacts())
        ' Positions passed to GetContactFieldValue start at 1, in the order the contacts were
        ' added: 1 is Ann, 2 is Bob.
        Assert.Equal("Ann Lee", act.GetContactFieldValue("TBL_CONTACT.FULLNAME", 1))
        Assert.Equal("Bob Inc", act.GetContactFieldValue("TBL_CONTACT.COMPANYNAME", 2))
        Assert.Equal("Head of Sales", act.GetContactFieldValue("TBL_CONTACT.JOBTITLE", 1))
        Assert.Equal("Met at the fair", act.GetContactFieldValue("NOTES", 1).Trim())
        ' A contact whose note is empty reads back as an exactly empty string, with nothing to
        ' trim.
        Assert.Equal("", act.GetContactFieldValue("NOTES", 2))
        Assert.Empty(Titles)
    End Sub

    <Fact>
    Public Sub ANoteThatIsNotValidRtfIsKeptWithTheNoteAfterIt()
        LogOn("ann=")
        ' The note looks like RTF but is never closed. A second, valid RTF note is then added
        ' straight through the private ActFwk field, bypassing Act7.
        AddContact("Ann", "{\rtf1\ansi{\fonttbl", "")
        Dim framework As ActFramework = GetType(Act7).GetField("ActFwk", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(act)
        framework.Notes.CreateNote(New NoteType(SystemNoteType.Contact), "{\rtf1 Call back\par}", Date.Now, False,
            framework.Contacts.GetContacts(Nothing).Item(0))

        ' Expected: the broken text comes back as is, and the second note follows it reduced to
        ' its plain text "Call back".
        Dim notes As String = act.GetContactFieldValue("NOTES", 1)
        Assert.Contains("{\rtf1\ansi{\fonttbl", notes)
        Assert.EndsWith("Call back", notes.Trim())
    End Sub

    <Fact>
    Public Sub APictureWithNoFileEndsInAttachmentException()
        LogOn("ann=")

        ' The stub throws AttachmentException for a path with no file. Act7 must show one form and
        ' let the exception reach the caller.
        Assert.Throws(Of AttachmentException)(Sub() AddContact("Ann", "", Path.Combine(folder, "missing.png")))
        Assert.EndsWith("(AddContact)", Titles.Single())
    End Sub

    <Fact>
    Public Sub NothingIsReadAfterLogOff()
        LogOn("ann=")
        ' After logging off, reads must fail and show exactly one form, whose title ends in
        ' "(CountContacts)".
        act.LogOffAct()

        Assert.Throws(Of NotLoggedOnException)(Sub() act.CountContacts())
        Assert.EndsWith("(CountContacts)", Titles.Single())
    End Sub
End Class
