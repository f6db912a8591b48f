' Stands in for the ACT! framework: notes, histories and the files they carry, held in memory.
Imports Act.Framework.Contacts
Imports Act.Framework.SupplementalFiles
Imports Act.Shared.Collections

Namespace Global.Act.Framework.Notes

    Public Enum SystemNoteType
        Contact
    End Enum

    Public Class NoteType
        Friend ReadOnly SystemType As SystemNoteType

        Public Sub New(ByVal systemType As SystemNoteType)
            Me.SystemType = systemType
        End Sub
    End Class

    Public Class Note
        Friend ReadOnly Contact As Contact

        Friend Sub New(ByVal text As String, ByVal contact As Contact)
            NoteText = text
            Me.Contact = contact
        End Sub

        Public ReadOnly Property NoteText As String
    End Class

    Public Class NoteList
        Inherits ReadOnlyCollection(Of Note)

        Friend Sub New(ByVal notes As IList(Of Note))
            MyBase.New(notes)
        End Sub
    End Class

    Public Class NoteManager
        Private ReadOnly saved As New List(Of Note)

        Public Sub CreateNote(ByVal type As NoteType, ByVal text As String, ByVal noteDate As Date, ByVal isPrivate As Boolean, ByVal contact As Contact)
            saved.Add(New Note(text, contact))
        End Sub

        Public Function GetNotes(ByVal sort As SortCriteria, ByVal contact As Contact) As NoteList
            Return New NoteList(saved.FindAll(Function(note) note.Contact Is contact))
        End Function
    End Class

End Namespace

Namespace Global.Act.Framework.Histories

    Public Class HistoryType
        Friend ReadOnly Name As String

        Friend Sub New(ByVal name As String)
            Me.Name = name
        End Sub
    End Class

    Public Class History
        Private ReadOnly saved As List(Of History)
        Friend ReadOnly Contact As Contact
        Friend ReadOnly Type As HistoryType
        Friend ReadOnly Attachment As Attachment

        Friend Sub New(ByVal saved As List(Of History), ByVal contact As Contact, ByVal type As HistoryType, ByVal attachment As Attachment)
            Me.saved = saved
            Me.Contact = contact
            Me.Type = type
            Me.Attachment = attachment
        End Sub

        Public Sub Update()
            If Not saved.Contains(Me) Then
                saved.Add(Me)
            End If
        End Sub
    End Class

    Public Class HistoryManager
        Private ReadOnly saved As New List(Of History)

        Public Function GetHistoryType(ByVal name As String) As HistoryType
            Return New HistoryType(name)
        End Function

        Public Function CreateHistory(ByVal contact As Contact, ByVal id As Guid, ByVal type As HistoryType, ByVal isPrivate As Boolean,
                ByVal startTime As Date, ByVal endTime As Date, ByVal regarding As String, ByVal details As String,
                ByVal attachment As Attachment) As History
            Return New History(saved, contact, type, attachment)
        End Function
    End Class

End Namespace

Namespace Global.Act.Framework.SupplementalFiles

    Public Enum AttachmentMate
        File
    End Enum

    Public Class Attachment
        Friend ReadOnly Path, DisplayName As String

        Friend Sub New(ByVal path As String, ByVal displayName As String)
            Me.Path = path
            Me.DisplayName = displayName
        End Sub
    End Class

    Public Class AttachmentException
        Inherits Exception

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class SupplementalFileManager
        Public Function CreateAttachment(ByVal mate As AttachmentMate, ByVal path As String, ByVal displayName As String, ByVal flag As Boolean) As Attachment
            If Not System.IO.File.Exists(path) Then
                Throw New AttachmentException("There is no file " & path & " to attach.")
            End If
            Return New Attachment(path, displayName)
        End Function
    End Class

End Namespace
