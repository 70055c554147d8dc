''' <summary>
''' Collects a preset name and a tag description, and keeps them with a cancel flag in private
''' fields that the caller reads through the three properties after the form closes. OK copies both
''' entries and closes only when neither is empty. Cancel sets the flag and closes, so callers check
''' SelectedCancel before using the names.
''' </summary>
Public Class ElementTaggerNameDialog

    Dim PresetName As String
    Dim TagDescription As String
    Dim Cancelled As Boolean


    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property SelectedPresetName() As String
        Get
            Return PresetName
        End Get
        Set(ByVal value As String)
            PresetName = value
        End Set
    End Property
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property SelectedTagDescription() As String
        Get
            Return TagDescription
        End Get
        Set(ByVal value As String)
            TagDescription = value
        End Set
    End Property
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property SelectedCancel() As Boolean
        Get
            Return Cancelled
        End Get
        Set(ByVal value As Boolean)
            Cancelled = value
        End Set
    End Property
    Private Sub OKButton_Click(sender As System.Object, e As System.EventArgs) Handles OKButton.Click
        Me.PresetName = ComboBoxPreset.Text
        Me.TagDescription = TextBoxTagDescription.Text
        ' If either field is empty the form stays open: preset "A" with a blank description shows
        ' the message and returns, while a description of a single space passes.
        If Me.PresetName = "" Or Me.TagDescription = "" Then
            MsgBox("Please enter a valid name.", MsgBoxStyle.ApplicationModal, "Missing Name")
        Else
            ' Reset here so that a True set earlier through SelectedCancel does not outlast a
            ' valid OK.
            Cancelled = False
            Me.Close()
        End If
    End Sub

   
    Private Sub CancelButton_Click(sender As System.Object, e As System.EventArgs) Handles CancelButton.Click
        Cancelled = True
        Me.Close()
    End Sub
End Class
