Imports System.ComponentModel
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Microsoft.Office.Interop

Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The grid columns are declared by the designer and created in InitializeComponent. Each
    ''' ViewsPerLevel, ViewsPerProject and ViewsToCreate column set pairs names and sub-disciplines
    ''' with view-type, template and sheet cells. Combo columns offer fixed lists, and text columns
    ''' take free entry.
    ''' </summary>
    Friend WithEvents ViewsPerLevelViewType As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents VeiwsPerLevelSheet As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ViewsPerProjectName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ViewsPerProjectSubDiscipline As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ViewsPerProjectTemplate1 As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents ViewsPerProjectTemplate2 As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents ViewsPerProjectTemplate3 As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents ViewsPerProjectTemplate4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ViewsPerProjectViewType As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents VeiwsPerProjectSheet As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ViewsToCreateName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ViewsToCreateLevel As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ViewsToCreateSubDiscipline As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ViewsToCreateTemplate1 As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents ViewsToCreateTemplate2 As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents ViewsToCreateTemplate3 As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents ViewsToCreateTemplate4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ViewsToCreateViewType As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents ViewsToCreatePlaceOnSheet As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' The designer creates these layout panels, splitters, buttons and labels. They stay Nothing
    ''' until InitializeComponent has run, so no constructor path that returns early can reach them.
    ''' </summary>
    Friend WithEvents Panel9 As System.Windows.Forms.Panel
    Friend WithEvents Splitter3 As System.Windows.Forms.Splitter
    Friend WithEvents Panel8 As System.Windows.Forms.Panel
    Friend WithEvents MaximizeButton As System.Windows.Forms.Button
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents ComboBox_OriginSelector As ComboBox
    Friend WithEvents ShowLinkViewLocationsCheckBox As CheckBox
    ''' <summary>
    ''' These columns back the sheet, viewport, revision and view-management grids. ElementID,
    ''' scale, phase, scope box, anchor, X/Y position and title-offset columns hold one value per
    ''' row for each placed view or sheet.
    ''' </summary>
    Friend WithEvents DataGridViewTextBoxColumn18 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn19 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn20 As DataGridViewTextBoxColumn
    Friend WithEvents Anchor As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn21 As DataGridViewTextBoxColumn
    Friend WithEvents ViewportColumnY As DataGridViewTextBoxColumn
    Friend WithEvents ColumnElementID As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn10 As DataGridViewTextBoxColumn
    Friend WithEvents ManageViewsGridSheetNum As DataGridViewComboBoxColumn
    Friend WithEvents ManageViewsGridScopeBox As DataGridViewComboBoxColumn
    Friend WithEvents ScaleColumn1 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn13 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn14 As DataGridViewTextBoxColumn
    Friend WithEvents ManageViewsGridPhase As DataGridViewComboBoxColumn
    Friend WithEvents ManageViewsGridPhaseFilter As DataGridViewComboBoxColumn
    Friend WithEvents ViewportAnchor As DataGridViewComboBoxColumn
    Friend WithEvents ManageViewsGridViewportX As DataGridViewTextBoxColumn
    Friend WithEvents ManageViewsGridViewportY As DataGridViewTextBoxColumn
    Friend WithEvents ColumnTitleOnSheet As DataGridViewTextBoxColumn
    Friend WithEvents ManageViewsGridViewportType As DataGridViewComboBoxColumn
    Friend WithEvents ViewTitleLineLengthColumn As DataGridViewTextBoxColumn
    Friend WithEvents ViewTitleOffsetXColumn As DataGridViewTextBoxColumn
    Friend WithEvents ViewTitleOffsetYColumn As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn27 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn29 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn28 As DataGridViewTextBoxColumn
    Friend WithEvents SheetCollectionColumn As DataGridViewComboBoxColumn
    Friend WithEvents ColumnPlaceholder As DataGridViewTextBoxColumn
    Friend WithEvents AppearsInSheetList As DataGridViewComboBoxColumn
    Friend WithEvents HasRevisionsColumn As DataGridViewTextBoxColumn
    Friend WithEvents ShownRevisionSchedColumn As DataGridViewComboBoxColumn
    Friend WithEvents ColumnCustom As DataGridViewTextBoxColumn

    ''' <summary>
    ''' Holds the backing value for StatusCommand. It starts as Nothing, and nothing in this class
    ''' sets it except the property setter.
    ''' </summary>
    Private StatusCommandVariable As String

    ''' <summary>
    ''' Hidden serialization keeps the Windows Forms designer from writing a value for this property
    ''' into the generated InitializeComponent code. A value saved there would be assigned on every
    ''' construction.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property StatusCommand As String
        Get
            Return StatusCommandVariable
        End Get
        Set(value As String)
            StatusCommandVariable = value
        End Set
    End Property

    ''' <summary>
    ''' These fields are assigned only in the constructor, from the application passed in. MyDoc is
    ''' the document of the same active UI document that MyUIDoc holds, so both refer to one
    ''' project.
    ''' </summary>
    Dim MyApp As Autodesk.Revit.UI.UIApplication
    Dim MyUIDoc As UIDocument
    Dim MyDoc As Document

    ''' <summary>
    ''' Defaults to False, and the constructor never changes it.
    ''' </summary>
    Public HasCancelled As Boolean = False
    Public CurrentListOfInsertViewsAvailable As New List(Of View)
    Public CurrentListOfInsertGroupsAvailable As New List(Of Element)
    ''' <summary>
    ''' The three last-used paths start empty. Code that reads them must treat an empty string as
    ''' meaning no file has been chosen yet.
    ''' </summary>
    Public LastUsedViewFilePath As String = ""
    Public LastUsedSheetFilePath As String = ""
    Public LastUsedWorksetsFilePath As String = ""
    Public ListOfPresetNames As New List(Of String)
    Public AllInsertViewsProperties As New List(Of InsertViewsProperty)
    Public NeedsViewsRefreshed As Boolean = False

    ''' <summary>
    ''' Template and scope-box names are kept as plain strings rather than elements. Matching them
    ''' to document elements therefore depends on names being unique.
    ''' </summary>
    Public CurrentListOfViewTemplates As New List(Of String)

    Public CurrentListOfScopeBoxes As New List(Of String)

    ''' <summary>
    ''' Starts False and is not set in this constructor. It stays False at least until
    ''' RunStartupTasks runs.
    ''' </summary>
    Public DoneInitializing As Boolean = False

    Public AllViewsToManage As New List(Of ViewInfoToManage)

    Public HaveAppliedChanges As Boolean = False

    Public GlobalListOfRevisionToReport As New List(Of RevisionToReport)

    ''' <summary>
    ''' Starts False, and nothing in this constructor changes it.
    ''' </summary>
    Dim weOwnExcel As Boolean = False

    ''' <summary>
    ''' The constructor requires messageString to contain "RFProjects". A Nothing message throws at
    ''' the Contains call before any field is set.
    ''' </summary>
    Public Sub New(ReceivedApp As UIApplication, messageString As String)
        ' Contains performs an ordinal, case-sensitive match, so "rfprojects" fails. Any text
        ' around the marker is allowed: "Open RFProjects now" passes.
        If messageString.Contains("RFProjects") = False Then
            MsgBox("Unable to initialize form.", , "ERROR CODE: ID-10-T")
            ' Returning here skips InitializeComponent and RunStartupTasks. The new form then has
            ' no controls, and MyApp, MyUIDoc and MyDoc all remain Nothing.
            Exit Sub
        End If
        MyApp = ReceivedApp
        MyUIDoc = MyApp.ActiveUIDocument
        MyDoc = MyApp.ActiveUIDocument.Document

        ' This call is required by the designer.
        InitializeComponent()

        ' RunStartupTasks is called last, after the document fields and the designer controls
        ' exist. Anything it does with the grids or the document therefore sees them already
        ' initialized.
        RunStartupTasks()
    End Sub

End Class
