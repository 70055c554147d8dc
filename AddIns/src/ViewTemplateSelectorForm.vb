Public Class ViewTemplateSelectorForm

    ''' <summary>
    ''' Stays False unless Cancel is clicked; callers read it through StatusCancel after the dialog
    ''' closes.
    ''' </summary>
    Private StatusCancelVariable As Boolean = False
    ''' <summary>
    ''' Filled only by the OK button and never cleared here.
    ''' </summary>
    Private ListOfSelectedValues As New List(Of String)

    Public Sub New()
        Me.InitializeComponent()
    End Sub

    <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Property StatusCancel As Boolean
        Get
            Return StatusCancelVariable
        End Get
        Set(value As Boolean)
            StatusCancelVariable = value
        End Set
    End Property

    <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Property FinalListOfSelectedValues As List(Of String)
        Get
            ' Returns the form's own list, not a copy, so callers see and can change the same
            ' instance.
            Return ListOfSelectedValues
        End Get
        Set(value As List(Of String))

        End Set
    End Property

    Private Sub CancelButton_Click(sender As System.Object, e As System.EventArgs) Handles CancelButton.Click
        StatusCancelVariable = True
        Me.Close()
    End Sub

    Private Sub OKButton_Click(sender As System.Object, e As System.EventArgs) Handles OKButton.Click
        StatusCancelVariable = False
        ' Selected items come out in the list box's sorted order, and each is cast to String, so
        ' the list box must hold only strings.
        For Each itm As String In Me.ViewTemplateListBox.SelectedItems
            ListOfSelectedValues.Add(itm)
        Next
        Me.Close()
    End Sub

    Private Sub ViewTemplateSelectorForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' A translation failure shows a message, but the form still loads with its untranslated
        ' text.
        Try
            FileRoutines.TranslateThisForm(Me, True)

        Catch ex As Exception
            MsgBox("Unable to load Language Translations: " & ex.Message, vbApplicationModal + vbOKOnly, "Language Translation Error")
        End Try

    End Sub

End Class
