' Stand-in for the Outlook 2010 object model (Microsoft.Office.Interop.Outlook), which only Outlook itself
' provides. It holds the members that the add-in and the stand-in's start call, working on a mailbox kept
' in memory: a store root named Mailbox holding the default Inbox.
Imports System.Runtime.InteropServices

Namespace Microsoft.Office.Interop.Outlook

    Public Enum OlDefaultFolders
        olFolderInbox = 6
    End Enum

    Public Class Application
        Public Event Startup()
        Public ReadOnly Property Inspectors As New Inspectors
        Public ReadOnly Property Session As New [NameSpace]
        Public ReadOnly Property ActiveExplorer As New Explorer

        Sub New()
            Session.Inbox = Session.Folders.Add("Mailbox").Folders.Add("Inbox")
            ActiveExplorer.CurrentFolder = Session.Inbox
        End Sub

        Public Function GetNamespace(ByVal Type As String) As [NameSpace]
            Return Session
        End Function

        Friend Sub OnStartup()
            RaiseEvent Startup()
        End Sub
    End Class

    Public Class [NameSpace]
        Public ReadOnly Property Folders As New Folders(Nothing)
        Public Property Inbox As MAPIFolder

        Public Function GetDefaultFolder(ByVal FolderType As OlDefaultFolders) As MAPIFolder
            Return Inbox
        End Function
    End Class

    ''' <summary>A store: the folder tree below one root folder.</summary>
    Public Class Store
        Private ReadOnly Root As MAPIFolder

        Sub New(ByVal Root As MAPIFolder)
            Me.Root = Root
        End Sub

        Public Function GetRootFolder() As MAPIFolder
            Return Root
        End Function
    End Class

    Public Class MAPIFolder
        Public ReadOnly Property Name As String
        Public ReadOnly Property Store As Store
        Public ReadOnly Property Folders As Folders
        Public ReadOnly Items As New List(Of MailItem)
        Private ReadOnly ParentFolder As MAPIFolder

        Sub New(ByVal Name As String, ByVal ParentFolder As MAPIFolder)
            Me.Name = Name
            Me.ParentFolder = ParentFolder
            Store = If(ParentFolder Is Nothing, New Store(Me), ParentFolder.Store)
            Folders = New Folders(Me)
        End Sub

        ''' <summary>"\\" and the store root's name, then "\" and each name down to this folder.</summary>
        Public ReadOnly Property FolderPath As String
            Get
                If ParentFolder Is Nothing Then Return "\\" & Name
                Return ParentFolder.FolderPath & "\" & Name
            End Get
        End Property

        Public ReadOnly Property FullFolderPath As String
            Get
                Return FolderPath
            End Get
        End Property
    End Class

    Public Class Folders
        Implements IEnumerable
        Private ReadOnly Parent As MAPIFolder
        Private ReadOnly List As New List(Of MAPIFolder)

        Sub New(ByVal Parent As MAPIFolder)
            Me.Parent = Parent
        End Sub

        ''' <summary>The folder of that name; one that isn't there fails as Outlook's lookup does.</summary>
        Default Public ReadOnly Property Item(ByVal Index As Object) As MAPIFolder
            Get
                For Each f As MAPIFolder In List
                    If f.Name = CStr(Index) Then Return f
                Next
                Throw New COMException("The operation failed. An object could not be found.", &H8004010F)
            End Get
        End Property

        Public Function Add(ByVal Name As String) As MAPIFolder
            Dim f As New MAPIFolder(Name, Parent)
            List.Add(f)
            Return f
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List.GetEnumerator()
        End Function
    End Class

    Public Class MailItem
        Public ReadOnly Property SenderName As String
        Public ReadOnly Property MessageClass As String
        Public Property Parent As MAPIFolder
        Private ReadOnly Inspector As Inspector

        ''' <summary>A message that arrives in the folder.</summary>
        Sub New(ByVal SenderName As String, ByVal Folder As MAPIFolder, Optional ByVal MessageClass As String = "IPM.Note")
            Me.SenderName = SenderName
            Me.MessageClass = MessageClass
            Inspector = New Inspector
            Parent = Folder
            Folder.Items.Add(Me)
        End Sub

        Public Function GetInspector() As Inspector
            Return Inspector
        End Function

        Public Sub Move(ByVal DestFldr As MAPIFolder)
            Parent.Items.Remove(Me)
            DestFldr.Items.Add(Me)
            Parent = DestFldr
        End Sub
    End Class

    ''' <summary>The window of one item.</summary>
    Public Class Inspector
        Public Property IsOpen As Boolean

        Public Sub Activate()
            IsOpen = True
        End Sub
    End Class

    Public Class Inspectors
    End Class

    ''' <summary>Selected or pasted items, counted from 1.</summary>
    Public Class Selection
        Implements IEnumerable
        Private ReadOnly Items As Object()

        Sub New(ByVal ParamArray Items As Object())
            Me.Items = Items
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Length
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Integer) As Object
            Get
                Return Items(Index - 1)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    ''' <summary>The main window. Its methods do what the user does there and fire the events that Outlook fires.</summary>
    Public Class Explorer
        Public Event Activate()
        Public Event BeforeItemPaste(ByRef ClipboardContent As Object, ByVal Target As MAPIFolder, ByRef Cancel As Boolean)
        Public Event SelectionChange()
        Public Property CurrentFolder As MAPIFolder
        Public Property Selection As New Selection

        Public Sub SelectItems(ByVal ParamArray Items As Object())
            Selection = New Selection(Items)
            RaiseEvent SelectionChange()
        End Sub

        ''' <summary>Pastes the item into the folder: the add-in may cancel, else the item moves there.</summary>
        Public Sub PasteItem(ByVal Item As MailItem, ByVal Target As MAPIFolder)
            Dim ClipboardContent As Object = New Selection(Item)
            Dim Cancel As Boolean = False
            RaiseEvent BeforeItemPaste(ClipboardContent, Target, Cancel)
            If Not Cancel Then Item.Move(Target)
        End Sub

        Public Sub ActivateWindow()
            RaiseEvent Activate()
        End Sub
    End Class

End Namespace
