' Stands in for the ACT! framework: contacts and their field descriptors, held in memory.
Imports Act.Framework.MutableEntities
Imports Act.Shared.Collections

Namespace Global.Act.Framework.Contacts

    Public Class ContactManager
        Friend ReadOnly Saved As New List(Of Contact)

        Public Function CreateContact() As Contact
            Return New Contact(Me)
        End Function

        Public Function GetContacts(ByVal sort As SortCriteria) As ContactList
            Return New ContactList(Saved.ToArray())
        End Function

        ''' <summary>Nothing for a name that is not one of the contact fields.</summary>
        Public Function GetContactFieldDescriptor(ByVal name As String, ByVal isRealName As Boolean) As MutableEntityFieldDescriptor
            If Array.IndexOf(Contact.FieldNames, name) < 0 Then
                Return Nothing
            End If
            Return New MutableEntityFieldDescriptor(name)
        End Function
    End Class

    Public Class Contact
        Friend Shared ReadOnly FieldNames() As String = {"TBL_CONTACT.FULLNAME", "TBL_CONTACT.MOBILE_PHONE",
            "TBL_CONTACT.BUSINESS_STATE", "TBL_CONTACT.BUSINESS_CITY", "TBL_CONTACT.BUSINESS_EMAIL",
            "TBL_CONTACT.CONTACTWEBADDRESS", "TBL_CONTACT.BUSINESS_PHONE", "TBL_CONTACT.BUSINESS_POSTALCODE",
            "TBL_CONTACT.COMPANYNAME", "TBL_CONTACT.JOBTITLE", "TBL_CONTACT.BUSINESS_LINE1",
            "TBL_CONTACT.BUSINESS_COUNTRYNAME", "TBL_CONTACT.FAX_PHONE"}
        Private ReadOnly manager As ContactManager
        Private ReadOnly values As New Dictionary(Of String, Object)

        Friend Sub New(ByVal manager As ContactManager)
            Me.manager = manager
        End Sub

        Public Property FullName As String

        Public Property Fields(ByVal name As String, ByVal isRealName As Boolean) As Object
            Get
                Dim value As Object = Nothing
                values.TryGetValue(name, value)
                Return value
            End Get
            Set(ByVal value As Object)
                values(name) = value
            End Set
        End Property

        ''' <summary>Saves the contact: the first Update adds it to the database's list.</summary>
        Public Sub Update()
            If Not manager.Saved.Contains(Me) Then
                manager.Saved.Add(Me)
            End If
        End Sub
    End Class

    Public Class ContactList
        Inherits ReadOnlyCollection(Of Contact)

        Friend Sub New(ByVal contacts As IList(Of Contact))
            MyBase.New(contacts)
        End Sub
    End Class

End Namespace

Namespace Global.Act.Framework.MutableEntities

    Public Class MutableEntityFieldDescriptor
        Private ReadOnly name As String

        Friend Sub New(ByVal name As String)
            Me.name = name
        End Sub

        Public Function GetValue(ByVal contact As Contacts.Contact) As Object
            If name = "TBL_CONTACT.FULLNAME" Then
                Return contact.FullName
            End If
            Return contact.Fields(name, True)
        End Function
    End Class

End Namespace
