''' <summary>
''' Form to choose the options for duplicating the selected views
''' </summary>
Public Class DuplicateViewOptions
    '''<Summary>
    ''' Variables
    ''' </Summary>
    Private StatusCancelVariable As Boolean = True
    ''' <summary>
    ''' WithDetailing and AsDependent only change when DuplicateButton_Click copies the radio
    ''' buttons. The buttons share one group box, so at most one ends up True, and both False means
    ''' a plain duplicate.
    ''' </summary>
    Private WithDetailingVariable As Boolean = False
    Private AsDependentVariable As Boolean = False
    ''' <summary>
    ''' The four text fields keep these starting values unless Duplicate is clicked, which copies
    ''' the text boxes exactly as typed, without trimming.
    ''' </summary>
    Private FindTextVariable As String = ""
    Private ReplaceWithTextVariable As String = ""
    Private PrefixTextVariable As String = ""
    Private SuffixTextVariable As String = ""

    ''' <summary>
    ''' Properties
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Property StatusCancel() As Boolean
        Get
            ' This starts True, so closing the form any way other than Duplicate, including the
            ' title bar, reads as cancelled. The other properties hold the user's input only when
            ' this is False.
            Return Me.StatusCancelVariable
        End Get
        Set(ByVal Value As Boolean)
            Me.StatusCancelVariable = Value
        End Set
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Property WithDetailing() As Boolean
        Get
            Return Me.WithDetailingVariable
        End Get
        Set(ByVal Value As Boolean)
            Me.WithDetailingVariable = Value
        End Set
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Property AsDependent() As Boolean
        Get
            Return Me.AsDependentVariable
        End Get
        Set(ByVal Value As Boolean)
            Me.AsDependentVariable = Value
        End Set
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Property FindText() As String
        Get
            ' The value returned is the one captured when Duplicate was clicked, not the live
            ' contents of the text box.
            Return Me.FindTextVariable
        End Get
        Set(ByVal Value As String)

        End Set
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Property ReplaceWithText() As String
        Get
            Return Me.ReplaceWithTextVariable
        End Get
        Set(ByVal Value As String)

        End Set
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Property PrefixText() As String
        Get
            Return Me.PrefixTextVariable
        End Get
        Set(ByVal Value As String)

        End Set
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Property SuffixText() As String
        Get
            Return Me.SuffixTextVariable
        End Get
        Set(ByVal Value As String)

        End Set
    End Property

    ''' <summary>
    ''' Load
    ''' </summary>
    Private Sub DuplicateViewOptions_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' If translation fails, the error is caught and shown in a modal message box, so the
            ' form still opens with its designer text.
            FileRoutines.TranslateThisForm(Me, True)
        Catch ex As Exception
            MsgBox("Unable to load Language Translations: " & ex.Message,
                   MsgBoxStyle.ApplicationModal, "Language Translation Error")
        End Try

    End Sub

    ''' <summary>
    ''' Cancel
    ''' </summary>
    Private Sub CancelButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles CancelButton.Click
        ' Setting True again matters if the same form instance is shown after an earlier Duplicate
        ' click had set it False.
        Me.StatusCancelVariable = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Continue
    ''' </summary>
    Private Sub DuplicateButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles DuplicateButton.Click
        ' Every value is copied from the controls before Close, so the caller can still read them
        ' through the properties after the form closes. For example, choosing Duplicate with
        ' Detailing gives WithDetailing True and AsDependent False.
        Me.StatusCancelVariable = False
        Me.PrefixTextVariable = Me.PrefixTextBox.Text
        Me.SuffixTextVariable = Me.SuffixTextBox.Text
        Me.FindTextVariable = Me.FindTextBox.Text
        Me.ReplaceWithTextVariable = Me.ReplaceWithTextBox.Text
        Me.AsDependentVariable = Me.DupAsDependentRadioButton.Checked
        Me.WithDetailingVariable = Me.DupWithDetailingRadioButton.Checked
        Me.Close()
    End Sub

End Class
