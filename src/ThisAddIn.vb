Imports Outlook = Microsoft.Office.Interop.Outlook

Partial Public Class ThisAddIn
    Private colRules As Rules 'tracking the rules for the current session
    'declare module level variables to hold dialogs due to issues in Outlook 2010?
    'outlook 2010 exchange online throws error that isn't in live exchange (from 2003) but fails to trap error 5001401b addafc57 - could not find the message store 
    'Mid-Session: outlook 2010 unallocated eror - could not find the message store 80040603
    'to handle destruction of the outlook dialog errors
    Private dlgCreateRule As DialogCreateRule, dlgExistingRule As DialogExistingRule
    'pick up on inspector
    Private WithEvents objInspectors As Outlook.Inspectors
    Private WithEvents objOpenInspector As Outlook.Inspector
    Private WithEvents objMailItem As Outlook.MailItem

    Private WithEvents myOlExp As Outlook.Explorer

    Private CurrentRule As Rule = Nothing 'the rule that is being acted on
    Private bNoAction As Boolean = False 'QuickFiler disabled for the rest of this session

    Private Sub ThisAddIn_Startup(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Startup

        colRules = New Rules 'collection of rules for current Outlook session

    End Sub

    Private Sub Application_Startup() Handles Application.Startup

        objInspectors = Me.Application.Inspectors
        myOlExp = Me.Application.ActiveExplorer

    End Sub

    ''' <summary>
    ''' The open-to-read case keeps CurrentRule and objMailItem set. The move offer therefore comes
    ''' when the explorer is reactivated after the item has been opened.
    ''' </summary>
    Private Sub myOlExp_Activate() Handles myOlExp.Activate

        If CurrentRule IsNot Nothing Then
            MoveMessage(CurrentRule.TargetPathOlkFolder, objMailItem, True)
        End If
        ' These are cleared so a later activation does not offer the same move again.
        CurrentRule = Nothing
        objMailItem = Nothing

    End Sub

    Private Sub myOlExp_BeforeItemPaste(ByRef ClipboardContent As Object, ByVal Target As Microsoft.Office.Interop.Outlook.MAPIFolder, ByRef Cancel As Boolean) Handles myOlExp.BeforeItemPaste
        'dealing with new rule

        If ClipboardContent.Count = 0 Then Exit Sub

        ' Only the first pasted item's sender is checked. If a rule already matches that sender,
        ' no dialog is shown.
        If colRules.FindRule(ClipboardContent.Item(1).SenderName) IsNot Nothing Then Exit Sub 'rule already exists

        'identify if a new rule is required
        dlgCreateRule = New DialogCreateRule

        With dlgCreateRule
            .txtFolderPath.Text = Replace(.txtFolderPath.Text, "<TargetPathOlkFolder>", Target.FolderPath)
            .txtSenderSearchText.Text = ClipboardContent.Item(1).SenderName ' place default search string

            If .ShowDialog = DialogResult.OK Then 'dealing with the results of the dialog
                If .radioCreateRule.Checked Then
                    Dim strSenderSearchString As String = .txtSenderSearchText.Text
                    ' An empty search string creates no rule.
                    If strSenderSearchString <> "" Then 'add as a rule, else do nothing and revert back
                        Dim objNewRule As New Rule(strSenderSearchString, Target.FolderPath, .chkOpenToRead.Checked)
                        colRules.Add(objNewRule)
                    End If
                End If
                If .radioDisableQuickFiler.Checked Then
                    ' Once this is set, SelectionChange does nothing for the rest of the session.
                    bNoAction = True 'for all incoming messages, move messages manually as per previous instance -
                End If
            End If

        End With
        dlgCreateRule.Dispose()

    End Sub

    Private Sub myOlExp_SelectionChange() Handles myOlExp.SelectionChange

        If bNoAction Then Exit Sub 'do nothing

        ' Only the folder names are compared here, not the full paths.
        If myOlExp.CurrentFolder.Name <> Me.Application.GetNamespace("MAPI").GetDefaultFolder(Microsoft.Office.Interop.Outlook.OlDefaultFolders.olFolderInbox).Name Then
            Exit Sub 'only handle events on inbox
        End If

        ' A single selection is required. Multi-item actions such as marking read or categorising
        ' do not trigger filing.
        If myOlExp.Selection.Count <> 1 Then 'dont run against copy and paste or read and unread, categorisation etc
            Exit Sub
        End If

        CurrentRule = Nothing
        For Each objOlItem As Object In myOlExp.Selection
            ' Only items whose class is exactly IPM.Note are handled.
            If objOlItem.MessageClass = "IPM.Note" Then
                objMailItem = objOlItem
                CurrentRule = colRules.FindRule(objMailItem.SenderName)

                If CurrentRule IsNot Nothing Then
                    ' Opening the item defers the move until the explorer is activated again.
                    If CurrentRule.OpenToRead = True Then
                        objMailItem.GetInspector.Activate()
                    Else
                        MoveMessage(CurrentRule.TargetPathOlkFolder, objMailItem, True)
                    End If
                End If
            End If
        Next
    End Sub


    Public Sub MoveMessage(ByVal strFolder As String, ByRef olkItem As Outlook.MailItem, ByVal bAsk As Boolean)
        'handle the dialog messages Within this function

        Dim olkFolder As Outlook.MAPIFolder
        olkFolder = GetOlkFolder(strFolder)

        If olkFolder Is Nothing Then Exit Sub

        If CurrentRule Is Nothing Then Exit Sub
        If olkItem Is Nothing Then Exit Sub

        If TypeName(olkFolder) = "MAPIFolder" Then
            'implement copy and paste into a different folder
            If olkItem.Parent.FullFolderPath = olkFolder.FolderPath Then
                ' If the item is already in the target folder, nothing happens.
                Exit Sub 'copy/paste back into same folder. or action same sender into same folder
            Else
                If bAsk Then
                    'present dialog with options
                    Try
                        dlgExistingRule = New DialogExistingRule
                        With dlgExistingRule
                            'insert 2 values
                            .txtFolderPath.Text = Replace(.txtFolderPath.Text, "<SenderSearchString>", CurrentRule.SenderSearchString)
                            .txtFolderPath.Text = Replace(.txtFolderPath.Text, "<TargetPathOlkFolder>", olkFolder.FolderPath)
                            If .ShowDialog = DialogResult.OK Then
                                'Radio buttons:
                                If .radioMoveMessage.Checked Then
                                    olkItem.Move(olkFolder)
                                End If
                                If .radioIgnoreRule.Checked Then colRules.IgnoreRuleThisSession(CurrentRule.SenderSearchString)
                                If .radioDeleteRule.Checked Then colRules.DeleteRule(CurrentRule.SenderSearchString)
                                If .radioDisableQuickFiler.Checked Then
                                    bNoAction = True 'for all incoming messages, move messages manually as per previous instance -
                                End If
                            End If
                        End With
                        dlgExistingRule.Dispose()
                    Catch
                        ' Errors -347864822 and 0 are swallowed silently. Any other error is shown
                        ' to the user, and the move is abandoned.
                        Select Case Err.Number
                            'ignore these errors from closing the Outlook Create Rule dialog
                            Case -347864822, 0
                            Case Else
                                MsgBox(Err.Number & Err.Description & " in MoveMessage")
                        End Select
                    End Try
                End If
            End If
        End If
        olkFolder = Nothing 'to we need to unset object memory
        ' olkItem is ByRef, so this clears the caller's variable too. When objMailItem is passed
        ' in, that field is reset here.
        olkItem = Nothing
    End Sub

    ''' <summary>
    ''' The path has a leading "\\" stripped, "/" turned into "\" and quotes removed. For example,
    ''' "\\Mailbox\Inbox\Clients" splits into Mailbox, Inbox and Clients. The walk starts at the
    ''' default Inbox store's root, so the first segment is used only when that root is Nothing. Any
    ''' segment that is not found returns Nothing.
    ''' </summary>
    Public Function GetOlkFolder(ByVal strFolderPath As String) As Outlook.MAPIFolder

        On Error Resume Next

        If Left(strFolderPath, 2) = "\\" Then strFolderPath = Mid(strFolderPath, 3)
        strFolderPath = Replace(strFolderPath, "/", "\")
        strFolderPath = Replace(strFolderPath, ControlChars.Quote, "")

        Dim astrFolders() As String
        astrFolders = Split(strFolderPath, "\")

        Dim olkFolders As Outlook.Folders
        Dim i As Long

        'determine if folder selected from Rule refers to root folder
        'assume the store is the private store in inbox - common across all of Outlook 2003-2013
        GetOlkFolder = Application.GetNamespace("MAPI").GetDefaultFolder(Outlook.OlDefaultFolders.olFolderInbox).Store.GetRootFolder

        If GetOlkFolder Is Nothing Then GetOlkFolder = Application.GetNamespace("MAPI").Folders(astrFolders(0))

        'System.Runtime.InteropServices.COMException (0x8004010F): The operation failed.  An object could not be found. (Exception from HRESULT: 0x8004010F) - Exchange 2010 when retrieving a folder that has been removed from view (NOT deleted)
        If GetOlkFolder IsNot Nothing Then
            For i = 1 To UBound(astrFolders)
                olkFolders = GetOlkFolder.Folders
                ' Clearing before the lookup matters under On Error Resume Next. If Item throws,
                ' the result stays Nothing instead of silently keeping the parent folder, and the
                ' loop then exits.
                GetOlkFolder = Nothing 'unset the memory of this object
                GetOlkFolder = olkFolders.Item(astrFolders(i))
                If GetOlkFolder Is Nothing Then Exit For
            Next
        End If

    End Function

End Class
