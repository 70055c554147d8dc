Imports Autodesk.Revit.DB.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports System.Collections.Generic
Imports System.Windows.Forms

Partial Public Class PSched2
    Inherits System.Windows.Forms.Form

    Private Sub DeleteTemplateButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteTemplateButton.Click
        Dim result As DialogResult = MessageBox.Show("Are you sure you want to delete the selected template and its parameter settings?", "Confirm Delete", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If result = DialogResult.Yes Then
            ' Confirmation comes first, so if nothing is selected the user confirms and nothing
            ' changes.
            If ScheduleTypeListBox.SelectedItem Is Nothing Then Return
            Dim templateName As String = ScheduleTypeListBox.SelectedItem.ToString()
            If templateName <> "" Then
                ' Matches are gathered first and removed in a second pass, because removing from a
                ' list inside For Each over that same list throws.
                Dim allToRemove As IList(Of ParameterInfo) = New List(Of ParameterInfo)
                For Each param As ParameterInfo In AllParametersFromTemplateList
                    If param.TemplateName = templateName Then allToRemove.Add(param)
                Next
                For Each param As ParameterInfo In allToRemove
                    AllParametersFromTemplateList.Remove(param)
                Next

                Dim currentToRemove As IList(Of ParameterInfo) = New List(Of ParameterInfo)
                Dim rowCount As Integer = SPListDataGrid.Rows.Count
                If rowCount <> 0 Then
                    For rowIndex As Integer = rowCount - 1 To 0 Step -1
                        Dim row As DataGridViewRow = SPListDataGrid.Rows(rowIndex)
                        ' Cell 0 holds the name and cell 2 the GUID. A parameter is removed only
                        ' when GUID, name and template all match.
                        Dim paramGuid As String = row.Cells(2).Value.ToString()
                        Dim paramName As String = row.Cells(0).Value.ToString()
                        For Each param As ParameterInfo In CurrentParameterList
                            If param.GUID = paramGuid And param.Name = paramName And param.TemplateName = templateName Then
                                currentToRemove.Add(param)
                                ' Only the first match per row is taken. With two identical
                                ' entries and one grid row, one entry stays.
                                Exit For
                            End If
                        Next
                    Next
                End If
                ' ParameterInfo is a structure, so Remove drops the first entry whose fields are
                ' all equal.
                For Each param As ParameterInfo In currentToRemove
                    CurrentParameterList.Remove(param)
                Next
                ' The master list no longer holds this template, and none of its entries return,
                ' also those the search keeps out of the grid.
                For Each param As ParameterInfo In CurrentParameterList
                    If param.TemplateName <> templateName Then AllParametersFromTemplateList.Add(param)
                Next

                ' The template name leaves the list box and CurrentTemplateList once none of its
                ' parameters remain in the master list.
                If Not AllParametersFromTemplateList.Any(Function(param) param.TemplateName = templateName) Then
                    ScheduleTypeListBox.Items.Remove(templateName)
                    CurrentTemplateList.Remove(templateName)
                End If

                TransferAllParametersToText()

                ' Keeps an item selected after the removal, falling back to the first item when
                ' nothing is selected.
                If ScheduleTypeListBox.Items.Count > 0 Then
                    If Not (ScheduleTypeListBox.SelectedIndex < 0) Then
                        ScheduleTypeListBox.SetSelected(ScheduleTypeListBox.SelectedIndex, True)
                    Else
                        ScheduleTypeListBox.SetSelected(0, True)
                    End If
                End If

                MsgBox("Selected template has been deleted.", MsgBoxStyle.ApplicationModal, "Finished Delete")
            End If
        End If
    End Sub

    Private Sub DeleteFromFamButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteFromFamButton.Click
        ' The list transfer runs before the grid transfer, and both receive False as their first
        ' argument.
        TransferSelectedCurrentParamsToSelectedParamsList(False, True)
        TransferSelectedListToSelectedGrid(False)
    End Sub

    Private Sub LanguageOptionsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LanguageOptionsButton.Click
        ' The dialog is modal. Once it closes, this form is translated again in place, though the
        ' message says a full reopen is needed for every change.
        Dim translateForm As New RFTranslate("Parameter Linker")
        translateForm.ShowDialog()
        MsgBox("You will need to close and reopen the tool to see all translation changes.", MsgBoxStyle.ApplicationModal, "Translation Changes")
        FileRoutines.TranslateThisForm(Me, False)
    End Sub

    Public Structure FamilyFormulaPair
        Public Guid As String
        Public Formula As String
    End Structure

    Public Structure GUIDPair
        Public GUIDToFind As String
        Public GUIDNew As String
    End Structure

    Public Structure ParamDataFormulaGroup
        Public NewParameter As FamilyParameter
        Public ParamInfoToCreate As ParameterInfo
    End Structure

    ''' <summary>
    ''' Every field is a String, including flag-like ones such as Visible and UserModifiable.
    ''' </summary>
    Public Structure ParameterInfo
        Public TemplateName As String
        Public GUID As String
        Public Name As String
        Public DataType As String
        Public GroupNumber As String
        Public GroupName As String
        Public Visible As String
        Public InstanceOrType As String
        Public GroupUnder As String
        Public Source As String
        Public ParamToReplace As String
        Public MapToElecConnector As String
        Public Data As String
        Public Formula As String
        Public SortOrder As String
        Public Tooltip As String
        Public UserModifiable As String
    End Structure

End Class

'----------------------------------------------------------------------------------------------

Public Class LoadFamilyOption
    Implements Autodesk.Revit.DB.IFamilyLoadOptions

    Public Function OnFamilyFound(ByVal familyInUse As Boolean, _
                                  ByRef overwriteParameterValues As Boolean) _
                                  As Boolean _
                                  Implements IFamilyLoadOptions.OnFamilyFound

        ' Both branches set overwriteParameterValues to False, so existing values are kept whether
        ' or not the family is in use.
        If (familyInUse) Then
            overwriteParameterValues = False
        Else
            overwriteParameterValues = False
        End If
        ' Returning True lets the load continue.
        Return True
    End Function
    Public Function OnSharedFamilyFound( _
       ByVal sharedFamily As Family, _
       ByVal familyInUse As Boolean, _
       ByRef source As FamilySource, _
       ByRef overwriteParameterValues As Boolean) As Boolean _
       Implements IFamilyLoadOptions.OnSharedFamilyFound

        ' The load continues, and source and overwriteParameterValues keep the values they were
        ' passed with.
        Return True
    End Function
End Class
