<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogExistingRule
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.radioMoveMessage = New System.Windows.Forms.RadioButton()
        Me.radioIgnoreRule = New System.Windows.Forms.RadioButton()
        Me.radioDeleteRule = New System.Windows.Forms.RadioButton()
        Me.radioDisableQuickFiler = New System.Windows.Forms.RadioButton()
        Me.txtFolderPath = New System.Windows.Forms.TextBox()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(159, 252)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Cancel"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.radioMoveMessage)
        Me.GroupBox1.Controls.Add(Me.radioIgnoreRule)
        Me.GroupBox1.Controls.Add(Me.radioDeleteRule)
        Me.GroupBox1.Controls.Add(Me.radioDisableQuickFiler)
        Me.GroupBox1.Location = New System.Drawing.Point(9, 110)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(299, 130)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        '
        'radioMoveMessage
        '
        Me.radioMoveMessage.AutoSize = True
        Me.radioMoveMessage.Checked = True
        Me.radioMoveMessage.Location = New System.Drawing.Point(6, 19)
        Me.radioMoveMessage.Name = "radioMoveMessage"
        Me.radioMoveMessage.Size = New System.Drawing.Size(120, 17)
        Me.radioMoveMessage.TabIndex = 1
        Me.radioMoveMessage.TabStop = True
        Me.radioMoveMessage.Text = "Move this message"
        Me.radioMoveMessage.UseVisualStyleBackColor = True
        '
        'radioIgnoreRule
        '
        Me.radioIgnoreRule.AutoSize = True
        Me.radioIgnoreRule.Location = New System.Drawing.Point(6, 45)
        Me.radioIgnoreRule.Name = "radioIgnoreRule"
        Me.radioIgnoreRule.Size = New System.Drawing.Size(200, 17)
        Me.radioIgnoreRule.TabIndex = 2
        Me.radioIgnoreRule.Text = "Ignore this rule during this session"
        Me.radioIgnoreRule.UseVisualStyleBackColor = True
        '
        'radioDeleteRule
        '
        Me.radioDeleteRule.AutoSize = True
        Me.radioDeleteRule.Location = New System.Drawing.Point(6, 71)
        Me.radioDeleteRule.Name = "radioDeleteRule"
        Me.radioDeleteRule.Size = New System.Drawing.Size(100, 17)
        Me.radioDeleteRule.TabIndex = 3
        Me.radioDeleteRule.Text = "Delete this rule"
        Me.radioDeleteRule.UseVisualStyleBackColor = True
        '
        'radioDisableQuickFiler
        '
        Me.radioDisableQuickFiler.AutoSize = True
        Me.radioDisableQuickFiler.Location = New System.Drawing.Point(6, 97)
        Me.radioDisableQuickFiler.Name = "radioDisableQuickFiler"
        Me.radioDisableQuickFiler.Size = New System.Drawing.Size(202, 17)
        Me.radioDisableQuickFiler.TabIndex = 4
        Me.radioDisableQuickFiler.Text = "Disable Quick Filer during this session"
        Me.radioDisableQuickFiler.UseVisualStyleBackColor = True
        '
        'txtFolderPath
        '
        Me.txtFolderPath.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtFolderPath.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFolderPath.Location = New System.Drawing.Point(15, 9)
        Me.txtFolderPath.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.txtFolderPath.Multiline = True
        Me.txtFolderPath.Name = "txtFolderPath"
        Me.txtFolderPath.ReadOnly = True
        Me.txtFolderPath.Size = New System.Drawing.Size(293, 91)
        Me.txtFolderPath.TabIndex = 10
        Me.txtFolderPath.TabStop = False
        Me.txtFolderPath.Text = "The QuickFiler rule for senders whose name holds ""<SenderSearchString>"" moves " &
    "this message to the folder" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & " ""<TargetPathOlkFolder>"""
        '
        'DialogExistingRule
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(316, 293)
        Me.Controls.Add(Me.txtFolderPath)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DialogExistingRule"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "QuickFiler rule"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents radioMoveMessage As System.Windows.Forms.RadioButton
    Friend WithEvents radioIgnoreRule As System.Windows.Forms.RadioButton
    Friend WithEvents radioDeleteRule As System.Windows.Forms.RadioButton
    Friend WithEvents radioDisableQuickFiler As System.Windows.Forms.RadioButton
    Friend WithEvents txtFolderPath As System.Windows.Forms.TextBox
End Class
