' Wraps one ACT! framework session for a caller. It logs on to a database from a PAD file path,
' counts contacts, reads a field of a contact picked by 1-based position, adds contacts with an
' optional note and file attachment, and logs off. Every method works through the single ActFwk
' instance, so LoginToACTDatabase has to succeed before the others are used, and LogOffAct ends
' the session. Failures are shown in a message box whose caption names the method, then rethrown
' to the caller.
Imports Act.Framework
Imports Act.Framework.Contacts
Imports Act.Framework.Notes
Imports Act.Framework.MutableEntities
Imports Act.Framework.SupplementalFiles
Imports Act.Shared.Collections
Imports Act.Framework.Histories


Public Class Act7

    ''' <summary>
    ''' Created with each Act7 instance and shared by all its methods, so the logon state lives
    ''' here.
    ''' </summary>
    Dim ActFwk As New ActFramework
    ''' <summary>
    ''' Tries first to log on with the PAD path alone. Any failure of that step, including the null
    ''' or empty path checks, falls into the catch below. There a LogonForm, prefilled with
    ''' sActUserName and sUserPassword and captioned by title, labelusr and labelpsw, asks for
    ''' credentials, and the logon is retried with them.
    ''' </summary>
    Public Sub LoginToACTDatabase(ByVal sPADFilePath As String, ByVal sActUserName As String, _
        ByVal sUserPassword As String, ByVal title As String, ByVal labelusr As String, ByVal labelpsw As String)

        Dim sPAD As String
        Dim sUsr As String
        Dim sPsw As String

        sPAD = ""
        sUsr = ""
        sPsw = ""

        Try
            If sPADFilePath Is Nothing = False Then
                If sPADFilePath.Length > 0 Then
                    ' Quote characters are removed, so a path passed as "db.pad" with surrounding
                    ' quotes becomes db.pad.
                    sPAD = Replace(sPADFilePath, """", "")
                Else
                    Throw New Exception("sPADFilePath is empty")
                End If
            Else
                Throw New Exception("sPADFilePath is nothing")
            End If

            ' the actframework object must be instantiated prior to using it
            ActFwk.LogOn(sPAD)

        Catch objException As Exception
            Dim FormLogon As LogonForm
            FormLogon = New LogonForm(sActUserName, sUserPassword, labelusr, labelpsw, title)

            FormLogon.ShowDialog()
            ' A null or empty entry leaves sPsw or sUsr as "", and that value is then used for the
            ' retry.
            If LogonForm.usrpsw Is Nothing = False Then
                If LogonForm.usrpsw.Length > 0 Then
                    sPsw = Replace(LogonForm.usrpsw, """", "")
                End If
            End If
            If LogonForm.usrname Is Nothing = False Then
                If LogonForm.usrname.Length > 0 Then
                    sUsr = Replace(LogonForm.usrname, """", "")
                End If
            End If
            Try
                ' Only OK leads to a retry. Any other dialog result throws "login cancelled",
                ' which the generic catch below shows and rethrows.
                If FormLogon.DialogResult = DialogResult.OK Then
                    ActFwk.LogOn(sPAD, sUsr, sPsw)
                Else
                    Throw New Exception("login cancelled")
                End If
            Catch objInvalidLogonException As InvalidLogonException
                ' An invalid logon gets its own caption. Both branches rethrow, so the caller
                ' always sees the failure.
                MessageBox.Show(objInvalidLogonException.Message, "Solnevio (InvalidLogonException)")
                Throw objInvalidLogonException
            Catch objException2 As Exception
                MessageBox.Show(objException2.Message, "Solnevio (LoginToACTDatabase)")
                Throw objException2
            Finally
                ' Runs on success and on failure, so the form is always released.
                FormLogon.Dispose()
            End Try


        End Try

    End Sub

    ''' <summary>
    ''' Returns a contact field as text. The name NOTES joins the plain text of all the contact's
    ''' notes. Any other name is resolved through a contact field descriptor, and a Nothing value
    ''' gives "".
    ''' </summary>
    Private Function GetFieldValue(ByVal MyContact As Contact, ByVal FieldName As String) As String
        Dim rtb As New RichTextBox
        Dim CtcNotes As NoteList
        Dim i As Long
        Dim N As Note
        Dim nText As String

        Try

            If FieldName = "NOTES" Then
                CtcNotes = ActFwk.Notes.GetNotes(Nothing, MyContact)
                nText = ""
                For i = 0 To CtcNotes.Count - 1
                    N = CtcNotes.Item(i)
                    ' Each note goes into the same RichTextBox, so rtb.Text holds every note so far.
                    ' Text that is not valid RTF falls back to the raw note text. A failed insert can
                    ' leave the RichTextBox unusable, so a new one takes the text so far.
                    Try
                        rtb.SelectedRtf = N.NoteText
                        nText = rtb.Text
                    Catch objRtfException As Exception
                        ' Example: note one gives "A", and note two is not valid RTF, so nText
                        ' becomes "A", a line break, then note two's raw text. The new box holds
                        ' that text, so a third note is appended after it.
                        nText = nText & vbCrLf & N.NoteText
                        rtb = New RichTextBox
                        rtb.SelectedText = nText
                    End Try
                Next i
                Return nText
            End If

            Dim fld As MutableEntityFieldDescriptor

            fld = ActFwk.Contacts.GetContactFieldDescriptor(FieldName, True)
            Dim fldvalue As Object

            fldvalue = fld.GetValue(MyContact)
            If fldvalue <> Nothing Then
                Return fldvalue.ToString
            Else
                Return ""
            End If

        Catch objException As Exception
            MessageBox.Show(objException.Message, "Solnevio (GetFieldValue)")
            Throw objException
        End Try

    End Function

    Public Sub AddContact(ByVal first As String, ByVal last As String, ByVal phone As String, _
    ByVal mobile As String, _
    ByVal city As String, ByVal state As String, ByVal zip As String, ByVal country As String, _
    ByVal company As String, ByVal fax As String, ByVal email As String, ByVal web As String, _
    ByVal address As String, _
    ByVal title As String, _
    ByVal note As String, _
    ByVal attach As String)

        Try

            ' Names are joined with a space, so an empty first name gives " Smith". Title and
            ' address have line breaks turned into spaces before they are stored.
            Dim ctc As Contact = ActFwk.Contacts.CreateContact
            ctc.FullName = first & " " & last
            ctc.Fields("TBL_CONTACT.MOBILE_PHONE", True) = mobile
            ctc.Fields("TBL_CONTACT.BUSINESS_STATE", True) = state
            ctc.Fields("TBL_CONTACT.BUSINESS_CITY", True) = city
            ctc.Fields("TBL_CONTACT.BUSINESS_EMAIL", True) = email
            ctc.Fields("TBL_CONTACT.CONTACTWEBADDRESS", True) = web
            ctc.Fields("TBL_CONTACT.BUSINESS_PHONE", True) = phone
            ctc.Fields("TBL_CONTACT.BUSINESS_POSTALCODE", True) = zip
            ctc.Fields("TBL_CONTACT.COMPANYNAME", True) = company
            ctc.Fields("TBL_CONTACT.JOBTITLE", True) = Replace(title, vbCrLf, " ")
            ctc.Fields("TBL_CONTACT.BUSINESS_LINE1", True) = Replace(address, vbCrLf, " ")
            ctc.Fields("TBL_CONTACT.BUSINESS_COUNTRYNAME", True) = country
            ctc.Fields("TBL_CONTACT.FAX_PHONE", True) = fax
            ' The contact is saved before the note and history are attached. If either later step
            ' throws, the saved contact remains.
            ctc.Update()

            ' attach a note if the NOTES field is filled
            If Not note = "" Then
                Dim CtcNoteType As NoteType
                CtcNoteType = New NoteType(Notes.SystemNoteType.Contact)
                ActFwk.Notes.CreateNote(CtcNoteType, note, Date.Now, False, ctc)
            End If

            ' attach the image to the contact (uses a history event.)
            If Not attach = "" Then
                Dim att As Attachment
                Dim nType As HistoryType
                Dim his As History
                Dim description As String
                Dim title1 As String
                description = ""
                title1 = "picture"
                ' attach is a file path. It is stored as an attachment titled "picture" on a
                ' history of the type named "Access", with start and end both set to now.
                nType = ActFwk.Histories.GetHistoryType("Access")
                att = ActFwk.SupplementalFileManager.CreateAttachment(AttachmentMate.File, attach, title1, False)
                his = ActFwk.Histories.CreateHistory(ctc, Guid.Empty, nType, False, Date.Now, Date.Now, description, "", att)
                his.Update()
            End If

        Catch objNotLoggedOnException As NotLoggedOnException
            MessageBox.Show(objNotLoggedOnException.Message, "Solnevio (AddContact)")
            Throw objNotLoggedOnException
        Catch objAttachmentException As AttachmentException
            MessageBox.Show(objAttachmentException.Message, "Solnevio (AddContact)")
            Throw objAttachmentException
        Catch objPermissionDeniedException As PermissionDeniedException
            MessageBox.Show(objPermissionDeniedException.Message, "Solnevio (AddContact)")
            Throw objPermissionDeniedException
        Catch objException As Exception
            MessageBox.Show(objException.Message, "Solnevio (AddContact)")
            Throw objException
        End Try

    End Sub

    ''' <summary>
    ''' Loads the whole contact list to count it. The count is the highest valid pos for
    ''' GetContactFieldValue.
    ''' </summary>
    Public Function CountContacts() As Long

        Try

            Dim myContacts As ContactList = ActFwk.Contacts.GetContacts(Nothing)
            CountContacts = myContacts.Count

        Catch objException As Exception
            MessageBox.Show(objException.Message, "Solnevio (CountContacts)")
            Throw objException
        End Try

    End Function

    ''' <summary>
    ''' pos is 1-based: pos 1 reads Item(0), and pos equal to CountContacts reads the last contact.
    ''' A pos of 0 or above the count fails in Item and is shown with the field name. The list is
    ''' reloaded on every call.
    ''' </summary>
    Public Function GetContactFieldValue(ByVal FieldName As String, ByVal pos As Long) As String
        Try

            Dim myContacts As ContactList = ActFwk.Contacts.GetContacts(Nothing)
            Dim MyContact As Contact = myContacts.Item(pos - 1)
            ' Quotes are stripped so that "NOTES" passed with quotes still matches the NOTES case.
            Return GetFieldValue(MyContact, Replace(FieldName, """", ""))

        Catch objException As Exception
            MessageBox.Show(objException.Message & " FieldName=" & FieldName, "Solnevio (GetContactFieldValue)")
            Throw objException
        End Try
    End Function


    Public Sub LogOffAct()
        Try
            ActFwk.LogOff()
        Catch objException As Exception
            MessageBox.Show(objException.Message, "Solnevio (LogOffAct)")
            Throw objException
        End Try
    End Sub

End Class
