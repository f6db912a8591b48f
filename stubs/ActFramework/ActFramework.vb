' Stands in for the ACT! framework: the session object and its exceptions. A PAD file here is a
' text file of user=password lines; the data lives in memory for the life of the ActFramework object.
Imports Act.Framework.Contacts
Imports Act.Framework.Histories
Imports Act.Framework.Notes
Imports Act.Framework.SupplementalFiles

Namespace Global.Act.Shared.Collections
    ''' <summary>Sorting is not stood in for: every list keeps the order in which it was saved.</summary>
    Public Class SortCriteria
    End Class
End Namespace

Namespace Global.Act.Framework

    Public Class ActFramework
        Private ReadOnly contactManager As New ContactManager
        Private ReadOnly noteManager As New NoteManager
        Private ReadOnly historyManager As New HistoryManager
        Private ReadOnly fileManager As New SupplementalFileManager
        Private loggedOn As Boolean

        ''' <summary>Logs on as the PAD file's first user, which only works when that user has no password.</summary>
        Public Sub LogOn(ByVal padFile As String)
            Dim users() As String = IO.File.ReadAllLines(padFile)
            If users.Length = 0 OrElse Not users(0).Contains("=") OrElse users(0).Substring(users(0).IndexOf("="c) + 1) <> "" Then
                Throw New InvalidLogonException("The first user of " & padFile & " needs a password.")
            End If
            loggedOn = True
        End Sub

        Public Sub LogOn(ByVal padFile As String, ByVal userName As String, ByVal password As String)
            If Array.IndexOf(IO.File.ReadAllLines(padFile), userName & "=" & password) < 0 Then
                Throw New InvalidLogonException("The user name or password is not valid.")
            End If
            loggedOn = True
        End Sub

        Public Sub LogOff()
            loggedOn = False
        End Sub

        Public ReadOnly Property Contacts As ContactManager
            Get
                Return WhenLoggedOn(contactManager)
            End Get
        End Property

        Public ReadOnly Property Notes As NoteManager
            Get
                Return WhenLoggedOn(noteManager)
            End Get
        End Property

        Public ReadOnly Property Histories As HistoryManager
            Get
                Return WhenLoggedOn(historyManager)
            End Get
        End Property

        Public ReadOnly Property SupplementalFileManager As SupplementalFileManager
            Get
                Return WhenLoggedOn(fileManager)
            End Get
        End Property

        Private Function WhenLoggedOn(Of T)(ByVal part As T) As T
            If Not loggedOn Then
                Throw New NotLoggedOnException("No user is logged on.")
            End If
            Return part
        End Function
    End Class

    Public Class InvalidLogonException
        Inherits Exception

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class NotLoggedOnException
        Inherits Exception

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
    End Class

    ''' <summary>Never thrown here: every logged-on user may do everything.</summary>
    Public Class PermissionDeniedException
        Inherits Exception
    End Class

End Namespace
