Partial Public Class ViewAndSheetCreatorWEditor
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Pairs a level's display name with its ID, both kept as strings.
    ''' </summary>
    Public Structure LevelMap
        Public Property LevelName As String
        Public Property LevelID As String
    End Structure

    Public Structure SheetInfoToCreate
        Public Number As String
        Public Name As String
    End Structure

    ''' <summary>
    ''' One planned view: its level, an optional sub-discipline override, up to four template names,
    ''' its view type and the number of the sheet it goes on.
    ''' </summary>
    Public Structure ViewInfoToCreate
        Public Name As String
        Public LevelName As String
        Public SubDisciplineOverride As String
        Public ViewTemplateName1 As String
        Public ViewTemplateName2 As String
        Public ViewTemplateName3 As String
        Public ViewTemplateName4 As String
        Public ViewType As String
        Public PlaceOnSheetNum As String
    End Structure

    ''' <summary>
    ''' Ending the edit before the header click selects the row commits any value still being typed,
    ''' so it is kept rather than left half-entered.
    ''' </summary>
    Private Sub ViewsPerProjectDataGrid_RowHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles ViewsPerProjectDataGrid.RowHeaderMouseClick

        ViewsPerProjectDataGrid.EndEdit()

    End Sub

    ''' <summary>
    ''' Entering a cell starts editing at once with its text selected, so typing replaces it; when
    ''' whole rows are selected through the header the edit is skipped and the row selection stays.
    ''' </summary>
    Private Sub SheetsPerLevelDataGrid_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles SheetsPerLevelDataGrid.CellEnter

        If SheetsPerLevelDataGrid.SelectedRows.Count = 0 Then
            SheetsPerLevelDataGrid.BeginEdit(True)
        End If

    End Sub

    Private Sub SheetsPerLevelDataGrid_RowHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles SheetsPerLevelDataGrid.RowHeaderMouseClick

        SheetsPerLevelDataGrid.EndEdit()

    End Sub

    Private Sub SheetsPerProjectDataGrid_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles SheetsPerProjectDataGrid.CellEnter

        If SheetsPerProjectDataGrid.SelectedRows.Count = 0 Then
            SheetsPerProjectDataGrid.BeginEdit(True)
        End If

    End Sub

    Private Sub SheetsPerProjectDataGrid_RowHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles SheetsPerProjectDataGrid.RowHeaderMouseClick

        SheetsPerProjectDataGrid.EndEdit()

    End Sub

    ''' <summary>
    ''' Converts both offsets when the unit changes: choosing mm multiplies by 25.4, so 2 becomes
    ''' 50.8; any other choice multiplies by 0.0393701, so 50.8 becomes 2.00000108, not exactly 2.
    ''' </summary>
    Private Sub UnitsComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles UnitsComboBox.SelectedIndexChanged

        If Me.UnitsComboBox.Text = "mm" Then

            ' Text that CDbl cannot read throws and the catch leaves the boxes as they are, except
            ' that Y is written before X is read, so a bad X leaves only Y converted.
            Try
                Me.YOffsetTextBox.Text = CStr(CDbl(Me.YOffsetTextBox.Text) * 25.4)
                Me.XOffsetTextBox.Text = CStr(CDbl(Me.XOffsetTextBox.Text) * 25.4)
            Catch ex As Exception

            End Try

        Else

            Try
                Me.YOffsetTextBox.Text = CStr(CDbl(Me.YOffsetTextBox.Text) * 0.0393701)
                Me.XOffsetTextBox.Text = CStr(CDbl(Me.XOffsetTextBox.Text) * 0.0393701)
            Catch ex As Exception

            End Try

        End If

    End Sub

    Private Sub PlaceViewOnSheetCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles PlaceViewOnSheetCheckBox.CheckedChanged

        ' The title option can only be changed while views are to be placed on sheets; its checked
        ' state is kept while disabled.
        Me.UseTitleOnSheetCheckBox.Enabled = Me.PlaceViewOnSheetCheckBox.Checked

    End Sub

    Private Sub GoToListsTabButton_Click(sender As Object, e As EventArgs) Handles GoToListsTabButton.Click

        Me.TabControl1.SelectedIndex = 1

    End Sub

    Private Sub ResetLevelsButton_Click(sender As Object, e As EventArgs) Handles ResetLevelsButton.Click

        SetupLevelMapper()

    End Sub

End Class
