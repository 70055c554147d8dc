Imports System.Windows.Forms
Imports System.ComponentModel

''' <summary>
''' Dialog state lives in private fields that keep their defaults until a button click writes them,
''' and the calling command reads them through the properties after the form closes.
''' </summary>
Public Class RoomTagOptions

    ''' <summary>
    ''' Starts True, so the dialog reports cancelled unless the OK button handler has run.
    ''' </summary>
    Dim StatusCancelVariable As Boolean = True
    Dim UseHostRoomsVariable As Boolean = False
    Dim PurgeExistingTagsVariable As Boolean = False
    ''' <summary>
    ''' Holds the visible tag combo text captured on OK and stays empty until then.
    ''' </summary>
    Dim RoomTagFamilyAndTypeVariable As String = ""

    ''' <summary>
    ''' Hidden from designer serialization so the designer never writes values for these runtime
    ''' properties into InitializeComponent.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property RoomTagFamilyAndType() As String
        Get
            Return RoomTagFamilyAndTypeVariable
        End Get
        Set(ByVal value As String)

        End Set
    End Property

    ''' <summary>
    ''' Starts True and stays True unless OK resets it to False.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property StatusCancel() As Boolean
        Get
            Return StatusCancelVariable
        End Get
        Set(ByVal value As Boolean)
            StatusCancelVariable = value
        End Set
    End Property

    ''' <summary>
    ''' On OK this becomes True only when the host-model rooms option is checked, so linked rooms
    ''' and host spaces both give False.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property UseHostRooms() As Boolean
        Get
            Return UseHostRoomsVariable
        End Get
        Set(ByVal value As Boolean)
            UseHostRoomsVariable = value
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property PurgeExistingTags() As Boolean
        Get
            Return PurgeExistingTagsVariable
        End Get
        Set(ByVal value As Boolean)
            PurgeExistingTagsVariable = value
        End Set
    End Property
    ''' <summary>
    ''' Copies control state into the fields before closing, so the results stay readable through
    ''' the properties after Close.
    ''' </summary>
    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        StatusCancelVariable = False
        UseHostRoomsVariable = TagHostRoomsRadioButton.Checked
        ' Takes the combo's Text, so an entry typed into the box that is not in the list is passed
        ' on as well.
        If TagHostSpacesRadioButton.Checked Then
            RoomTagFamilyAndTypeVariable = SpaceTagTypeComboBox.Text
        Else
            RoomTagFamilyAndTypeVariable = RoomTagTypeComboBox.Text
        End If
        Me.Close()
    End Sub

    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        StatusCancelVariable = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' The three source radio buttons share GroupBox1, so checking one unchecks the others, and
    ''' each handler acts only when its own button becomes checked. Both tag combos sit at the same
    ''' location, so these handlers keep only one of them visible.
    ''' </summary>
    Private Sub TagHostRoomsRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TagHostRoomsRadioButton.CheckedChanged
        If TagHostRoomsRadioButton.Checked = True Then
            SpaceTagTypeComboBox.Visible = False
            RoomTagTypeComboBox.Visible = True
            ListBox_Links.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' A translation failure is caught and reported, so the dialog still opens with its designer
    ''' text.
    ''' </summary>
    Private Sub RoomTagOptions_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            'Call Routine to translate the form's objects
            FileRoutines.TranslateThisForm(Me, True)
        Catch ex As Exception
            'Display Message if Language Translations won't work
            MsgBox("Unable to load Language Translations: " & ex.Message, MsgBoxStyle.ApplicationModal, "Language Translation Error")
        End Try
    End Sub

    Private Sub TagAllNotTaggedRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub TagLinkedRoomsRadioButton_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles TagLinkedRoomsRadioButton.CheckedChanged
        ' Linked rooms is checked by default in the designer, so the link list starts enabled
        ' without this handler running.
        If TagLinkedRoomsRadioButton.Checked = True Then
            SpaceTagTypeComboBox.Visible = False
            RoomTagTypeComboBox.Visible = True
            ListBox_Links.Enabled = True
        End If
    End Sub

    Private Sub TagHostSpacesRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TagHostSpacesRadioButton.CheckedChanged
        If TagHostSpacesRadioButton.Checked = True Then
            SpaceTagTypeComboBox.Visible = True
            RoomTagTypeComboBox.Visible = False
            ' Warns when no space tags are listed but still switches to the space combo, without
            ' blocking OK.
            If SpaceTagTypeComboBox.Items.Count = 0 Then
                MsgBox("There are no space tags loaded in this project.  Please load a space tag before continuing.", MsgBoxStyle.ApplicationModal, "No Space Tags Loaded")
            End If
            ListBox_Links.Enabled = False

        End If
    End Sub


End Class
