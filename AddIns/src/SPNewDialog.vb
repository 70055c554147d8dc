Imports rv = Revit.GARRILOR.PSched2
Public Class SPNewDialog
    ''' <summary>
    ''' Holds the parameter built by OK; it stays at its prior value when the dialog is closed with
    ''' Cancel.
    ''' </summary>
    Private CreatedSPInfo As RV.ParameterInfo

    ''' <summary>
    ''' Hidden from designer serialization so InitializeComponent never writes a value for it;
    ''' callers read the result through the getter after the form closes.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility _
        (System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property CreatedSP() As RV.ParameterInfo
        Set(ByVal value As RV.ParameterInfo)
        End Set
        Get
            Return CreatedSPInfo
        End Get
    End Property


    ''' <summary>
    ''' Copies the form's current entries into CreatedSPInfo, then closes. Fields the dialog does
    ''' not ask for are set to fixed empty or flag strings.
    ''' </summary>
    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click

        ' Every field is assigned below, so no value from an earlier OK click is carried over.
        CreatedSPInfo = Nothing
        CreatedSPInfo.GUID = ""
        CreatedSPInfo.DataType = DataTypeComboBox.Text
        CreatedSPInfo.GroupName = ""
        CreatedSPInfo.GroupNumber = ""
        CreatedSPInfo.GroupUnder = GroupUnderComboBox.Text

        ' Instance is checked by default in the designer, so an untouched form yields "Instance".
        If InstanceRadioButton.Checked Then
            CreatedSPInfo.InstanceOrType = "Instance"
        Else
            CreatedSPInfo.InstanceOrType = "Type"
        End If

        CreatedSPInfo.Name = NameBox.Text
        ' Records the logged-on Windows account as the parameter's source.
        CreatedSPInfo.Source = System.Environment.UserName.ToString
        CreatedSPInfo.TemplateName = ""
        ' These flags are stored as the strings "1" and "0", not Booleans.
        CreatedSPInfo.Visible = "1"
        CreatedSPInfo.ParamToReplace = ""
        CreatedSPInfo.MapToElecConnector = "0"

        ' Close does not set DialogResult here, so the filled CreatedSP is what tells the two
        ' buttons apart.
        Me.Close()

    End Sub

    ''' <summary>
    ''' Leaves CreatedSPInfo untouched.
    ''' </summary>
    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Fills defaults and the group list each time the form loads, then applies translations.
    ''' </summary>
    Private Sub SPNewDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Shows the form and processes pending messages before the list is filled and translation
        ' runs.
        Me.Show()
        Application.DoEvents()

        ' Sets only the displayed text; no data type items are added here.
        DataTypeComboBox.Text = "Text"

        ' Clearing first keeps a repeated load from duplicating entries. The designer sets Sorted,
        ' so display order is alphabetical whatever the add order.
        GroupUnderComboBox.Items.Clear()
        GroupUnderComboBox.Items.Add("ADSK_MODEL_PROPERTIES")
        GroupUnderComboBox.Items.Add("ANALYSIS_RESULTS")
        GroupUnderComboBox.Items.Add("ANALYTICAL_ALIGNMENT")
        GroupUnderComboBox.Items.Add("ANALYTICAL_MODEL")
        GroupUnderComboBox.Items.Add("CONSTRAINTS")
        GroupUnderComboBox.Items.Add("CONSTRUCTION")
        GroupUnderComboBox.Items.Add("DATA")
        GroupUnderComboBox.Items.Add("DIMENSIONS")
        GroupUnderComboBox.Items.Add("DIVISION_GEOMETRY")
        GroupUnderComboBox.Items.Add("ELECTRICAL")
        GroupUnderComboBox.Items.Add("ELECTRICAL_CIRCUITING")
        GroupUnderComboBox.Items.Add("ELECTRICAL_ENGINEERING")
        GroupUnderComboBox.Items.Add("ELECTRICAL_LIGHTING")
        GroupUnderComboBox.Items.Add("ELECTRICAL_LOADS")
        GroupUnderComboBox.Items.Add("ENERGY_ANALYSIS")
        GroupUnderComboBox.Items.Add("FIRE_PROTECTION")
        GroupUnderComboBox.Items.Add("FORCES")
        GroupUnderComboBox.Items.Add("GENERAL")
        GroupUnderComboBox.Items.Add("GRAPHICS")
        GroupUnderComboBox.Items.Add("GREEN_BUILDING")
        GroupUnderComboBox.Items.Add("IDENTITY_DATA")
        GroupUnderComboBox.Items.Add("IFC")
        GroupUnderComboBox.Items.Add("LIGHT_PHOTOMETRICS")
        GroupUnderComboBox.Items.Add("MATERIALS")
        GroupUnderComboBox.Items.Add("MECHANICAL")
        GroupUnderComboBox.Items.Add("MECHANICAL_AIRFLOW")
        GroupUnderComboBox.Items.Add("MECHANICAL_LOADS")
        GroupUnderComboBox.Items.Add("MOMENTS")
        GroupUnderComboBox.Items.Add("OTHER")
        GroupUnderComboBox.Items.Add("OVERALL_LEGEND")
        GroupUnderComboBox.Items.Add("PHASING")
        GroupUnderComboBox.Items.Add("PLUMBING")
        GroupUnderComboBox.Items.Add("PRIMARY_END")
        GroupUnderComboBox.Items.Add("REBAR_ARRAY")
        GroupUnderComboBox.Items.Add("REBAR_SYSTEM_LAYERS")
        GroupUnderComboBox.Items.Add("RELEASES_MEMBER_FORCES")
        GroupUnderComboBox.Items.Add("SECONDARY_END")
        GroupUnderComboBox.Items.Add("SEGMENTS_FITTINGS")
        GroupUnderComboBox.Items.Add("SET")
        GroupUnderComboBox.Items.Add("SLAB_SHAPE_EDIT")
        GroupUnderComboBox.Items.Add("STRUCTURAL")
        GroupUnderComboBox.Items.Add("STRUCTURAL_ANALYSIS")
        GroupUnderComboBox.Items.Add("TEXT")
        GroupUnderComboBox.Items.Add("TITLE")
        GroupUnderComboBox.Items.Add("VISIBILITY")

        ' Default group when the user picks none.
        GroupUnderComboBox.Text = "OTHER"

        NameBox.Focus()

        ' A translation failure is reported but not rethrown, so the form stays open with its
        ' designer labels.
        Try
            Call FileRoutines.TranslateThisForm(Me, True)

        Catch ex As Exception
            Call MsgBox("Unable to load Language Translations: " & ex.Message, vbApplicationModal, "Language Translation Error")
        End Try

    End Sub
End Class
