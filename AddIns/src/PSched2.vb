Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class PSched2
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ExtractFormulasCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ProjectOptionsLabel As System.Windows.Forms.Label
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents ProjectReviewParamenterDataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents ProjectReviewScheduledParametersListBox As System.Windows.Forms.ListBox
    Friend WithEvents ProjectReviewFamiliesListBox As System.Windows.Forms.ListBox
    Friend WithEvents ProjectReviewSchedulesListbox As System.Windows.Forms.ListBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' A DataGridViewComboBoxColumn cell whose value is missing from the column's Items or data
    ''' source makes the grid raise DataError, so values written into these cells must come from
    ''' that list.
    ''' </summary>
    Friend WithEvents DataGridViewComboBoxColumn1 As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents Family As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewComboBoxColumn2 As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewComboBoxColumn3 As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents MissingGrid_ParamToReplace As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents DataGridViewComboBoxColumn5 As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents RemoveParamFromMissingListButton As System.Windows.Forms.Button
    Friend WithEvents FixMissingParametersButton As System.Windows.Forms.Button
    ''' <summary>
    ''' A ProgressBar defaults to a range of 0 to 100, and setting Value outside Minimum to Maximum
    ''' throws ArgumentOutOfRangeException; with 250 items and the defaults kept, item 120 would
    ''' already overflow unless the range or the step is adjusted.
    ''' </summary>
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents ProgressCancelButton As System.Windows.Forms.Button
    Friend WithEvents NoMissingLabel As System.Windows.Forms.Label
    Friend WithEvents FoundMissingLabel As System.Windows.Forms.Label
    Friend WithEvents WatchVideoButton As System.Windows.Forms.Button
    Friend WithEvents RenameButton As System.Windows.Forms.Button
    Friend WithEvents SelectedParamsShowDetailsCheckBox As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' The order of these column declarations does not set column order on screen, which comes from
    ''' the order the columns are added to the grid and from their DisplayIndex.
    ''' </summary>
    Friend WithEvents SPListName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SPListDataType As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SPListGUID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SPListValue As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SPListFormula As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ShowDetailsSPListCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents DeleteTemplateButton As System.Windows.Forms.Button
    Friend WithEvents DeleteFromFamButton As System.Windows.Forms.Button
    ''' <summary>
    ''' One ToolTip component can hold text for many controls, each registered through SetToolTip.
    ''' </summary>
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents LanguageOptionsButton As System.Windows.Forms.Button
    Friend WithEvents CheckBoxCreateIfReplacementDoesntExist As System.Windows.Forms.CheckBox
    Friend WithEvents ViewUserGuideButton As System.Windows.Forms.Button
    Friend WithEvents ParamName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ParamInstanceType As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents ParamGroupUnder As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents ParamDataType As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ParamSource As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ParamSPGroupName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ParamGUID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ParamVisible As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents ParamParamToReplace As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents ParamMapToElecConnector As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents Data As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Formula As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ToolTipColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents UserModifiableColumn As System.Windows.Forms.DataGridViewComboBoxColumn

	''' <summary>
	''' At class level, Dim declares a Private field, the same access as the Private lines around
	''' it.
	''' </summary>
	Dim selected As DataGridViewSelectedCellCollection
	''' <summary>
	''' In the Revit API, ExternalCommandData exposes the UIApplication, whose ActiveUIDocument
	''' gives a UIDocument, whose Document gives the model database, which is the chain the next
	''' three fields hold.
	''' </summary>
	Private revit As ExternalCommandData
	Private MyApp As UIApplication
	Private MyUIDoc As UIDocument
	Private MyDoc As Document
	''' <summary>
	''' DocumentSet and ElementSet are Revit's own collection types, not .NET generic lists, and are
	''' walked with their own iterators or For Each.
	''' </summary>
	Private docs As DocumentSet
	Private SelectedElements As ElementSet
	Private MyDocsPath As String
	Private RFToolsFilesPath As String
	Private MyTemplatesFilePath As String
	''' <summary>
	''' Boolean fields start as False, so this flag and DoneInitializing read False until code sets
	''' them.
	''' </summary>
	Private HasCancelled As Boolean
	''' <summary>
	''' An unassigned String field is Nothing rather than an empty string, so comparing it with = ""
	''' is True in Visual Basic but calling a method on it throws.
	''' </summary>
	Dim LastReadTemplateFile As String
	Dim DoneInitializing As Boolean
	''' <summary>
	''' The interface-typed list fields start as empty lists, so Count and Add on them work before any
	''' template or file is read.
	''' </summary>
	Private SPFilesListFromTemplate As IList(Of String) = New List(Of String)
	Private SPFilesListFromCurrentSession As IList(Of String) = New List(Of String)
	''' <summary>
	''' These three are COM interop references into a running Excel instance, and the workbook and
	''' worksheet belong to the application object.
	''' </summary>
	Private mExcelApplication As Microsoft.Office.Interop.Excel.Application
	Private mExcelWorkbook As Microsoft.Office.Interop.Excel.Workbook
	Private mExcelWorksheet As Microsoft.Office.Interop.Excel.Worksheet

	''' <summary>
	''' The three ParameterInfo lists share one element type, so entries can be copied between them
	''' as they are.
	''' </summary>
	Dim CurrentParameterList As IList(Of ParameterInfo) = New List(Of ParameterInfo)
	Dim SelectedParameterList As IList(Of ParameterInfo) = New List(Of ParameterInfo)
	Dim AllParametersFromTemplateList As IList(Of ParameterInfo) = New List(Of ParameterInfo)
	Dim CurrentTemplateList As IList(Of String) = New List(Of String)
	''' <summary>
	''' ForgeTypeId is the Revit API identifier type for specs and groups, used here as the value
	''' type keyed by String.
	''' </summary>
	Dim LegacyDataTypeDictionary As New Dictionary(Of String, ForgeTypeId)
	''' <summary>
	''' This dictionary and the next are opposite lookups, String to ForgeTypeId and ForgeTypeId to
	''' String, so a round trip depends on both holding matching pairs.
	''' </summary>
	Dim ForgeNameToDataTypeDictionary As New Dictionary(Of String, ForgeTypeId)
	Dim ForgeDataTypeToNameDictionary As New Dictionary(Of ForgeTypeId, String)
	''' <summary>
	''' The group-name pair repeats the same two-way layout as the data-type pair above it.
	''' </summary>
	Dim ForgeGroupNameToDataTypeDictionary As New Dictionary(Of String, ForgeTypeId)
	Dim ForgeDataTypeToGroupNameDictionary As New Dictionary(Of ForgeTypeId, String)

End Class
