Partial Class ProjectSetup
    Inherits System.Windows.Forms.Form

    Friend WithEvents ViewsPerLevelDataGrid As DataGridView
    Friend WithEvents ReloadViewsTemplateFromExcelButton As Button
    Friend WithEvents ModifyViewsExcelTemplateButton As Button
    Friend WithEvents ViewsToCreateDataGrid As DataGridView
    Friend WithEvents ClearViewsToBeCreatedButton As Button
    Friend WithEvents ManualInputViewsRadioButton As RadioButton
    Friend WithEvents LinkViewsListRadioButton As RadioButton
    Friend WithEvents EditViewsToCreateInExcelButton As Button
    Friend WithEvents ReloadViewsToCreateFromExcelButton As Button
    Friend WithEvents GroupBoxViewsToCreate As GroupBox
    Friend WithEvents Label16 As Label
    Friend WithEvents UnitsComboBox As ComboBox
    Friend WithEvents YOffsetTextBox As TextBox
    Friend WithEvents XOffsetTextBox As TextBox
    Friend WithEvents LockViewTemplateCheckBox As CheckBox
    Friend WithEvents Button9 As Button
    Friend WithEvents YLabel As Label
    Friend WithEvents XLabel As Label
    Friend WithEvents PlaceViewOnSheetCheckBox As CheckBox
    Friend WithEvents UseTitleOnSheetCheckBox As CheckBox
    Friend WithEvents GroupBox16 As GroupBox
    Friend WithEvents GroupBoxLinkedViews As GroupBox
    Friend WithEvents LinkedViewPlansForCreateTabDataGridView As DataGridView
    Friend WithEvents DataGridViewTextBoxColumn6 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn7 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn8 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn9 As DataGridViewTextBoxColumn
    Friend WithEvents AppendLinkedSheetsButton As Button
    Friend WithEvents PlaceHoldersOnlyCheckBox As CheckBox
    Friend WithEvents TabPage6 As TabPage
    Friend WithEvents SpaceProgressBar As ProgressBar
    Friend WithEvents ProgressLabel As Label
    Friend WithEvents EditRoomsInExcelButton As Button
    Friend WithEvents ReloadRoomsFromExcelButton As Button
    Friend WithEvents CopyCurrentModelRoomsRadioButton As RadioButton
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents GroupBox5 As GroupBox
    Friend WithEvents ManageViewsDataGridView As DataGridView
    Friend WithEvents GroupBox17 As GroupBox
    Friend WithEvents ManageViewsReplaceButton As Button
    Friend WithEvents ManageViewsReplaceTextBox As TextBox
    Friend WithEvents ManageViewsFindTextBox As TextBox
    Friend WithEvents Label19 As Label
    Friend WithEvents Label17 As Label
End Class
