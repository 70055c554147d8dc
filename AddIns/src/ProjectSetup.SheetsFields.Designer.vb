Partial Class ProjectSetup
    Inherits System.Windows.Forms.Form

    Friend WithEvents SelectedTemplateTextBox As ComboBox
    Friend WithEvents ResetLevelsButton As Button
    Friend WithEvents ResetButton As Button
    Friend WithEvents BrowseButton As Button
    Friend WithEvents LevelDataGrid As DataGridView
    Friend WithEvents SheetsPerProjectDataGrid As DataGridView
    Friend WithEvents SheetsPerLevelDataGrid As DataGridView
    Friend WithEvents Label13 As Label
    Friend WithEvents Label14 As Label
    Friend WithEvents ModifySheetsExcelTemplateButton As Button
    Friend WithEvents ReloadTemplateButton As Button
    Friend WithEvents GroupBox8 As GroupBox
    Friend WithEvents ClearButton As Button
    Friend WithEvents ManualInputSheetsRadioButton As RadioButton
    Friend WithEvents LinkSheetListRadioButton As RadioButton
    Friend WithEvents EditListsButton As Button
    Friend WithEvents ReloadListsButton As Button
    Friend WithEvents SheetsToCreateDataGrid As DataGridView
    Friend WithEvents DataGridViewTextBoxColumn1 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As DataGridViewTextBoxColumn
    Friend WithEvents SheesPerProjectNumber As DataGridViewTextBoxColumn
    Friend WithEvents SheetsPerProjectName As DataGridViewTextBoxColumn
    Friend WithEvents SheetNumber1 As DataGridViewTextBoxColumn
    Friend WithEvents SheetName1 As DataGridViewTextBoxColumn
    Friend WithEvents BaseTemplateLabel As Label
    Friend WithEvents SheetsPerProjectGroupBox As GroupBox
    Friend WithEvents LinkedSheetsGroupBox As GroupBox
    Friend WithEvents LinkedModelSheetsDataGridView As DataGridView
    Friend WithEvents DataGridViewTextBoxColumn4 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As DataGridViewTextBoxColumn
    Friend WithEvents GroupBox11 As GroupBox
    Friend WithEvents LinkedDependentsGroupBox As GroupBox
    Friend WithEvents LevelMapperGroupBox As GroupBox
    Friend WithEvents LevelName As DataGridViewTextBoxColumn
    Friend WithEvents LevelID As DataGridViewTextBoxColumn
    Friend WithEvents CreateViewsSheetsButton As Button
    Friend WithEvents TitleBlockComboBox As ComboBox
    Friend WithEvents TitleblockLabel As Label
    Friend WithEvents TabPage5 As TabPage
    Friend WithEvents ViewsPerProjectDataGrid As DataGridView
End Class
