Imports Xunit
Imports Outlook = Microsoft.Office.Interop.Outlook

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Each test starts the real add-in in the stand-in Outlook, on a mailbox and a rules.olk of its own, does what
''' the user does in the explorer and answers the add-in's dialogs as the user would.
''' </summary>
Public Class ThisAddInTests
    ''' <summary>
    ''' Matches the FolderPath of the Clients folder that Start adds, which is the root name
    ''' Mailbox, then Inbox, then Clients, so rule lines can name it.
    ''' </summary>
    Const ClientsPath As String = "\\Mailbox\Inbox\Clients"
    ''' <summary>
    ''' xUnit makes a new instance for each test, so every test gets its own random directory and so
    ''' its own rules file.
    ''' </summary>
    Private ReadOnly RulesFile As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName(), "Outlook", "rules.olk")
    Private App As Outlook.Application
    Private Inbox, Clients As Outlook.MAPIFolder

    ''' <summary>Writes rules.olk, then starts the add-in on a new mailbox as the stand-in's start does.</summary>
    Private Sub Start(ByVal ParamArray Rules As String())
        Directory.CreateDirectory(Path.GetDirectoryName(RulesFile))
        File.WriteAllLines(RulesFile, Rules)
        ' HOMESHARE becomes the random directory two levels above the file, so
        ' HOMESHARE\Outlook\rules.olk names this test's rules file.
        Environment.SetEnvironmentVariable("HOMESHARE", Path.GetDirectoryName(Path.GetDirectoryName(RulesFile)))
        App = New Outlook.Application
        Inbox = App.Session.Inbox
        Clients = Inbox.Folders.Add("Clients")
        ' The mailbox and Clients already exist when LoadAddIn raises Startup. A second Start in
        ' the same test makes a new mailbox but reuses the same rules file.
        Host.LoadAddIn(App, GetType(ThisAddIn).Assembly)
    End Sub

    Private Function Mail(ByVal Sender As String, Optional ByVal MessageClass As String = "IPM.Note") As Outlook.MailItem
        ' The MailItem constructor adds the message to Inbox.Items, so it arrives in the Inbox.
        Return New Outlook.MailItem(Sender, Inbox, MessageClass)
    End Function

    Private Function SelectMail(ByVal Mail As Outlook.MailItem, ByVal ParamArray Steps As String()) As String
        Return Answer(Sub() App.ActiveExplorer.SelectItems(Mail), Steps)
    End Function

    ''' <summary>
    ''' Does the user's action. The first dialog that it brings up is answered by the steps, each a control to click
    ''' or "name=text" to type; with no steps it is closed, as is any later one. Returns the dialogs' kinds and texts,
    ''' joined by " then ", or Nothing.
    ''' </summary>
    Private Function Answer(ByVal Action As Action, ByVal ParamArray Steps As String()) As String
        Dim shown As String = Nothing
        Dim answered As Form = Nothing
        ' A Windows Forms timer ticks only while a message loop runs. Action runs on the test
        ' thread, so the Tick handler runs only inside a modal dialog's loop. With no dialog,
        ' shown stays Nothing.
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick,
            Sub()
                Dim forms As FormCollection = System.Windows.Forms.Application.OpenForms
                ' The answered dialog stays topmost until it finishes closing, and ticks come
                ' every 50 ms, so it is skipped rather than recorded twice.
                If forms.Count = 0 OrElse forms(forms.Count - 1) Is answered Then Return
                Dim dialog As Form = forms(forms.Count - 1)
                ' Adds the dialog's type name and its TextBoxes' texts. A dialog answered with OK
                ' that then brings up a message box gives "... then MessageBoxForm".
                shown &= If(answered Is Nothing, "", " then ") & dialog.GetType().Name &
                    String.Concat(From t In dialog.Controls.OfType(Of TextBox)() Select " " & t.Text)
                ' Any later dialog, such as an error message, is closed unanswered and is only
                ' recorded.
                If answered IsNot Nothing Then dialog.Close() : Return
                answered = dialog
                ' With no steps, the dialog is closed without a result set, which ShowDialog
                ' reports as Cancel.
                If Steps.Length = 0 Then dialog.Close()
                For Each [step] As String In Steps
                    Dim parts As String() = Split([step], "=", 2)
                    ' Find with True also searches nested containers. Steps run in order, so a
                    ' radio button is set before OK is clicked.
                    Dim c As Object = dialog.Controls.Find(parts(0), True)(0)
                    If parts.Length = 2 Then
                        ' A "name=" step sets empty text.
                        c.Text = parts(1)
                    ElseIf TypeOf c Is Button Then
                        c.PerformClick()
                    Else
                        ' The control is late-bound, so a radio button or check box flips.
                        c.Checked = Not c.Checked
                    End If
                Next
            End Sub
        timer.Start()
        Action()
        ' Disposing stops ticks from reaching a later test's dialogs.
        timer.Dispose()
        Return shown
    End Function

    <Fact>
    Public Sub StartPutsTheRulesFileInForce_CancelMovesNothing()
        ' Each rule line holds the search text, the folder path and a flag, split by "|".
        Start("Anna|" & ClientsPath & "|False")
        Dim m As Outlook.MailItem = Mail("Anna Smith")
        Dim shown As String = SelectMail(m, "Cancel_Button")
        Assert.StartsWith("DialogExistingRule", shown)
        Assert.Contains("""Anna""", shown)
        Assert.Contains(ClientsPath, shown)
        ' Cancel leaves the message where it was.
        Assert.Same(Inbox, m.Parent)
    End Sub

    <Fact>
    Public Sub PasteFromASenderWithNoRuleCreatesTheRule()
        Start()
        Dim m As Outlook.MailItem = Mail("Bob Jones")
        Dim shown As String = Answer(Sub() App.ActiveExplorer.PasteItem(m, Clients), "OK_Button")
        Assert.StartsWith("DialogCreateRule", shown)
        Assert.Contains(ClientsPath, shown)
        Assert.EndsWith(" Bob Jones", shown)
        Assert.Same(Clients, m.Parent)
        ' The rule is saved with the sender's full name and the flag True.
        Assert.Equal({"Bob Jones|" & ClientsPath & "|True"}, File.ReadAllLines(RulesFile))
        Dim nextMail As Outlook.MailItem = Mail("Bob Jones")
        SelectMail(nextMail)
        Assert.True(nextMail.GetInspector.IsOpen)
        ' FileShare.None stops the add-in writing the rules file, so the OK answer brings up a
        ' message box after the create dialog.
        Using lock As New FileStream(RulesFile, FileMode.Open, FileAccess.Read, FileShare.None)
            shown = Answer(Sub() App.ActiveExplorer.PasteItem(Mail("Carl Berg"), Clients), "OK_Button")
        End Using
        Assert.EndsWith(" then MessageBoxForm", shown)
    End Sub

    <Fact>
    Public Sub MoveFilesTheSelectedInboxMessage()
        Start("Anna|" & ClientsPath & "|False")
        Dim m As Outlook.MailItem = Mail("Anna Smith")
        SelectMail(m, "OK_Button")
        Assert.Same(Clients, m.Parent)
        Assert.Empty(Inbox.Items)
    End Sub

    <Fact>
    Public Sub OpenToReadOpensTheMessageAndOffersTheMoveWhenTheExplorerIsActivated()
        Start("Anna|" & ClientsPath & "|True")
        Dim m As Outlook.MailItem = Mail("Anna Smith")
        ' Nothing here means no dialog appeared. With the flag True, selecting opens the message's
        ' window instead of asking.
        Assert.Null(SelectMail(m))
        Assert.True(m.GetInspector.IsOpen)
        Assert.Same(Inbox, m.Parent)
        ' The move is offered only when the explorer is activated.
        Assert.StartsWith("DialogExistingRule", Answer(Sub() App.ActiveExplorer.ActivateWindow(), "OK_Button"))
        Assert.Same(Clients, m.Parent)
    End Sub

    <Fact>
    Public Sub IgnoreRuleStopsItsOffersButKeepsItInTheRulesFile()
        Start("Anna|" & ClientsPath & "|False")
        Dim m As Outlook.MailItem = Mail("Anna Smith")
        SelectMail(m, "radioIgnoreRule", "OK_Button")
        Assert.Null(SelectMail(m))
        Assert.Same(Inbox, m.Parent)
        ' The file is unchanged, so the ignore holds only while the add-in runs.
        Assert.Equal({"Anna|" & ClientsPath & "|False"}, File.ReadAllLines(RulesFile))
    End Sub

    <Fact>
    Public Sub DeleteRuleTakesItOutOfTheRulesFile()
        Start("Anna|" & ClientsPath & "|False", "Bob|" & ClientsPath & "|False")
        Dim m As Outlook.MailItem = Mail("Anna Smith")
        SelectMail(m, "radioDeleteRule", "OK_Button")
        Assert.Null(SelectMail(m))
        Assert.Equal({"Bob|" & ClientsPath & "|False"}, File.ReadAllLines(RulesFile))
        Using lock As New FileStream(RulesFile, FileMode.Open, FileAccess.Read, FileShare.None)
            ' The locked file makes the delete fail and show a message box.
            Assert.EndsWith(" then MessageBoxForm", SelectMail(Mail("Bob Jones"), "radioDeleteRule", "OK_Button"))
        End Using
    End Sub

    <Fact>
    Public Sub DisableQuickFilerFromEitherDialogStopsAllOffers()
        Start("Anna|" & ClientsPath & "|False")
        Dim m As Outlook.MailItem = Mail("Anna Smith")
        SelectMail(m, "radioDisableQuickFiler", "OK_Button")
        Assert.Null(SelectMail(m))

        ' The add-in is restarted on a fresh mailbox with the same rules, then disabled from the
        ' create dialog this time.
        Start("Anna|" & ClientsPath & "|False")
        Answer(Sub() App.ActiveExplorer.PasteItem(Mail("Bob Jones"), Clients), "radioDisableQuickFiler", "OK_Button")
        Assert.Null(SelectMail(Mail("Anna Smith")))
        ' Neither Bob's rule is added nor Anna's removed.
        Assert.Equal({"Anna|" & ClientsPath & "|False"}, File.ReadAllLines(RulesFile))
    End Sub

    <Fact>
    Public Sub PasteAsksNothingForASenderWithARuleAndCreatesNoRuleForEmptyText()
        Start("Anna|" & ClientsPath & "|False")
        ' A sender who already has a rule gets no create dialog when pasted.
        Assert.Null(Answer(Sub() App.ActiveExplorer.PasteItem(Mail("Anna Smith"), Clients)))
        Answer(Sub() App.ActiveExplorer.PasteItem(Mail("Bob Jones"), Clients), "txtSenderSearchText=", "OK_Button")
        Assert.Equal({"Anna|" & ClientsPath & "|False"}, File.ReadAllLines(RulesFile))
    End Sub

    <Fact>
    Public Sub OnlyOneMailSelectedInTheInboxIsOffered()
        Start("Anna|" & ClientsPath & "|False")
        ' Each case gets no offer: two selected items, a message class other than IPM.Note, and a
        ' message outside the Inbox.
        Assert.Null(Answer(Sub() App.ActiveExplorer.SelectItems(Mail("Anna Smith"), Mail("Anna Smith"))))
        Assert.Null(SelectMail(Mail("Anna Smith", "IPM.Schedule.Meeting.Request")))
        Dim other As Outlook.MAPIFolder = Inbox.Folders.Add("Other")
        App.ActiveExplorer.CurrentFolder = other
        Assert.Null(SelectMail(New Outlook.MailItem("Anna Smith", other)))
    End Sub

    <Fact>
    Public Sub NoOfferWhenTheRuleFolderIsGoneOrAlreadyHoldsTheMessage()
        ' The first rule names a folder that is not there, so the lookup throws. The second rule
        ' names the Inbox, which already holds the message.
        Start("Anna|" & ClientsPath & "\Gone|False", "Bob|\\Mailbox\Inbox|False")
        Assert.Null(SelectMail(Mail("Anna Smith")))
        Assert.Null(SelectMail(Mail("Bob Jones")))
    End Sub

    <Fact>
    Public Sub RulesFileSkipsCommentsAndOtherLines_LongerTextWins_DeleteDropsEveryLine()
        Start(";Bob|" & ClientsPath & "|False", "Bob|" & ClientsPath & "|False|x", "Ann|\\Mailbox\Other|False",
              "Anna|" & ClientsPath & "|True", "Anna|" & ClientsPath & "|False")
        ' A new Rules reads the same file through HOMESHARE.
        Dim rules As New Rules
        ' The line starting with ";" and the line with a fourth field load no rule, so no rule's
        ' text is found in "Smith;Bob".
        Assert.Null(rules.FindRule("Smith;Bob"))
        Assert.Equal("Anna", rules.FindRule("Anna Smith").SenderSearchString)
        ' Both duplicate Anna lines load. Longer texts come first, although the file lists Ann
        ' first.
        Assert.Equal({"Anna", "Anna", "Ann"}, From r As Rule In rules Select r.SenderSearchString)
        ' Every Anna line goes, while the comment and the four-field line stay in the file.
        rules.DeleteRule("Anna")
        Assert.Equal({";Bob|" & ClientsPath & "|False", "Bob|" & ClientsPath & "|False|x", "Ann|\\Mailbox\Other|False"},
                     File.ReadAllLines(RulesFile))
    End Sub

End Class
