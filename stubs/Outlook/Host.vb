' Stand-in for Outlook's start and the VSTO runtime's loading of an add-in: it opens the in-memory mailbox,
' loads the add-in, and turns the user's actions in the explorer, read one a line from standard input,
' into the events that Outlook fires. The add-in's dialogs show on the display.
Imports System.ComponentModel.Design
Imports System.Reflection
Imports Microsoft.Office.Interop.Outlook
Imports Microsoft.VisualStudio.Tools.Applications.Runtime

Public Module Host

    ''' <summary>
    ''' Creates the add-in's startup class with the host's Application as its service, runs its start-up as
    ''' the runtime does, then raises Application.Startup.
    ''' </summary>
    Public Function LoadAddIn(ByVal App As Application, ByVal AddIn As Assembly) As IEntryPoint
        Dim services As New ServiceContainer
        services.AddService(GetType(Application), App)
        Dim startup As Type = Array.Find(AddIn.GetTypes(), Function(t) t.IsDefined(GetType(StartupObjectAttribute), False))
        Dim entry As IEntryPoint = Activator.CreateInstance(startup, New Microsoft.Office.Tools.Outlook.Factory, services)
        entry.Initialize()
        entry.InitializeDataBindings()
        entry.FinishInitialization()
        App.OnStartup()
        Return entry
    End Function

    <STAThread>
    Sub Main(ByVal args As String())
        If args.Length <> 1 Then
            Console.WriteLine("usage: mono Outlook.exe ADDIN.dll")
            Return
        End If
        Dim app As New Application
        Dim entry As IEntryPoint = LoadAddIn(app, Assembly.LoadFrom(args(0)))
        Dim explorer As Explorer = app.ActiveExplorer
        Dim root As MAPIFolder = app.Session.Inbox.Store.GetRootFolder
        Const Help As String = "commands: folder PATH | mail SENDER | goto PATH | select N [N ...] | paste N PATH | activate | list"
        Console.WriteLine(Help)
        Dim line As String = Console.ReadLine()
        Do While line IsNot Nothing
            Dim words As String() = Split(Trim(line), " ", 2)
            Dim rest As String = If(words.Length > 1, Trim(words(1)), "")
            Try
                Select Case words(0)
                    Case "folder"
                        Dim i As Integer = InStrRev(rest, "\")
                        FolderAt(root, Left(rest, Math.Max(i - 1, 0))).Folders.Add(Mid(rest, i + 1))
                    Case "mail"
                        Dim m As New MailItem(rest, app.Session.Inbox)
                    Case "goto"
                        explorer.CurrentFolder = FolderAt(root, rest)
                    Case "select"
                        explorer.SelectItems(Array.ConvertAll(Split(rest), Function(n) explorer.CurrentFolder.Items(CInt(n) - 1)))
                    Case "paste"
                        Dim numberAndPath As String() = Split(rest, " ", 2)
                        explorer.PasteItem(explorer.CurrentFolder.Items(CInt(numberAndPath(0)) - 1), FolderAt(root, numberAndPath(1)))
                    Case "activate"
                        explorer.ActivateWindow()
                    Case "list"
                        List(root)
                    Case ""
                    Case Else
                        Console.WriteLine("unknown: " & line & " (" & Help & ")")
                End Select
            Catch ex As Exception
                Console.WriteLine("cannot do '" & line & "': " & ex.Message)
            End Try
            line = Console.ReadLine()
        Loop
        entry.OnShutdown()
    End Sub

    ''' <summary>The folder at a path below the store root, such as Inbox\Clients.</summary>
    Private Function FolderAt(ByVal Root As MAPIFolder, ByVal Path As String) As MAPIFolder
        Dim folder As MAPIFolder = Root
        For Each name As String In Split(Path, "\")
            If name <> "" Then folder = folder.Folders(name)
        Next
        Return folder
    End Function

    ''' <summary>Prints each folder's path and its messages, numbered, marking those whose window is open.</summary>
    Private Sub List(ByVal Folder As MAPIFolder)
        Console.WriteLine(Folder.FolderPath)
        For n As Integer = 1 To Folder.Items.Count
            Dim m As MailItem = Folder.Items(n - 1)
            Console.WriteLine("  " & n & " " & m.SenderName & If(m.GetInspector.IsOpen, " (open)", ""))
        Next
        For Each child As MAPIFolder In Folder.Folders
            List(child)
        Next
    End Sub

End Module
