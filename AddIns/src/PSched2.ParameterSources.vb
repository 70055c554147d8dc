#Region "Imports"
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms.VisualStyles

Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Microsoft.VisualBasic.CompilerServices.ProjectData
Imports Microsoft.Win32
Imports System.Text.RegularExpressions

Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices
#End Region

Partial Public Class PSched2
    Inherits System.Windows.Forms.Form

#Region "Variable Declarations"

    'Store Current List of defined parameters in a list using Data types defined in Revit

#End Region

    ''' <summary>
    ''' For a FamilyInstance, returns the parameters of its Symbol. For any other element, it
    ''' resolves GetTypeId through MyDoc and returns that type's parameters. The result stays
    ''' Nothing when no type element is found or when any step throws.
    ''' </summary>
    Private Function GetTypeParameterSetIterator(CurrentElem As Element) As ParameterSetIterator

        Try


            'Determine if this element is type parameter, if it is get new ParameterSetIterator for type parameters
            If TypeOf CurrentElem Is FamilyInstance Then
                Dim FamInstElem As FamilyInstance = CurrentElem
                GetTypeParameterSetIterator = FamInstElem.Symbol.Parameters.GetEnumerator

            Else

                'Look up the type parameters
                Dim ThisTypeID As ElementId
                ThisTypeID = CurrentElem.GetTypeId

                If ThisTypeID IsNot Nothing Then
                    Dim ThisTypeElem As Element = MyDoc.GetElement(ThisTypeID)

                    If ThisTypeElem IsNot Nothing Then
                        Dim TypeParams As ParameterSet = ThisTypeElem.Parameters
                        GetTypeParameterSetIterator = TypeParams.GetEnumerator
                    End If
                End If

            End If

        Catch ex As Exception
            Dim f As String = ""

        End Try

    End Function

    ''' <summary>
    ''' Fills CurrentParameterList from the open document. A family document is read straight from
    ''' FamilyManager.Parameters. Project parameters have no element to read from, so inside a
    ''' transaction that is rolled back, every binding is moved onto the Walls category and a
    ''' temporary wall is created. The parameters whose names match each definition are then read
    ''' off that wall and its type.
    ''' </summary>
    Private Sub GetCurrentParameterListFromCurrentDoc()

        CurrentParameterList.Clear()
        NoFoundParametersLabel.Visible = False

        Dim tmpParameterInfo As ParameterInfo
        Dim tempTransaction As Transaction = Nothing
        Dim PreviousSelectedIDs As ICollection(Of ElementId) = Nothing

        Try
            Dim myApplication As Autodesk.Revit.ApplicationServices.Application = MyDoc.Application

            'Perform for a Family Document First
            If MyDoc.IsFamilyDocument Then

                Dim CurrentFamilyParameter As FamilyParameter
                For Each CurrentFamilyParameter In MyDoc.FamilyManager.Parameters

                    ' Each family parameter is converted in its own Try, so one parameter that
                    ' fails is skipped and the others are still listed.
                    Try
                        tmpParameterInfo = SetParamInfoFromFamilyParam(CurrentFamilyParameter)

                        If tmpParameterInfo.DataType Is Nothing Then
                            tmpParameterInfo.DataType = ""
                        End If

                        'Add the current parameter to the ParameterList
                        CurrentParameterList.Add(tmpParameterInfo)
                    Catch ex As Exception
                        Dim msgstring As String = ""

                    End Try

                Next

            Else

                'Perform from Project Document, first, get List of Selected item IDs before modifying project
                PreviousSelectedIDs = MyUIDoc.Selection.GetElementIds

                'Create a Parameter Iterator for Project Parameters
                Dim tempDefinitionBindingMapIterator As DefinitionBindingMapIterator

                'Get Current Project Parameter Iterator **************************************************************

                tempTransaction = New Transaction(MyDoc, "TempParameter")
                ' Wall creation and ReInsert both change the document and need an open
                ' transaction. The whole transaction is rolled back at the end, so nothing done
                ' here persists.
                tempTransaction.Start()


                'create a temp parameter
                Dim testDefinition As Definition = Nothing

                'Create a Parameter Iterator For Project Parameters
                tempDefinitionBindingMapIterator = MyDoc.ParameterBindings.ForwardIterator()

                'Get the levels of the project
                Dim dummyElementSet As ElementSet = GetElementSetFromCategory(BuiltInCategory.OST_Levels, MyDoc)
                ' The wall needs a level, so the first level found is used. If the project has
                ' none, LevelElem stays Nothing, reading LevelElem.Id throws, and the outer Catch
                ' shows the message with the list still empty.
                Dim LevelElem As Level = Nothing
                For Each element As Autodesk.Revit.DB.Element In dummyElementSet
                    LevelElem = TryCast(element, Level)
                    Exit For
                Next

                ' A 5-unit straight line along X is enough to host a non-structural wall. Its size
                ' and position do not matter, because the wall only has to exist long enough for
                ' its parameters to be read.
                Dim startPoint As New XYZ(0, 0, 0)
                Dim endPoint As New XYZ(5, 0, 0)
                Dim creationApp As Autodesk.Revit.Creation.Application = MyDoc.Application.Create

                Dim newLine As Curve = Line.CreateBound(startPoint, endPoint)
                Dim newWall As Wall = Wall.Create(MyDoc, newLine, LevelElem.Id, False)

                'Cycle Through all project InstanceParameters, create a temp type and instance out of all these to build a list of all parameters used by project

                Dim tempStringlist As New List(Of String)
                ' Every definition whose binding lacks the Walls category is re-bound to Walls
                ' alone, keeping its instance or type kind. Example: A bound to Doors as instance
                ' and B bound to Walls as type. A is recorded and re-bound as an instance binding
                ' on Walls, and the iterator restarts. On the second pass A is skipped by name and
                ' B already contains Walls, so the loop ends.
                While tempDefinitionBindingMapIterator.MoveNext

                    Dim currentDefinition As Definition = tempDefinitionBindingMapIterator.Key

                    'Make Sure this is not a duplicated Key, first by checking if we've been thru this listed already
                    If Not tempStringlist.Contains(currentDefinition.Name) Then

                        Dim currentBinding As Autodesk.Revit.DB.Binding = tempDefinitionBindingMapIterator.Current
                        ' Both InstanceBinding and TypeBinding derive from ElementBinding, so this
                        ' cast lets either kind be checked for the Walls category.
                        Dim tempElementBinding As ElementBinding = tempDefinitionBindingMapIterator.Current
                        If Not tempElementBinding.Categories.Contains(newWall.Category) Then

                            ' The new set holds only the Walls category, which replaces the
                            ' original categories. The rollback restores the original binding.
                            Dim createdCategories As CategorySet = myApplication.Create.NewCategorySet
                            createdCategories.Insert(newWall.Category)

                            'Transaction process to add a parameter to category
                            'It is necesary to create a new binding, then the parameter, then add the category

                            tempStringlist.Add(currentDefinition.Name)

                            If TypeOf currentBinding Is InstanceBinding Then
                                Dim instanceBinding As InstanceBinding = Nothing

                                instanceBinding = myApplication.Create.NewInstanceBinding(createdCategories)

                                'Insert an instance binding to hold the parameter
                                MyDoc.ParameterBindings.ReInsert(currentDefinition, instanceBinding)
                                ' ReInsert changes the binding map during iteration, so the
                                ' iterator is restarted. The names recorded in tempStringlist stop
                                ' already-moved definitions from being processed again.
                                tempDefinitionBindingMapIterator.Reset()

                            Else
                                Dim typeBinding As TypeBinding = Nothing
                                typeBinding = myApplication.Create.NewTypeBinding(createdCategories)

                                'Insert a type binding to hold the parameter
                                MyDoc.ParameterBindings.ReInsert(currentDefinition, typeBinding)
                                tempDefinitionBindingMapIterator.Reset()

                            End If

                        End If

                    End If

                End While

                Dim tmpTypeParameterIterator As ParameterSetIterator = Nothing

                Dim tempParameter As Parameter

                ' A fresh iterator over the map that has now been re-bound. Each definition is
                ' matched by name against the wall's parameters.
                tempDefinitionBindingMapIterator = MyDoc.ParameterBindings.ForwardIterator

                While tempDefinitionBindingMapIterator.MoveNext()
                    ' Each definition is read in its own Try, so a failure on one definition skips
                    ' it without stopping the loop.
                    Try
                        Dim ThisDefinition As Definition = tempDefinitionBindingMapIterator.Key

                        'Now cycle through the temporary wall's instance parameters
                        Dim ThisInstanceIterator As ParameterSetIterator = newWall.Parameters.GetEnumerator

                        ' Only the first instance parameter with a matching name is added,
                        ' labelled "Instance". Exit While then ends the scan of the wall's
                        ' parameters.
                        While ThisInstanceIterator.MoveNext

                            tempParameter = ThisInstanceIterator.Current

                            If tempParameter.Definition.Name = ThisDefinition.Name Then
                                Try

                                    tmpParameterInfo = SetParamInfoFromProjectParam(tempParameter, "Instance")

                                    CurrentParameterList.Add(tmpParameterInfo)

                                    Exit While
                                Catch ex As Exception
                                    Dim errString = tempParameter.Definition.Name


                                End Try
                            End If

                        End While


                        'Now cycle through the type parameters of the temporary wall
                        Dim ElementTypeParams As ParameterSet = MyDoc.GetElement(newWall.GetTypeId).Parameters

                        tmpTypeParameterIterator = ElementTypeParams.GetEnumerator()

                        If tmpTypeParameterIterator Is Nothing Then Continue While


                        While tmpTypeParameterIterator.MoveNext()

                            tempParameter = tmpTypeParameterIterator.Current

                            If tempParameter.Definition.Name = ThisDefinition.Name Then
                                Try

                                    tmpParameterInfo = SetParamInfoFromProjectParam(tempParameter, "Type")


                                    CurrentParameterList.Add(tmpParameterInfo)
                                Catch ex As Exception
                                    Dim errString = tempParameter.Definition.Name

                                End Try


                            End If


                        End While


                    Catch ex As Exception
                        Dim msgstring As String = ""
                    End Try


                End While

                ' Rolling back discards the temporary wall and every ReInsert, so the project's
                ' bindings return to their earlier state.
                tempTransaction.RollBack()

                'Restore the previous selection upon completion
                MyUIDoc.Selection.SetElementIds(PreviousSelectedIDs)

            End If


        Catch ex As Exception
            ' Any error outside the per-parameter Try blocks, such as the missing-level case, is
            ' reported to the user. The list then keeps whatever was added before the error.
            If tempTransaction IsNot Nothing Then
                If tempTransaction.GetStatus = TransactionStatus.Started Then tempTransaction.RollBack()
                tempTransaction.Dispose()
                If PreviousSelectedIDs IsNot Nothing Then MyUIDoc.Selection.SetElementIds(PreviousSelectedIDs)
            End If
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Builds a ParameterInfo from a family parameter. Visible, MapToElecConnector, SortOrder,
    ''' TemplateName and the group name and number get fixed defaults. Data is read only for
    ''' parameters without a formula.
    ''' </summary>
    Private Function SetParamInfoFromFamilyParam(CurrentParam As FamilyParameter) As ParameterInfo
        Dim tempParameterInfo As ParameterInfo

        ' Reading GUID throws for a parameter that is not shared, and that case is recorded as
        ' "<Not Shared>".
        Try
            tempParameterInfo.GUID = CurrentParam.GUID.ToString
        Catch ex As Exception
            tempParameterInfo.GUID = "<Not Shared>"
        End Try


        Dim tmpForgeTypeId As ForgeTypeId = CurrentParam.Definition.GetDataType
        Dim tmpDataType = GetDataTypeStringFromForgeTypeID(tmpForgeTypeId)
        If tmpDataType Is Nothing Then tmpDataType = ""

        tempParameterInfo.DataType = tmpDataType


        tempParameterInfo.GroupName = ""
        tempParameterInfo.GroupNumber = ""
        Dim tmpGroupUnderString = GetDataTypeStringFromGroupForgeTypeID(CurrentParam.Definition.GetGroupTypeId)

        ' Maps group names to their display text. A few names are renamed, and any other name just
        ' loses the "PG_" prefix, so "PG_IDENTITY_DATA" becomes "IDENTITY_DATA". An unknown group
        ' id gives "", which falls through to the Else branch unchanged. The Replace is
        ' case-sensitive, while the comparisons here use ToUpper.
        If tmpGroupUnderString.ToUpper = "INVALID" Then
            tmpGroupUnderString = "OTHER"
        ElseIf tmpGroupUnderString.ToUpper = "PG_AELECTRICAL" Then
            tmpGroupUnderString = "ELECTRICAL"
        ElseIf tmpGroupUnderString.ToUpper = "PG_GEOMETRY" Then
            tmpGroupUnderString = "DIMENSIONS"
        ElseIf tmpGroupUnderString.ToUpper = "PG_COUPLER_ARRAY" Then
            tmpGroupUnderString = "SET"

        Else
            tmpGroupUnderString = tmpGroupUnderString.Replace("PG_", "")
        End If

        tempParameterInfo.GroupUnder = tmpGroupUnderString
        If CurrentParam.IsInstance Then
            tempParameterInfo.InstanceOrType = "Instance"
        Else
            tempParameterInfo.InstanceOrType = "Type"
        End If

        tempParameterInfo.Name = CurrentParam.Definition.Name
        ' The source column is the document title.
        tempParameterInfo.Source = MyDoc.Title ' "Add your code below to set a custom project name as source"
        tempParameterInfo.TemplateName = ""
        tempParameterInfo.Visible = "1"
        tempParameterInfo.MapToElecConnector = "0"

        tempParameterInfo.Data = ""
        tempParameterInfo.Formula = CurrentParam.Formula

        ' In Visual Basic, comparing a Nothing string with "" gives True. A formula that is either
        ' Nothing or empty therefore leads to the current value being read.
        If tempParameterInfo.Formula = "" Then tempParameterInfo.Data = ReturnFamilyParameterValue(CurrentParam, MyDoc)

        tempParameterInfo.SortOrder = ""
        If CurrentParam.UserModifiable = False Then
            tempParameterInfo.UserModifiable = "0"

        Else
            tempParameterInfo.UserModifiable = "1"
        End If

        Return tempParameterInfo
    End Function

    ''' <summary>
    ''' Same mapping as SetParamInfoFromFamilyParam, with two differences: the caller supplies the
    ''' instance or type label, and Formula and Data are always empty. Any
    ''' exception goes to the caller's Try, which skips that parameter.
    ''' </summary>
    Private Function SetParamInfoFromProjectParam(CurrentParam As Parameter, TypeOrInstanceString As String) As ParameterInfo
        Dim tempParameterInfo As ParameterInfo
        If CurrentParam.IsShared Then
            tempParameterInfo.GUID = CurrentParam.GUID.ToString
        Else
            tempParameterInfo.GUID = "<Not Shared>"
        End If

        Dim tmpForgeTypeId As ForgeTypeId = CurrentParam.Definition.GetDataType
        Dim tmpDataType = GetDataTypeStringFromForgeTypeID(tmpForgeTypeId)
        ' No Nothing check is needed, because the lookup already returns "" for an unknown id.
        tempParameterInfo.DataType = tmpDataType

        tempParameterInfo.GroupName = ""
        tempParameterInfo.GroupNumber = ""

        Dim tmpGroupUnderString = GetDataTypeStringFromGroupForgeTypeID(CurrentParam.Definition.GetGroupTypeId)
        If tmpGroupUnderString.ToUpper = "INVALID" Then
            tmpGroupUnderString = "OTHER"
        ElseIf tmpGroupUnderString.ToUpper = "PG_AELECTRICAL" Then
            tmpGroupUnderString = "ELECTRICAL"
        ElseIf tmpGroupUnderString.ToUpper = "PG_GEOMETRY" Then
            tmpGroupUnderString = "DIMENSIONS"
        ElseIf tmpGroupUnderString.ToUpper = "PG_COUPLER_ARRAY" Then
            tmpGroupUnderString = "SET"

        Else
            tmpGroupUnderString = tmpGroupUnderString.Replace("PG_", "")
        End If
        tempParameterInfo.GroupUnder = tmpGroupUnderString


        tempParameterInfo.InstanceOrType = TypeOrInstanceString
        tempParameterInfo.Name = CurrentParam.Definition.Name
        tempParameterInfo.Source = MyDoc.Title ' "Add your code below to set a custom project name as source"
        tempParameterInfo.TemplateName = ""
        tempParameterInfo.Visible = "1"
        tempParameterInfo.MapToElecConnector = "0"

        tempParameterInfo.Data = ""
        tempParameterInfo.Formula = ""
        tempParameterInfo.SortOrder = ""
        If CurrentParam.UserModifiable = False Then
            tempParameterInfo.UserModifiable = "0"

        Else
            tempParameterInfo.UserModifiable = "1"
        End If

        Return tempParameterInfo
    End Function


    ''' <summary>
    ''' Returns the non-type elements of one built-in category. The ElementClassFilter is inverted,
    ''' so ElementType instances are excluded. The MyDoc parameter shadows the field, so the
    ''' document that is passed in is the one searched. The set is empty when nothing matches.
    ''' </summary>
    Public Function GetElementSetFromCategory(CategoryToFilter As BuiltInCategory, MyDoc As Document) As ElementSet
        GetElementSetFromCategory = New ElementSet
        GetElementSetFromCategory.Clear()

        Dim filteredElementCollector = New FilteredElementCollector(MyDoc)
        Dim categoryFilter = New ElementCategoryFilter(CategoryToFilter)
        Dim typeElementsFilter = New ElementClassFilter(GetType(ElementType), True)

        Dim combinedFilter = New LogicalAndFilter(categoryFilter, typeElementsFilter)
        Dim elementSet = filteredElementCollector.WherePasses(combinedFilter).ToElements()

        For Each element As Autodesk.Revit.DB.Element In elementSet
            ' Category.Id.Value is compared with the BuiltInCategory value. This keeps only
            ' elements whose own category is exactly the one requested.
            If element.Category.Id.Value = CategoryToFilter Then
                GetElementSetFromCategory.Insert(element)
            End If
        Next
    End Function


    ''' <summary>
    ''' When switched to shared-parameter mode, the template buttons are hidden. With an empty path
    ''' box, the list is cleared and the box is filled with the application's current
    ''' shared-parameter path in lowercase; that file is not loaded. Otherwise the file named in the
    ''' box is loaded and shown.
    ''' </summary>
    Private Sub SPFileRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles SPFileRadioButton.CheckedChanged

        If SPFileRadioButton.Checked Then

            RenameButton.Visible = False
            DeleteTemplateButton.Visible = False

            RefreshVisibilityFromRadionSelection()

            If SPFilePathBox.Text = "" Then
                CurrentParameterList.Clear()
                NoFoundParametersLabel.Visible = False
                SPFilePathBox.Text = MyDoc.Application.SharedParametersFilename.ToLower
                FillListFromCurrentParameterList()
            Else

                GetCurrentParameterListFromSPFile(SPFilePathBox.Text)
                FillListFromCurrentParameterList()
            End If

        End If

    End Sub


    ''' <summary>
    ''' OpenSharedParameterFile reads whichever file the application setting points at, so the
    ''' setting is switched to SPFileName, read, and then switched back. It is restored only when
    ''' the earlier value was non-empty, so with no earlier file the application keeps pointing at
    ''' SPFileName.
    ''' </summary>
    Private Sub GetCurrentParameterListFromSPFile(SPFileName As String)

        Dim tmpSharedParamFileString As String = MyApp.Application.SharedParametersFilename

        MyApp.Application.SharedParametersFilename = SPFileName

        ' A missing file leaves CurrentParameterList unchanged and shows a message before
        ' returning.
        If Not File.Exists(SPFileName) Then
            MsgBox("Cannot locate shared parameter file at: " & SPFileName)
            If tmpSharedParamFileString <> "" Then MyApp.Application.SharedParametersFilename = tmpSharedParamFileString
            Exit Sub
        End If

        Try
            ' The list is cleared only after the open succeeds. If the open returns Nothing,
            ' reading Groups throws, the Catch reports the error, and the list is left empty.
            Dim tmpDefinitionFile As DefinitionFile = MyApp.Application.OpenSharedParameterFile()

            CurrentParameterList.Clear()
            NoFoundParametersLabel.Visible = False
            Dim tmpParameterInfo As ParameterInfo

            ' Every definition in every group becomes one entry. The group name is kept in
            ' GroupName, and GroupUnder stays empty.
            For Each thisDefinitionGroup As DefinitionGroup In tmpDefinitionFile.Groups
                For Each ThisDefinition As ExternalDefinition In thisDefinitionGroup.Definitions

                    tmpParameterInfo.GUID = ThisDefinition.GUID.ToString
                    Dim tmpForgeTypeId As ForgeTypeId = ThisDefinition.GetDataType
                    Dim tmpDataType = GetDataTypeStringFromForgeTypeID(tmpForgeTypeId)
                    tmpParameterInfo.DataType = tmpDataType

                    tmpParameterInfo.GroupName = thisDefinitionGroup.Name
                    tmpParameterInfo.GroupNumber = ""
                    tmpParameterInfo.GroupUnder = ""
                    ' A shared-parameter file records no instance or type binding, so every entry
                    ' is labelled "Instance". The Source column holds the file path.
                    tmpParameterInfo.InstanceOrType = "Instance"
                    tmpParameterInfo.Name = ThisDefinition.Name
                    tmpParameterInfo.Source = SPFileName
                    tmpParameterInfo.TemplateName = ""
                    If ThisDefinition.Visible Then
                        tmpParameterInfo.Visible = "1"
                    Else
                        tmpParameterInfo.Visible = "0"
                    End If
                    tmpParameterInfo.MapToElecConnector = "0"

                    tmpParameterInfo.Data = ""
                    tmpParameterInfo.Formula = ""
                    tmpParameterInfo.SortOrder = ""
                    ' The definition's description becomes the tooltip, a field only this loader
                    ' fills.
                    tmpParameterInfo.Tooltip = ThisDefinition.Description
                    If ThisDefinition.UserModifiable = False Then
                        tmpParameterInfo.UserModifiable = "0"

                    Else
                        tmpParameterInfo.UserModifiable = "1"
                    End If

                    'Add the parameter group
                    CurrentParameterList.Add(tmpParameterInfo)
                Next
            Next

        Catch ex As Exception
            Dim errorInfo = ""
            MsgBox("Cannot load File: " & SPFileName & vbCrLf & "Error: " & ex.Message)

        End Try

        If tmpSharedParamFileString <> "" Then

            'Return the old shared parameter file name
            MyApp.Application.SharedParametersFilename = tmpSharedParamFileString

        End If

    End Sub

    ''' <summary>
    ''' Returns "" for group ids with no dictionary entry. Callers rely on a non-Nothing result
    ''' before calling ToUpper on it.
    ''' </summary>
    Private Function GetDataTypeStringFromGroupForgeTypeID(ReceivedForgeTypeID As ForgeTypeId) As String
        GetDataTypeStringFromGroupForgeTypeID = ""
        If ForgeDataTypeToGroupNameDictionary.ContainsKey(ReceivedForgeTypeID) Then
            GetDataTypeStringFromGroupForgeTypeID = ForgeDataTypeToGroupNameDictionary(ReceivedForgeTypeID)
        End If

    End Function

    ''' <summary>
    ''' Returns "" for data-type ids with no dictionary entry, which gives every DataType column a
    ''' string.
    ''' </summary>
    Private Function GetDataTypeStringFromForgeTypeID(ReceivedForgeTypeID As ForgeTypeId) As String
        GetDataTypeStringFromForgeTypeID = ""
        If ForgeDataTypeToNameDictionary.ContainsKey(ReceivedForgeTypeID) Then
            GetDataTypeStringFromForgeTypeID = ForgeDataTypeToNameDictionary(ReceivedForgeTypeID)
        End If

    End Function


    ''' <summary>
    ''' Lets the user choose a shared-parameter file. The dialog starts in the folder of the current
    ''' path, or in RFToolsFilesPath when the box is empty. The chosen file is added to the session
    ''' list and the combo box, then loaded into the grid.
    ''' </summary>
    Private Sub SPBrowseButton_Click(sender As Object, e As EventArgs) Handles SPBrowseButton.Click

        'Determine if Project currently has a specific shared parameter file, if it does, set the initial search for open directory 
        'to the shared parameter file location

        FileIO.FileSystem.CreateDirectory(RFToolsFilesPath)

        Dim tmpInitialPath As String
        If SPFilePathBox.Text <> "" Then
            Dim tmpFileInfo As New FileInfo(SPFilePathBox.Text)
            tmpInitialPath = tmpFileInfo.DirectoryName


        Else
            tmpInitialPath = RFToolsFilesPath
        End If

        Dim MyFileDialog As New OpenFileDialog
        MyFileDialog.InitialDirectory = tmpInitialPath
        MyFileDialog.Filter = "Text|*.txt|All files (*.*)|*.*"
        Dim DialogResult As DialogResult
        DialogResult = MyFileDialog.ShowDialog()

        If DialogResult = DialogResult.OK Then

            Try

                DoneInitializing = False
                SPFilePathBox.Text = MyFileDialog.FileName
                DoneInitializing = True

                If Not SPFilesListFromCurrentSession.Contains(MyFileDialog.FileName) Then SPFilesListFromCurrentSession.Add(MyFileDialog.FileName)

                'Determine if file is already listed in the defined shared parameter combo box, if not, add it

                Dim SPFileExistsInCombobox As Boolean = False
                ' The combo box comparison ignores case, so "C:\SP\a.txt" and "c:\sp\a.txt" count
                ' as the same entry. This matters because the radio handler writes the path in
                ' lowercase. The session list above compares case-sensitively and would keep both.
                For Each tmpString As String In SPFilePathBox.Items
                    If tmpString.ToLower = MyFileDialog.FileName.ToLower Then
                        SPFileExistsInCombobox = True
                        Exit For
                    End If
                Next

                If Not SPFileExistsInCombobox Then
                    SPFilePathBox.Items.Add(MyFileDialog.FileName)
                End If

                GetCurrentParameterListFromSPFile(SPFilePathBox.Text)
                FillListFromCurrentParameterList()

            Catch ex As Exception

                ' Errors from loading or filling the list are shown with the full exception text.
                MsgBox("Cannot load File: " & MyFileDialog.FileName & vbCrLf &
                       "Error: " & ex.ToString)


            End Try

        End If


    End Sub

