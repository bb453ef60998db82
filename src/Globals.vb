''' <summary>
''' The add-in's shared values, set by ThisAddIn.Designer.vb when the add-in is created and initialized.
''' </summary>
Friend NotInheritable Class Globals
    Friend Shared ThisAddIn As ThisAddIn
    Friend Shared Factory As Microsoft.Office.Tools.Outlook.Factory
End Class
