Imports System.Windows.Forms
Imports System.ComponentModel
Imports Autodesk.Revit.UI


Partial Class PLink
    Inherits System.Windows.Forms.Form
    Friend WithEvents MatchCategoryDestinationTextBox As TextBox
    Friend WithEvents MatchDocumentDestinationTextBox As TextBox
    Friend WithEvents Label13 As Label
    Friend WithEvents Label24 As Label
    Friend WithEvents Label25 As Label
    Friend WithEvents Label29 As Label
    Friend WithEvents Label30 As Label
    Friend WithEvents Label31 As Label
    Friend WithEvents MatchParameterSetTextBox As TextBox
    Friend WithEvents MatchParameterSourceTextBox As TextBox
    Friend WithEvents MatchTypeSourceTextBox As TextBox
    Friend WithEvents MatchFamilySourceTextBox As TextBox
    Friend WithEvents MatchCategorySourceTextBox As TextBox
    Friend WithEvents MatchDocumentSourceTextBox As TextBox
    Friend WithEvents RuleNameListBox As ListBox
    Friend WithEvents ApplyValuesButton As Button
    Friend WithEvents Label32 As Label
    Friend WithEvents Label33 As Label
    Friend WithEvents Label34 As Label
    Friend WithEvents ImportRulesButton As Button
    Friend WithEvents LinkToSelfCheckBox As CheckBox
    Friend WithEvents ProgressBar1 As ProgressBar
    Friend WithEvents ProgressTextBox As TextBox
    Friend WithEvents LanguageOptionsButton As Button
    Friend WithEvents ParameterSetFilterComboBox As ComboBox
    Friend WithEvents Label36 As Label
    Friend WithEvents CancelButton As Button
    Friend WithEvents CheckBoxShowMissingMatches As CheckBox
    Friend WithEvents CheckBoxHideExistingLinks As CheckBox
    Friend WithEvents ButtonCreateMatchElement As Button
    Friend WithEvents LinkLabel1 As LinkLabel
    Friend WithEvents Label37 As Label
    Friend WithEvents CurrentParamSetComboBox2 As ComboBox
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents Elem1ParameterComboBox2 As ComboBox
    Friend WithEvents Elem2ParameterCombobox2 As ComboBox
    Friend WithEvents Label39 As Label
    Friend WithEvents Label38 As Label
    Friend WithEvents MatchParameter2DestinationTextBox As TextBox
    Friend WithEvents Label40 As Label
    Friend WithEvents MatchParameter2SourceTextBox As TextBox
    Friend WithEvents Element1 As DataGridViewTextBoxColumn
    Friend WithEvents Element2 As DataGridViewTextBoxColumn
#Region "Properties"
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property PickedListOfElementsElementMap As List(Of ElementMap)
        Get
            Return PickedListOfElementsElementMapVariable
        End Get
        Set(value As List(Of ElementMap))
            PickedListOfElementsElementMapVariable = value
        End Set
    End Property
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property PickedElementsElementMap As ElementMap
        Get
            Return PickedElementsElementMapVariable
        End Get
        Set(value As ElementMap)
            PickedElementsElementMapVariable = value
        End Set
    End Property
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property StatusCommand As String
        Get
            Return StatusCommandVariable
        End Get
        Set(value As String)
            StatusCommandVariable = value
        End Set
    End Property
#End Region


#Region "FormEvents"

    Private Sub SetDataGridViewBuffer(ByVal MyDataGridView As DataGridView)
        Dim MyDGVType As Type = MyDataGridView.[GetType]()
        Dim MypInfo As System.Reflection.PropertyInfo = MyDGVType.GetProperty("DoubleBuffered", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic)
        MypInfo.SetValue(MyDataGridView, True, Nothing)
    End Sub


    Private Sub SetDataGridViewstoStaticTemprorarily()
        ElementMapsDataGrid.SuspendLayout()

        ElementMapsDataGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None

        SetDataGridViewBuffer(ElementMapsDataGrid)

    End Sub
    Private Sub SetDataGridViewsBackToDynamic()
        ElementMapsDataGrid.ResumeLayout()

        ElementMapsDataGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells

    End Sub

    Public Sub New()
        InitializeComponent()
    End Sub
    Public Sub New(ByVal ReceivedApp As UIApplication, ByVal messageString As String)

        If messageString.Contains("RFProjects") = False Then
            MsgBox("Unable to initialize form.", vbApplicationModal, "ERROR CODE: ID-10-T")
        Else
            DoneInitializing = False

            MyApp = ReceivedApp
            MyUIDoc = MyApp.ActiveUIDocument
            MyDoc = MyApp.ActiveUIDocument.Document

            InitializeComponent()
            DoneInitializing = True
        End If

    End Sub
Public Sub New(ByVal RevitData As ExternalCommandData, ByVal messageString As String)
        DoneInitializing = False

    revit = RevitData

    MyApp = revit.Application
    MyUIDoc = MyApp.ActiveUIDocument
    MyDoc = MyApp.ActiveUIDocument.Document

    InitializeComponent()

    If Environment.UserDomainName.ToUpper().Contains("EXAMPLECO") Or Environment.UserDomainName.ToUpper = "EXDOM" Then
    Else


        If messageString.Contains("RFProjects") = False Then
            Me.TabControl1.Enabled = False
            Me.GroupBox3.Enabled = False
            Me.UnregisteredLabel.Visible = True
        End If

    End If

    DoneInitializing = True

End Sub


#End Region
End Class