#Region "Checking if Excel file is locked"
    ''' <summary>
    ''' Opening with FileShare.None fails with an IOException while any other process holds the
    ''' file, and that failure is reported as locked. A missing file raises FileNotFoundException,
    ''' an IOException, so it also returns True. Other exception types are not caught. Finally
    ''' releases the test handle.
    ''' </summary>
    Protected Overridable Function IsFileLocked(file As FileInfo) As Boolean
        Dim stream As FileStream = Nothing
        Try
            stream = file.Open(FileMode.Open, FileAccess.ReadWrite, FileShare.None)
        Catch ex As IOException
            'the file is unavailable because it is:
            'still being written to
            'or being processed by another thread
            'or does not exist (has already been processed)
            Dim d As String = ""
            Return True
        Finally
            If stream IsNot Nothing Then
                stream.Close()
            End If
        End Try
        Return False
    End Function
#End Region

#Region "Init, Open, Upgrade Spreadsheet"
    ''' <summary>
    ''' Attaches to a workbook. A locked file is taken to be open already, so BindToMoniker returns
    ''' the running workbook and its Parent gives the Excel application. Otherwise, or if binding
    ''' fails, a new Excel instance opens the file. It then activates the workbook, retrying while
    ''' the user confirms, and picks a worksheet.
    ''' </summary>
    Private Sub InitializeExcel(strXlsFile As String, VisibleMode As Boolean)

        If System.IO.File.Exists(strXlsFile) Then


            Dim MyFileInfo As New FileInfo(strXlsFile)

            Dim IsLocked As Boolean
            IsLocked = IsFileLocked(MyFileInfo)

            Try
                If IsLocked Then
                    mExcelWorkbook = (Marshal.BindToMoniker(strXlsFile))
                    mExcelApplication = CType(mExcelWorkbook.Parent, Excel.Application)


                Else
                    mExcelApplication = CType(CreateObject("Excel.Application"), Excel.Application)
                    mExcelWorkbook = mExcelApplication.Workbooks.Open(strXlsFile)
                End If
            Catch ex As Exception

                mExcelApplication = CType(CreateObject("Excel.Application"), Excel.Application)
                mExcelWorkbook = mExcelApplication.Workbooks.Open(strXlsFile)

                Exit Try

            End Try

        Else
            ' A missing file leaves all three Excel fields as they were.
            MsgBox("Could not locate file: " & strXlsFile, , "Missing File")
            Exit Sub
        End If

        Dim myExcelWorkWindow As Excel.Window


        ' Activation fails while Excel is busy, for example with a dialog open. OK repeats the
        ' whole block. Cancel leaves mExcelWorksheet Nothing and returns, which callers can check.
        While True

            Try

                mExcelWorkbook.Activate()

                ' The application is always made visible. VisibleMode only decides whether this
                ' workbook's windows are shown, and errors while setting them are ignored.
                mExcelApplication.Visible = True

                Try
                    For Each myExcelWorkWindow In mExcelWorkbook.Windows
                        myExcelWorkWindow.Visible = VisibleMode
                    Next
                Catch ex As Exception
                    Dim lKillingEror As String = ""
                End Try


                ' Screen updating is turned off and is still off when this method returns.
                mExcelApplication.ScreenUpdating = False


            Catch ex As Exception
                Dim result As DialogResult = MessageBox.Show("Unable to communicate with Excel worksheet.  Verify that any Excel dialog boxes are closed or " &
                          "manually open the excel file then click OK to continue." & vbNewLine & vbNewLine &
                          "Error result: " & ex.Message,
                          "Excel Not Ready",
                          MessageBoxButtons.OKCancel,
                          MessageBoxIcon.Question,
                          MessageBoxDefaultButton.Button1)

                If result = Windows.Forms.DialogResult.OK Then
                    Continue While

                Else

                    mExcelWorksheet = Nothing
                    Exit Sub
                End If

            End Try
            Exit While
        End While

        ' Cleared first so that a worksheet from an earlier call cannot stay selected.
        mExcelWorksheet = Nothing
        Dim MyWorksheet As Excel.Worksheet
        For Each MyWorksheet In mExcelWorkbook.Worksheets
            ' An exact, case-sensitive name match is tried first. If no sheet is named "Sheet1",
            ' the first worksheet of the workbook is used.
            If MyWorksheet.Name = "Sheet1" Then
                mExcelWorksheet = MyWorksheet
            End If
        Next

        If mExcelWorksheet Is Nothing Then
            For Each MyWorksheet In mExcelWorkbook.Worksheets
                mExcelWorksheet = MyWorksheet
                Exit For
            Next
        End If

    End Sub
#End Region


End Class
