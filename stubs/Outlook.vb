' Stand-in for Outlook's object model (Microsoft.Office.Interop.Outlook), which can't run here.
' Its store is the folder named by the environment variable OUTLOOK_STORE (default: OutlookStore
' in the home folder). Each folder is one tab-separated file, Name.txt, whose Name is its EntryID;
' the store folder's path is its StoreID, and Contacts.txt is the default Contacts folder. One line
' per item: kind (ContactItem or DistListItem), FileAs, FirstName, LastName, CompanyName, Subject.
Namespace Microsoft.Office.Interop.Outlook

    Public Enum OlDefaultFolders
        olFolderContacts = 10
    End Enum

    <System.Runtime.InteropServices.ProgId("Outlook.Application")> Public Class Application
        ''' <summary>
        ''' The type argument is ignored here; Outlook itself accepts only "MAPI".
        ''' </summary>
        Public Function GetNamespace(ByVal type As String) As [NameSpace]
            Dim store As String = Environment.GetEnvironmentVariable("OUTLOOK_STORE")
            If store = "" Then store = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "OutlookStore")
            Return New [NameSpace](Path.GetFullPath(store))
        End Function
    End Class

    Public Class [NameSpace]
        Private ReadOnly m_store As String

        Friend Sub New(ByVal store As String)
            m_store = store
        End Sub

        ''' <summary>
        ''' folderType is ignored here and the Contacts file is always returned, whereas Outlook
        ''' returns the default folder of the requested type.
        ''' </summary>
        Public Function GetDefaultFolder(ByVal folderType As OlDefaultFolders) As MAPIFolder
            Return GetFolderFromID("Contacts", m_store)
        End Function

        Public Function GetFolderFromID(ByVal entryID As String, ByVal storeID As String) As MAPIFolder
            Return New MAPIFolder(Path.Combine(storeID, entryID & ".txt"))
        End Function

        ''' <summary>
        ''' Outlook returns the stores' top-level folders; this returns every .txt file of the
        ''' store, sorted by path.
        ''' </summary>
        Public ReadOnly Property Folders() As List(Of MAPIFolder)
            Get
                Dim result As New List(Of MAPIFolder)
                Dim files As String() = Directory.GetFiles(m_store, "*.txt")
                Array.Sort(files)
                For Each file As String In files
                    result.Add(New MAPIFolder(file))
                Next
                Return result
            End Get
        End Property
    End Class

    Public Class MAPIFolder
        Private ReadOnly m_file As String
        Public ReadOnly Property Items As New Items

        Friend Sub New(ByVal file As String)
            m_file = file
            For Each line As String In System.IO.File.ReadAllLines(file)
                Dim fields As String() = (line & vbTab & vbTab & vbTab & vbTab & vbTab).Split(vbTab)
                If fields(0) = "ContactItem" Then
                    Items.m_items.Add(New ContactItem With {.m_folder = Me, .FileAs = fields(1), .FirstName = fields(2), .LastName = fields(3), .CompanyName = fields(4), .Subject = fields(5)})
                ElseIf line <> "" Then
                    Items.m_items.Add(New DistListItem With {.m_line = line})
                End If
            Next
        End Sub

        Public ReadOnly Property Name() As String
            Get
                Return Path.GetFileNameWithoutExtension(m_file)
            End Get
        End Property

        Public ReadOnly Property EntryID() As String
            Get
                Return Name
            End Get
        End Property

        Public ReadOnly Property StoreID() As String
            Get
                Return Path.GetDirectoryName(m_file)
            End Get
        End Property

        Friend Sub Save()
            Dim lines As New List(Of String)
            For Each item As Object In Items.m_items
                Dim contact As ContactItem = TryCast(item, ContactItem)
                If contact Is Nothing Then
                    lines.Add(CType(item, DistListItem).m_line)
                Else
                    lines.Add(String.Join(vbTab, "ContactItem", contact.FileAs, contact.FirstName, contact.LastName, contact.CompanyName, contact.Subject))
                End If
            Next
            System.IO.File.WriteAllLines(m_file, lines)
        End Sub
    End Class

    Public Class Items
        Friend ReadOnly m_items As New List(Of Object)

        Public ReadOnly Property Count() As Integer
            Get
                Return m_items.Count
            End Get
        End Property

        ''' <summary>Counted from 1, as in Outlook.</summary>
        Public Function Item(ByVal index As Integer) As Object
            Return m_items(index - 1)
        End Function
    End Class

    Public Class ContactItem
        Friend m_folder As MAPIFolder
        Public Property FileAs As String
        Public Property FirstName As String
        Public Property LastName As String
        Public Property CompanyName As String
        Public Property Subject As String

        Public ReadOnly Property FullNameAndCompany() As String
            Get
                Return Trim(Trim(FirstName & " " & LastName) & " " & CompanyName)
            End Get
        End Property

        Public ReadOnly Property CompanyAndFullName() As String
            Get
                Return Trim(CompanyName & " " & Trim(FirstName & " " & LastName))
            End Get
        End Property

        ''' <summary>
        ''' Outlook saves only this item; here the whole folder file is rewritten, with any unsaved
        ''' edits to the folder's other items.
        ''' </summary>
        Public Sub Save()
            m_folder.Save()
        End Sub
    End Class

    ''' <summary>An item that is not a contact; its line is written back as it was read.</summary>
    Public Class DistListItem
        Friend m_line As String
    End Class

End Namespace
