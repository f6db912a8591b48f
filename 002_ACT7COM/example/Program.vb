' Example: a caller's part. Logs on to a PAD file (the logon dialog opens, filled with USER and
' PASSWORD, when its first user has a password), adds a contact with a note, prints what the
' database then holds, and logs off.
' Usage: mono ACT7COM.Example.exe PAD_FILE USER PASSWORD FIRST LAST NOTE
Module Program
    Sub Main(ByVal args() As String)
        Dim act As New ACT7COM.Act7
        act.LoginToACTDatabase(args(0), args(1), args(2), "Log on", "User", "Password")
        act.AddContact(args(3), args(4), "", "", "", "", "", "", "", "", "", "", "", "", args(5), "")
        Dim count As Long = act.CountContacts()
        Console.WriteLine("CountContacts: " & count)
        Console.WriteLine("FULLNAME: " & act.GetContactFieldValue("TBL_CONTACT.FULLNAME", count))
        Console.WriteLine("NOTES: " & act.GetContactFieldValue("NOTES", count).Trim())
        act.LogOffAct()
    End Sub
End Module
