Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit
Imports Autodesk.Revit.DB.Architecture
Imports System.IO
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Core
Imports Excel = Microsoft.Office.Interop.Excel

''' <summary>
''' Builds drawing sheets and plan or drafting views in the open Revit model from a two-list Excel
''' workbook, and can also generate that workbook from a template. The generate path
''' (SetUpExcelFile) opens the workbook through InitializeExcel, clears the "ViewList" and
''' "SheetList" named ranges, and writes rows from row 5 of the first tab using the second tab and
''' the level-to-number grid filled in Form_Load. The create path (CreateViewsAndSheetsFromExcel)
''' reads those rows back into NewSheetsToCreate and NewViewsToCreate inside one Revit transaction,
''' creates sheets and then views, applies templates and places viewports. Both paths share the
''' workbook and worksheet fields, so InitializeExcel must run before either touches the sheet. The
''' auto button chains the two: write the embedded template, generate, then create views only.
''' </summary>
Public Class SheetAndViewCreatorForm
    ''' <summary>
    ''' Command data passed in by Revit, kept so the constructor can reach the application and the
    ''' active document.
    ''' </summary>
    Dim revit As ExternalCommandData
    Dim MyApp As UIApplication
    Dim MyUIDoc As UIDocument
    ''' <summary>
    ''' The active document that every collector, transaction and creation call in this form works
    ''' against.
    ''' </summary>
    Dim MyDoc As Document
    Dim docs As DocumentSet
    Dim SelectedElements As ElementSet
    ''' <summary>
    ''' Default workbook path in the add-in's folder under My Documents, set once in the constructor
    ''' and used by the edit, generate and automatic buttons.
    ''' </summary>
    Dim MyFilePath As String
    ''' <summary>
    ''' The field initializer starts its own Excel application object, but InitializeExcel replaces
    ''' it with the parent of whichever workbook it binds to.
    ''' </summary>
    Dim mExcelApplication As New Excel.Application
    ''' <summary>
    ''' Workbook and worksheet are shared state: InitializeExcel sets both, and the reader and
    ''' SetUpExcelFile then index cells through them.
    ''' </summary>
    Dim mExcelWorkbook As Excel.Workbook
    Dim mExcelWorksheet As Excel.Worksheet
    ''' <summary>
    ''' Filled by the reader from columns K and L and grown one slot per row with ReDim Preserve;
    ''' each read starts them empty, so no rows of an earlier run are kept.
    ''' </summary>
    Dim NewSheetsToCreate() As SheetInfoToCreate
    Dim NewViewsToCreate() As ViewInfoToCreate
    ''' <summary>
    ''' One level name and the short number the sheet patterns substitute for "#"; Form_Load builds
    ''' a local array of these alongside the grid.
    ''' </summary>
    Structure LevelMap
        Property LevelName As String
        Property LevelID As String
    End Structure
    ''' <summary>
    ''' One row of the sheet list: column K holds the sheet number, column L the sheet name.
    ''' </summary>
    Structure SheetInfoToCreate
        Dim Number As String
        Dim Name As String
    End Structure

    Structure ViewInfoToCreate
        Dim Name As String
        Dim LevelName As String
        Dim SubDisciplineOverride As String
        Dim ViewTemplateName1 As String
        Dim ViewTemplateName2 As String
        Dim ViewTemplateName3 As String
        Dim ViewTemplateName4 As String
        Dim ViewType As String
        Dim PlaceOnSheetNum As String
    End Structure

    ''' <summary>
    ''' Revit passes the command data, and the designer controls must exist before the form can be
    ''' used, so InitializeComponent runs before the document fields are read.
    ''' </summary>
    Public Sub New(ByVal RevitData As ExternalCommandData)
        revit = RevitData
        InitializeComponent()
        MyApp = revit.Application
        MyUIDoc = MyApp.ActiveUIDocument
        ' Reads the document from the active UI document, so a document must be open when the
        ' command starts.
        MyDoc = MyApp.ActiveUIDocument.Document

        ' Get the path to the My Documents folder
        Dim MyDocFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        ' Append folder name to path
        Dim sFolder As String = MyDocFolder + "\" + "BradeRia Files" + "\"
        ' Create folder if it doesn't already exists
        FileIO.FileSystem.CreateDirectory(sFolder)
        ' Default filename
        Dim fileName As String = "View And Sheet Creator Data.xlsx"
        ' FileSystem.CreateDirectory does nothing if the folder already exists, so the path is
        ' valid whether or not this is the first run.
        MyFilePath = sFolder + fileName
    End Sub

    ''' <summary>
    ''' Full run from the list: the user picks the workbook and sheets may be created, because False
    ''' turns off views-only mode.
    ''' </summary>
    Private Sub CreateViewsSheetsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateViewsSheetsButton.Click

        CreateViewsAndSheetsFromExcel(False)

    End Sub

    ''' <summary>
    ''' With CreateOnlyViews True, no dialog is shown, the default workbook path is used, and sheet
    ''' creation is skipped even if its box is checked. Every model change sits inside one
    ''' transaction, which is committed at the end. A missing level or a failed format check rolls
    ''' back the whole run, including any sheets already made in it. Individual sheet or view
    ''' failures are only collected into a list and reported afterwards.
    ''' </summary>
    Private Sub CreateViewsAndSheetsFromExcel(ByVal CreateOnlyViews As Boolean)
        ViewSheetProgressBar.Value = 0
        ViewSheetProgressBar.Visible = True
        ViewSheetProgressLabel.Visible = True
        ' The transaction starts before the file dialog opens, so a cancelled dialog still ends in
        ' a Commit, but nothing has been changed by then.
        Dim SheetCreationTRX As New Transaction(MyDoc, "View and Sheet Creator")
        ' Get the path to the My Documents folder
        Dim MyDocFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        ' Append folder name to path
        Dim sFolder As String = MyDocFolder + "\" + "BradeRia Files" + "\"
        ' Create folder if it doesn't already exists
        FileIO.FileSystem.CreateDirectory(sFolder)

        ' Sub-transactions for single sheets and the temporary viewport deletion below need this
        ' outer transaction to be open.
        SheetCreationTRX.Start()

        If MyDoc.IsWorkshared = True Then
            Dim CentralFilePath As String = MyDoc.GetWorksharingCentralModelPath().CentralServerPath
        End If
        ' In views-only mode no dialog is shown, so ShowSelectForm keeps its default
        ' DialogResult.None and the Or below lets the run go on.
        Dim MyModelPath = MyDoc.PathName


        ' Display a dialog box for files
        Dim dig As New System.Windows.Forms.OpenFileDialog
        Dim ShowSelectForm As Windows.Forms.DialogResult
        'First we ask to create sheets, then we ask to create views and place existing sheets.  If we say create sheets then there needs to be an extra selection
        Dim fileName As String
        Dim folder As String

        If CreateOnlyViews = False Then
            folder = sFolder

            fileName = "View And Sheet Creator Data.xlsx"
            dig.FileName = fileName
            dig.InitialDirectory = folder
            ' Set filter
            dig.Filter = "Excel files|*.xls;*.xlsx;*.xlsm|All files (*.*)|*.*"
            ShowSelectForm = dig.ShowDialog()
        End If


        ' Proceeds only when the user confirmed a file or no dialog was needed; otherwise the
        ' method falls through to hide the progress bar and commit.
        If ShowSelectForm = Windows.Forms.DialogResult.OK Or CreateOnlyViews Then
            Try
                Dim NewExcelFileLocation As String
                If CreateOnlyViews = True Then
                    NewExcelFileLocation = sFolder + "View And Sheet Creator Data.xlsx"
                Else
                    NewExcelFileLocation = dig.FileName
                End If

                ' Binds the workbook and makes its windows visible, then the first worksheet by
                ' index is taken as the list tab whatever its name.
                InitializeExcel(NewExcelFileLocation, True)
                mExcelWorksheet = mExcelWorkbook.Worksheets(1)
                Dim SheetCountNumber As Integer = 0
                Dim SheetCount As Integer = 0
                ' Both lists start at spreadsheet row 5, with the header row above at row 4.
                Dim StartRowNumber As Integer = 5

                ' Check to see if this excel file format is the correct one.
                ' If not, show an error and call a rollback
                If mExcelWorksheet("K4").Value <> "SheetNumber" Then
                    ' Column K row 4 must hold the header "SheetNumber"; any other workbook is
                    ' rejected before anything is read, and the outer transaction is rolled back.
                    MsgBox("The selected file appears to be incompatible.", Title:="File Compatibility Check")
                    SheetCreationTRX.RollBack()
                    Exit Sub
                End If

                'Read the sheates and assign them to sheet array values
                ReDim NewSheetsToCreate(-1)
                ReDim NewViewsToCreate(-1)
                Try
                    ' Cells are read through the worksheet's late-bound default member. An empty
                    ' cell compares equal to "" in VB, so the loop stops at the first blank K
                    ' cell. Example: K5 and K6 filled and K7 blank give two entries at indexes 0
                    ' and 1.
                    Do Until CStr(mExcelWorksheet("K" & SheetCount + StartRowNumber).Value) = ""
                        ReDim Preserve NewSheetsToCreate(SheetCount)
                        NewSheetsToCreate(SheetCount).Number = mExcelWorksheet("K" & SheetCount + StartRowNumber).Value
                        NewSheetsToCreate(SheetCount).Name = mExcelWorksheet("L" & SheetCount + StartRowNumber).Value
                        SheetCount = SheetCount + 1
                    Loop
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try

                'Gather all the unique level names for the script
                SheetCount = 0
                Try
                    Do Until mExcelWorksheet("A" & SheetCount + StartRowNumber).Value = ""
                        ReDim Preserve NewViewsToCreate(SheetCount)

                        'Create Variables to store data from table
                        NewViewsToCreate(SheetCount).Name = mExcelWorksheet("A" & SheetCount + StartRowNumber).Value
                        NewViewsToCreate(SheetCount).LevelName = mExcelWorksheet("B" & SheetCount + StartRowNumber).Value
                        NewViewsToCreate(SheetCount).SubDisciplineOverride = mExcelWorksheet("C" & SheetCount + StartRowNumber).Value
                        NewViewsToCreate(SheetCount).ViewTemplateName1 = mExcelWorksheet("D" & SheetCount + StartRowNumber).Value
                        NewViewsToCreate(SheetCount).ViewTemplateName2 = mExcelWorksheet("E" & SheetCount + StartRowNumber).Value
                        NewViewsToCreate(SheetCount).ViewTemplateName3 = mExcelWorksheet("F" & SheetCount + StartRowNumber).Value
                        NewViewsToCreate(SheetCount).ViewTemplateName4 = mExcelWorksheet("G" & SheetCount + StartRowNumber).Value
                        NewViewsToCreate(SheetCount).ViewType = mExcelWorksheet("H" & SheetCount + StartRowNumber).Value
                        NewViewsToCreate(SheetCount).PlaceOnSheetNum = mExcelWorksheet("I" & SheetCount + StartRowNumber).Value

                        SheetCount = SheetCount + 1
                    Loop
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try

                ' CREATE SHEETS

                ' Actually create the sheets now
                Dim AreSheetsExisting As Boolean = False
                Dim SheetsThatExist As String = ""
                Dim ViewsThatExist As String = ""
                Dim AreViewsExisting As Boolean = False
                Dim TitleBlockNameDisplayCheck As Boolean = False
                Dim NoTitleBlocksFound As Boolean = False

                ' Sheets are created only in the full run with the box checked; in views-only mode
                ' placement can target only sheets already in the model.
                If CreateSheetsCheckBox.Checked And CreateOnlyViews = False Then
                    ' Show progress bars for the process
                    ViewSheetProgressLabel.Text = "Creating Sheets ..."
                    ' One progress step per sheet row.
                    ViewSheetProgressBar.Maximum = NewSheetsToCreate.Length

                    For SheetCount = 0 To NewSheetsToCreate.Length - 1

                        'Before using the title block data, we need two pieces of info.

                        Dim tblockToUse As FamilySymbol = Nothing

                        ' 1.  Make sure that we have a valid title block to load
                        Dim TitleBlocks As IList(Of Element)
                        ' Combo text has the form "Family: Type", built that way in Form_Load, and
                        ' the loop below compares against the same format.
                        Dim titleBlockName As String = TitleBlockComboBox.Text
                        Dim collector As New FilteredElementCollector(MyDoc)
                        Dim CatFilter As New ElementCategoryFilter(BuiltInCategory.OST_TitleBlocks)
                        Dim typeFitler As New ElementClassFilter(GetType(FamilySymbol))
                        Dim andTileBlockFitler As New LogicalAndFilter(CatFilter, typeFitler)
                        ' Keep title blocks in list to verify below
                        TitleBlocks = collector.WherePasses(andTileBlockFitler).ToElements()

                        ' 2.  Make sure the title block name is pulled properly from the form and convert 
                        '     comparison values to upper case.  Compares string only but could have also used
                        '     .equals if we wanted case sensitivity with '=='
                        If String.IsNullOrEmpty(titleBlockName) Then
                            ' Do nothing.  If the title block name is empty, no title block was selected.  
                            ' No sense processing
                        Else
                            ' The element set is IEnumerable - up-to-date, use a foreach
                            For Each titleBlock As FamilySymbol In TitleBlocks
                                ' Matching ignores case on both sides. For example, the text "a1
                                ' sheet: default" matches a family "A1 Sheet" with type "Default".
                                If (UCase(titleBlockName) = UCase(titleBlock.Family.Name & ": " & titleBlock.Name)) Then
                                    tblockToUse = titleBlock
                                    Exit For
                                End If
                            Next

                        End If

                        ' Confirm that a new title block was found before creating the sheet - either from the combobox warning
                        ' or if the blocks we iterated through did not return a valid match or no selection
                        If tblockToUse Is Nothing Then
                            ' The no-title-block message is shown once per run; the flag stops it
                            ' repeating for each sheet row.
                            If TitleBlocks.Count = 0 And NoTitleBlocksFound = False Then
                                MsgBox("There are no title blocks found in the project.")
                                NoTitleBlocksFound = True
                            End If


                            ' Try then next titleblock in the project.  If none were available to list in the combobox, then return nothing
                            ' since the prior logical statements would have already checked for a supplied yet invalid or non-existing 
                            ' titleblock to use
                            For Each titleBlock As FamilySymbol In TitleBlocks
                                tblockToUse = titleBlock

                                If TitleBlockNameDisplayCheck = False Then
                                    MsgBox("A Valid Titleblock Name was not listed.  Using project title block '" & titleBlock.Name & "'.")
                                    TitleBlockNameDisplayCheck = True
                                End If
                                Exit For
                            Next
                        End If


                        'Create the sheet with the user data now that we found a valid title block somehow
                        Dim MyNewSheet As ViewSheet
                        ' Each sheet gets its own sub-transaction, so a failure such as a
                        ' duplicate sheet number rolls back only that sheet. With no title block
                        ' at all, tblockToUse is Nothing, the Id access throws, and the sheet goes
                        ' into the not-created list.
                        Dim SheetInfoSubTrans As New SubTransaction(MyDoc)
                        SheetInfoSubTrans.Start()
                        Try
                            MyNewSheet = ViewSheet.Create(MyDoc, tblockToUse.Id)
                            MyNewSheet.Name = NewSheetsToCreate(SheetCount).Name
                            MyNewSheet.SheetNumber = NewSheetsToCreate(SheetCount).Number
                            SheetInfoSubTrans.Commit()
                        Catch ex As Exception
                            AreSheetsExisting = True
                            SheetsThatExist = SheetsThatExist & vbNewLine & "Sheet " & NewSheetsToCreate(SheetCount).Number
                            SheetInfoSubTrans.RollBack()
                        End Try

                        ' The loop runs on the UI thread without pumping messages, so Refresh is
                        ' needed to repaint the bar after each step.
                        ViewSheetProgressBar.Value = ViewSheetProgressBar.Value + 1
                        Me.Refresh()

                    Next SheetCount
                End If


                ' CREATE VIEWS
                If CreateViewsCheckBox.Checked Then
                    ' The bar is reset and its range changed to the view count, so sheets and
                    ' views each run from empty to full.
                    ViewSheetProgressBar.Value = 0
                    ViewSheetProgressLabel.Text = "Creating Views ..."
                    ViewSheetProgressBar.Maximum = NewViewsToCreate.Length
                    Me.Refresh()
                    For SheetCount = 0 To NewViewsToCreate.Length - 1

                        ' Each row is copied into locals; SheetCount is reused here as the index
                        ' into NewViewsToCreate.
                        Dim ViewName As String = NewViewsToCreate(SheetCount).Name
                        Dim LevelName As String = NewViewsToCreate(SheetCount).LevelName
                        Dim ViewTemplate1 As String = NewViewsToCreate(SheetCount).ViewTemplateName1
                        Dim ViewTemplate2 As String = NewViewsToCreate(SheetCount).ViewTemplateName2
                        Dim ViewTemplate3 As String = NewViewsToCreate(SheetCount).ViewTemplateName3
                        Dim ViewTemplate4 As String = NewViewsToCreate(SheetCount).ViewTemplateName4
                        Dim ViewSubDiscipline As String = NewViewsToCreate(SheetCount).SubDisciplineOverride
                        Dim PlaceViewOnSheetNum As String = NewViewsToCreate(SheetCount).PlaceOnSheetNum

                        'Find Level in excel attached to view and change the view level to that code.
                        ' Locate a level with the name in the spreadsheet
                        Dim LevelCollector As New FilteredElementCollector(MyDoc)
                        Dim LevelCollectorElement As New FilteredElementCollector(MyDoc)
                        Dim levelFilter As New ElementCategoryFilter(BuiltInCategory.OST_Levels)
                        ' Gathers every element in the Levels category; the TypeOf check below
                        ' keeps only Level instances before their names are compared.
                        Dim levels As IList(Of Element) = LevelCollectorElement.WherePasses(levelFilter).ToElements()
                        Dim levelFound As Level = Nothing

                        For Each lvl As Element In levels
                            If TypeOf lvl Is Level Then
                                Dim aLevel As Level = TryCast(lvl, Level)

                                ' Level names are compared without case, so a list entry "LEVEL 2"
                                ' finds a level named "Level 2"; the first match wins.
                                If UCase(aLevel.Name) = UCase(LevelName) Then
                                    levelFound = aLevel
                                    Exit For
                                End If
                            End If
                        Next

                        ' Announce the missing level name in the level map sheet if the loop finds nothing at the end.
                        If levelFound Is Nothing Then
                            ' The level is checked before the view type, so even drafting rows
                            ' need an existing level name. One unknown level stops the whole run
                            ' and rolls back everything created so far.
                            MsgBox("Somewhere in the excel file you must have some views that are scheduled to be created on a level called '" & LevelName & "'.  This level name cannot be found in your current project.  Check that your Excel file level names match existing level names and run the tool again.")
                            SheetCreationTRX.RollBack()
                            Exit Sub
                        End If

                        ' Get the view type to use from the project
                        Dim VFT_Type As ViewFamilyType
                        ' Chooses the first view family type of the needed kind in collector
                        ' order.
                        Dim VFT_Collector As New FilteredElementCollector(MyDoc)
                        Dim vftElements As ICollection(Of Element) = VFT_Collector.OfClass(GetType(ViewFamilyType)).ToElements()

                        For Each vft As Element In vftElements
                            Dim aViewFamily As ViewFamilyType = TryCast(vft, ViewFamilyType)
                            If Not aViewFamily Is Nothing Then

                                ' View type text is matched exactly and with case: "Ceiling"
                                ' selects a ceiling plan, "Drafting" a drafting view, and any
                                ' other value, blank included, a floor plan.
                                If aViewFamily.ViewFamily = ViewFamily.CeilingPlan And NewViewsToCreate(SheetCount).ViewType = "Ceiling" Then
                                    VFT_Type = aViewFamily
                                    Exit For
                                ElseIf aViewFamily.ViewFamily = ViewFamily.Drafting And NewViewsToCreate(SheetCount).ViewType = "Drafting" Then
                                    VFT_Type = aViewFamily
                                    Exit For
                                ElseIf aViewFamily.ViewFamily = ViewFamily.FloorPlan And NewViewsToCreate(SheetCount).ViewType <> "Drafting" And NewViewsToCreate(SheetCount).ViewType <> "Ceiling" Then
                                    VFT_Type = aViewFamily
                                    Exit For
                                End If
                            End If

                        Next

                        ' Create the view plan with the appropriate data or create a drafting view if necessary
                        Dim NewView As Autodesk.Revit.DB.View
                        ' All the steps for one view share this Try, so a failure at any step,
                        ' such as a duplicate name or a bad offset, adds the view to the
                        ' not-created list.
                        Try

                            If NewViewsToCreate(SheetCount).ViewType = "Drafting" Then
                                ' Drafting views are not tied to a level, so only the plan branch
                                ' uses levelFound.
                                NewView = Autodesk.Revit.DB.ViewDrafting.Create(MyDoc, VFT_Type.Id)
                                NewView.Name = ViewName
                            Else
                                NewView = Autodesk.Revit.DB.ViewPlan.Create(MyDoc, VFT_Type.Id, levelFound.Id)
                                NewView.Name = ViewName

                            End If

                            'Apply view templates now
                            If ViewTemplate1 <> "" Then
                                ' Only template 1 can be attached to the view, and only when the
                                ' lock box is checked; otherwise its settings are copied onto the
                                ' view once.
                                If LockViewTemplateCheckBox.Checked Then
                                    ApplyViewTemplateToView(NewView, ViewTemplate1, True)
                                Else
                                    ApplyViewTemplateToView(NewView, ViewTemplate1, False)
                                End If
                            End If
                            ' Templates 2 to 4 are always copied rather than attached, in order,
                            ' so a later template's settings overwrite earlier ones where they
                            ' overlap.
                            If ViewTemplate2 <> "" Then
                                ApplyViewTemplateToView(NewView, ViewTemplate2, False)
                            End If
                            If ViewTemplate3 <> "" Then
                                ApplyViewTemplateToView(NewView, ViewTemplate3, False)
                            End If
                            If ViewTemplate4 <> "" Then
                                ApplyViewTemplateToView(NewView, ViewTemplate4, False)
                            End If

                            ' Check to see if new discipline data is present
                            Dim DisciplineData = NewView.Parameters
                            ' Parameters are matched by their display name. A blank column C still
                            ' writes an empty string to Sub-Discipline.
                            For Each meter As Parameter In DisciplineData
                                If meter.Definition.Name = "Sub-Discipline" Then
                                    meter.Set(ViewSubDiscipline)
                                End If
                                ' Set the underlay to 'none'
                                If meter.Definition.Name = "Underlay" Then
                                    ' An id of -1 is the Revit API's invalid element id; writing
                                    ' it to the Underlay parameter clears the underlay level.
                                    Dim underlayID As New ElementId(-1)
                                    meter.Set(underlayID)
                                End If
                            Next

                            'Place Views on Sheets.  If No sheets present - then will result in failure of adding views but code should be ready to handle this if all views are new
                            If PlaceViewOnSheetCheckBox.Checked Then
                                Dim SheetsCollectorElement As New FilteredElementCollector(MyDoc)
                                Dim SheetFilter As New ElementCategoryFilter(BuiltInCategory.OST_Sheets)
                                ' The inverted class filter drops element types and keeps sheet
                                ' instances; TryCast below still skips anything that is not a
                                ' ViewSheet.
                                Dim SheetTypeFitler As New ElementClassFilter(GetType(ElementType), True)
                                Dim andSheetFitler As New LogicalAndFilter(SheetFilter, SheetTypeFitler)
                                Dim Sheets As IList(Of Element) = SheetsCollectorElement.WherePasses(andSheetFitler).ToElements()

                                For Each asheet As Element In Sheets
                                    Dim aViewSheet As ViewSheet = TryCast(asheet, ViewSheet)

                                    If aViewSheet Is Nothing Then
                                        Continue For
                                    End If

                                    If UCase(aViewSheet.SheetNumber) = UCase(PlaceViewOnSheetNum) Then
                                        'When replacing, ignore the current location and copy and place the new view where the old one was
                                        'First the problem with pasting is that a view and a sheet cannot be in the clipboard at the same time.
                                        'Change it so we just place the new view where you want it.
                                        'Need way to define location of view on new sheet.

                                        'Point to add it to temporarily

                                        Dim xyz1 As New XYZ(0, 0, 0)
                                        Dim vp As Viewport
                                        ' The viewport is first put at the sheet origin so its box
                                        ' size is known; the move below then shifts it into the
                                        ' lower right corner.
                                        vp = Viewport.Create(MyDoc, aViewSheet.Id, NewView.Id, xyz1)

                                        ' The initial outline values are overwritten inside the
                                        ' sub-transaction below whenever it starts.
                                        Dim CurrentViewportBoxMaxU As Double = aViewSheet.Outline.Max.U
                                        Dim CurrentViewportBoxMaxV As Double
                                        Dim CurrentViewportBoxMinU As Double
                                        Dim CurrentViewportBoxMinV As Double = aViewSheet.Outline.Min.V

                                        'FIND OUT IF THERE IS ALREADY A VIEWPORT ON SHEET
                                        Dim X As New SubTransaction(MyDoc)
                                        ' Viewports are deleted only inside a sub-transaction that
                                        ' is always rolled back. This lets the sheet outline be
                                        ' read without any viewports, the new one included, and
                                        ' then all of them come back unchanged.
                                        If (X.Start() = TransactionStatus.Started) Then
                                            'Do things now
                                            For Each VPID As ElementId In aViewSheet.GetAllViewports
                                                MyDoc.Delete(VPID)
                                            Next

                                            CurrentViewportBoxMinU = aViewSheet.Outline.Min.U
                                            CurrentViewportBoxMinV = aViewSheet.Outline.Min.V

                                            CurrentViewportBoxMaxU = aViewSheet.Outline.Max.U
                                            CurrentViewportBoxMaxV = aViewSheet.Outline.Min.V

                                            X.RollBack() 'Only roll back the temp deleted viewports so you don't conflict with the new added viewport.
                                        End If

                                        ' Centre and size are read from the viewport box at its
                                        ' temporary origin position; they are what the move
                                        ' distance is worked out from.
                                        Dim NewViewPortCenter As XYZ = ((vp.GetBoxOutline.MaximumPoint) + vp.GetBoxOutline.MinimumPoint) / 2
                                        Dim XSize As Double = vp.GetBoxOutline.MaximumPoint.X - vp.GetBoxOutline.MinimumPoint.X
                                        Dim YSize As Double = vp.GetBoxOutline.MaximumPoint.Y - vp.GetBoxOutline.MinimumPoint.Y
                                        ' Offsets are in feet and converted from the text boxes
                                        ' implicitly; text that is not a number throws here, and
                                        ' the view is reported as not created.
                                        Dim XOffset As Double = XOffsetTextBox.Text
                                        Dim YOffset As Double = YOffsetTextBox.Text

                                        ' Example: with a sheet Max.U of 2.8 and Min.V of 0, a box
                                        ' from -0.5 to 0.5 by -0.4 to 0.4 (centre 0, sizes 1 and
                                        ' 0.8), and offsets 0.6 and 0.2: X = 2.8 - 0 - 0.5 - 0.6 =
                                        ' 1.7 and Y = 0 - 0 + 0.4 + 0.2 = 0.6. After the move the
                                        ' right edge sits at 2.2 and the bottom edge at 0.2.
                                        Dim X_Value As Double = CurrentViewportBoxMaxU - NewViewPortCenter.X - (XSize / 2) - XOffset 'Moves view to align with right side with half the viewport's size from the right side at the outline but 6 inches over.
                                        Dim Y_Value As Double = CurrentViewportBoxMinV - NewViewPortCenter.Y + (YSize / 2) + YOffset 'Takes the size of the viewport and adds half of it to the value from origin and adds 2 inches above the lower right corner
                                        Dim MyOffset As New XYZ(X_Value, Y_Value, 0)
                                        ElementTransformUtils.MoveElement(MyDoc, vp.Id, MyOffset)

                                        Exit For
                                    End If
                                Next

                            End If

                        Catch ex As Exception
                            ' The report wording covers any failure, because every exception in
                            ' the view block ends up here.
                            AreViewsExisting = True
                            ViewsThatExist = ViewsThatExist & vbNewLine & NewViewsToCreate(SheetCount).Name
                        End Try

                        ViewSheetProgressBar.Value = ViewSheetProgressBar.Value + 1
                        Me.Refresh()
                    Next SheetCount

                End If

                ' Skipped views and skipped sheets are reported in separate boxes after all rows
                ' are done, then the completion message follows.
                If AreViewsExisting Then
                    MsgBox("The following views were not created because they either already exist, the level name was incorrect, or not enough information was supplied: " & vbNewLine & ViewsThatExist, , Title:="View Creation")
                End If

                If AreSheetsExisting Then
                    MsgBox("The following sheets were not created because they either already exist or not enough information was supplied: " & vbNewLine & SheetsThatExist, , Title:="Sheet Creation")
                End If

                MsgBox("Done creating new sheets/views.", , Title:="Sheet and View Creation")

            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        End If
        ViewSheetProgressBar.Visible = False
        ViewSheetProgressLabel.Visible = False
        ' Commits whatever the sub-transactions kept; failed sheets were already rolled back on
        ' their own.
        SheetCreationTRX.Commit()

    End Sub

    ''' <summary>
    ''' Finds the view template whose name matches exactly, with case, and either attaches it
    ''' (LockToView) or copies its settings once. If no template has that name, the view is left
    ''' unchanged without any message.
    ''' </summary>
    Private Sub ApplyViewTemplateToView(ByVal CurrentViewToProcess As Autodesk.Revit.DB.View, ByVal TemplateName As String, ByVal LockToView As Boolean)
        Dim MyViewTemplate As Autodesk.Revit.DB.View = Nothing
        Dim collector As New FilteredElementCollector(MyDoc)
        Dim ViewCollectorElement As New FilteredElementCollector(MyDoc)
        Dim BuiltInViewFilter As New ElementCategoryFilter(BuiltInCategory.OST_Views)
        ' Collects everything in the Views category, then keeps only views flagged as templates.
        Dim ViewTemplates As IList(Of Element) = ViewCollectorElement.WherePasses(BuiltInViewFilter).ToElements()

        'Get the view template and put it in a variable
        For Each aTemplate As Element In ViewTemplates
            If TypeOf aTemplate Is Autodesk.Revit.DB.View Then
                Dim MasterView As Autodesk.Revit.DB.View = TryCast(aTemplate, Autodesk.Revit.DB.View)

                If MasterView.IsTemplate Then
                    ' There is no Exit For, so if two templates share a name the last one in
                    ' collector order is used.
                    If MasterView.Name = TemplateName Then
                        MyViewTemplate = MasterView
                    End If
                End If
            End If
        Next
        If Not MyViewTemplate Is Nothing Then
            'Apply template to selected View
            If LockToView Then
                CurrentViewToProcess.ViewTemplateId = MyViewTemplate.Id
            Else
                CurrentViewToProcess.ApplyViewTemplateParameters(MyViewTemplate)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Runs once when the form opens. It fills the title block list and builds the editable
    ''' level-to-number grid that SetUpExcelFile reads back.
    ''' </summary>
    Private Sub SheetAndViewCreatorForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Add Titleblocks to combo box
        Dim MyStrings() As String
        Dim i As Integer = 0
        'Get titleblock list of available titleblocks on sheet so that if no titleblock types are listed, we can quit the sub first.

        Dim collector As New FilteredElementCollector(MyDoc)
        Dim CatFilter As New ElementCategoryFilter(BuiltInCategory.OST_TitleBlocks)
        Dim typeFitler As New ElementClassFilter(GetType(FamilySymbol))
        Dim andTileBlockFitler As New LogicalAndFilter(CatFilter, typeFitler)
        ' Same title block filter as the sheet loop, so the combo entries and the names compared
        ' there come from one source.
        Dim TitleBlocks As IList(Of Element) = collector.WherePasses(andTileBlockFitler).ToElements()
        For Each blockType As Element In TitleBlocks
            ' The filter only returns FamilySymbol elements, so this implicit narrowing cannot
            ' fail.
            Dim aTitleBlock As FamilySymbol = blockType
            ReDim Preserve MyStrings(i)
            MyStrings(i) = aTitleBlock.Family.Name & ": " & aTitleBlock.Name
            i = i + 1
        Next
        TitleBlockComboBox.Items.Clear()

        ' MyStrings is ReDim'd only inside the loop, so it stays Nothing exactly when the project
        ' has no title blocks.
        If MyStrings Is Nothing Then
            MsgBox("There are no Titleblocks loaded in the project.  Sheet creator tools will not function properly without a Titleblock.  Please load a Titleblock into the project before creating sheets.", , Title:="Missing Titleblock")
        Else
            ' The combo is Sorted, so index 0 is the first name in alphabetical order, not the
            ' first one collected.
            TitleBlockComboBox.Items.AddRange(MyStrings)
            TitleBlockComboBox.SelectedIndex = 0
        End If


        ' Get  the level name map
        Dim myLevels = GetElementSetFromCategory(BuiltInCategory.OST_Levels)

        ' The array is local and only mirrors the grid; SetUpExcelFile reads the grid, where the
        ' user may edit the Level ID column (the name column is read-only).
        Dim MyLevelMapArray(0) As LevelMap
        Dim MyLevelCount As Integer = 0
        Dim TestAsString As String = ""
        For Each aLevel As Element In myLevels
            Try
                ' InStr returns a position, and any non-zero value counts as True. The match is
                ' case-sensitive, so "first floor" maps to "1" but "First Floor" goes to the Else
                ' branch and becomes "FIRST FLOOR".
                If InStr(aLevel.Name, "first") Then
                    TestAsString = "1"
                ElseIf InStr(aLevel.Name, "second") Then
                    TestAsString = "2"
                ElseIf InStr(aLevel.Name, "third") Then
                    TestAsString = "3"
                ElseIf InStr(aLevel.Name, "fourth") Then
                    TestAsString = "4"
                ElseIf InStr(aLevel.Name, "fifth") Then
                    TestAsString = "5"
                ElseIf InStr(aLevel.Name, "sixth") Then
                    TestAsString = "6"
                ElseIf InStr(aLevel.Name, "seventh") Then
                    TestAsString = "7"
                ElseIf InStr(aLevel.Name, "eighth") Then
                    TestAsString = "8"
                ElseIf InStr(aLevel.Name, "ninth") Then
                    TestAsString = "9"
                ElseIf InStr(aLevel.Name, "tenth") Then
                    TestAsString = "10"
                Else
                    ' Otherwise the word LEVEL is removed after upper-casing. For example, "Level
                    ' 2" gives "LEVEL 2", then " 2", then "2"; a name that is only "Level" is left
                    ' empty and becomes "X".
                    TestAsString = Trim(UCase(aLevel.Name).Replace("LEVEL", ""))
                    If TestAsString = "" Then
                        TestAsString = "X"
                    End If
                End If
            Catch ex As Exception
                TestAsString = "X"
            End Try

            ReDim Preserve MyLevelMapArray(MyLevelCount)
            MyLevelMapArray(MyLevelCount).LevelName = aLevel.Name
            MyLevelMapArray(MyLevelCount).LevelID = TestAsString
            ' The grid row order follows the collector order of levels, and the grid's columns are
            ' name then number.
            DataGridView1.Rows.Add(New Object() {aLevel.Name, TestAsString})


            MyLevelCount = MyLevelCount + 1
        Next
        DataGridView1.Refresh()

    End Sub

    ''' <summary>
    ''' Returns the instances, not types, of one built-in category, in collector order. The form
    ''' uses it for levels.
    ''' </summary>
    Function GetElementSetFromCategory(ByVal CategoryToFilter As BuiltInCategory) As ElementSet
        ' Initiate empty Elementset to fill
        Dim Myset = New ElementSet()
        Myset.Clear()
        Dim anElement As Element

        ' Set collector to filter list
        Dim collector As New FilteredElementCollector(MyDoc)

        Dim CatFilter As New ElementCategoryFilter(CategoryToFilter)
        ' Passing True inverts the class filter, so element types are excluded and only instances
        ' pass.
        Dim classFilter As New ElementClassFilter(GetType(ElementType), True)
        Dim andFilter As New LogicalAndFilter(CatFilter, classFilter)
        Dim collectedElements As ICollection(Of Element) = collector.WherePasses(andFilter).ToElements()

        For Each anElement In collectedElements
            ' Return require elements to list

            'Take symbols and place them in a collection in the element set and return that
            If anElement.Category.Id.Value = CategoryToFilter Then
                Myset.Insert(anElement)
            End If
        Next anElement

        ' Return the element
        Return Myset

    End Function

    ''' <summary>
    ''' Opens a chosen workbook in its default application for hand editing. The embedded template
    ''' is written first only when the default file does not exist yet, so earlier edits are never
    ''' overwritten here.
    ''' </summary>
    Private Sub EditTemplatButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditTemplatButton.Click
        ' Get the path to the My Documents folder
        Dim MyDocFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        ' Append folder name to path
        Dim sFolder As String = MyDocFolder + "\" + "BradeRia Files" + "\"
        ' Create folder if it doesn't already exists
        FileIO.FileSystem.CreateDirectory(sFolder)
        ' Dir returns an empty string when no file matches the path, which is how a missing
        ' default workbook is detected.
        If Dir(MyFilePath, FileAttribute.Normal) = ("") Then
            ' Attempt to extract the template to My Documents so that we can manipulate it 
            Try
                System.IO.File.WriteAllBytes(MyFilePath, My.Resources.View_And_Sheet_Creator_Data)
            Catch ex As Exception
                ' A file held open by another program is told apart from other write failures only
                ' by the exception's message text.
                If ex.Message.Contains("cannot access") Then
                    MsgBox("Excel File is in use: '" & MyFilePath & "'." & Environment.NewLine & Environment.NewLine &
                           "Please close the current Excel file before overwriting it.", , Title:="File In Use")
                Else
                    MsgBox("Failed to create new Excel File: " & MyFilePath & " from template." & Environment.NewLine &
                           "Error: " & ex.ToString())
                End If
            End Try
        End If

        ' Display a dialog box for folders
        ' Define default filter and file name
        Dim fileName As String
        Dim folder As String
        folder = sFolder
        Dim dig As New System.Windows.Forms.OpenFileDialog

        fileName = "View And Sheet Creator Data.xlsx"
        dig.InitialDirectory = folder
        dig.FileName = fileName
        ' Set filter
        dig.Filter = "Excel files|*.xls;*.xlsx;*.xlsm|All files (*.*)|*.*"
        Dim ExcelFileResult As Windows.Forms.DialogResult
        ExcelFileResult = dig.ShowDialog()
        If ExcelFileResult = Windows.Forms.DialogResult.OK Then

            Try
                ' Shell execution lets Windows open the file with the program registered for its
                ' extension instead of starting Excel directly.
                Dim p As New ProcessStartInfo()
                p.UseShellExecute = True
                p.FileName = dig.FileName
                Process.Start(p)
            Catch ex As Exception
                MsgBox("Cannot load Excel File: " & MyFilePath & Environment.NewLine &
                       "Error: " & ex.ToString())
            End Try

        End If

    End Sub

    ''' <summary>
    ''' Standard mode overwrites the default workbook with the embedded template every time; saved
    ''' mode lets the user pick any workbook. Either way the chosen workbook is then refilled by
    ''' SetUpExcelFile.
    ''' </summary>
    Private Sub CreateTemplateButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateTemplateButton.Click

        ' Get the path to the My Documents folder
        Dim MyDocFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        ' Append folder name to path
        Dim sFolder As String = MyDocFolder + "\" + "BradeRia Files" + "\"
        ' Create folder if it doesn't already exists
        FileIO.FileSystem.CreateDirectory(sFolder)

        Dim ExcelPathToUse As String
        If StandardTemplateRadio.Checked = True Then
            ' Attempt to extract the template to My Documents so that we can manipulate it 
            Try
                ' If this write fails the message is shown, but the method still goes on and fills
                ' whatever file is at the default path.
                System.IO.File.WriteAllBytes(MyFilePath, My.Resources.View_And_Sheet_Creator_Data)
            Catch ex As Exception
                If ex.Message.Contains("cannot access") Then
                    MsgBox("Excel File is in use: '" & MyFilePath & "'." & Environment.NewLine & Environment.NewLine &
                           "Please close the current Excel file before overwriting it.", , Title:="File In Use")
                Else
                    MsgBox("Failed to create new Excel File: " & MyFilePath & " from template." & Environment.NewLine &
                           "Error: " & ex.ToString())
                End If
            End Try
            ExcelPathToUse = MyFilePath
        Else
            ' Display a dialog box to find the primary excel file with all the data
            Dim dig As New System.Windows.Forms.OpenFileDialog

            ' Define default filter and file name
            Dim fileName As String
            Dim folder As String
            fileName = "View And Sheet Creator Data.xlsx"
            folder = sFolder
            dig.FileName = fileName
            dig.InitialDirectory = folder
            ' Set filter
            dig.Filter = "Excel files|*.xls;*.xlsx;*.xlsm|All files (*.*)|*.*"
            Dim ExcelFileResult As Windows.Forms.DialogResult
            ExcelFileResult = dig.ShowDialog()
            ' Process on OK clicked
            If ExcelFileResult = Windows.Forms.DialogResult.OK Then
                ExcelPathToUse = dig.FileName
            Else
                ' Cancelling the dialog leaves the workbook untouched and skips the completion
                ' message.
                Exit Sub
            End If
        End If

        SetUpExcelFile(ExcelPathToUse)

        MsgBox("Finished creating lists", , Title:="Generate Lists")

    End Sub

    ''' <summary>
    ''' Rebuilds the two lists in the first tab from the rows on the second tab, starting at row 3.
    ''' Sheet rows come from columns S-T, then from each level with the V pattern and W name suffix.
    ''' View rows come from C-I for the active level, then K-Q for each level. Output starts at row
    ''' 5 in columns K-L for sheets and A-H for views, and the workbook is saved at the end.
    ''' </summary>
    Private Sub SetUpExcelFile(ByVal ExcelPathToUse As String)
        Try

            InitializeExcel(ExcelPathToUse, True)
            ' Find the right tabs to open
            Dim DataSheet As Excel.Worksheet
            Dim excelrange As Excel.Range = Nothing

            ' Loop through worksheets
            mExcelWorksheet = Nothing
            For Each Worksheet As Excel.Worksheet In mExcelWorkbook.Worksheets
                ' The list tab is the worksheet named "Sheet1"; the following Nothing check takes
                ' the first worksheet when no tab has that name.
                If Worksheet.Name = "Sheet1" Then mExcelWorksheet = Worksheet
            Next Worksheet

            ' Set the worksheet to the first sheet if no other sheets are found
            If mExcelWorksheet Is Nothing Then
                For Each Worksheet As Excel.Worksheet In mExcelWorkbook.Worksheets
                    mExcelWorksheet = Worksheet
                    Exit For
                Next Worksheet
            End If

            ' Loop through worksheets
            For Each Worksheet As Excel.Worksheet In mExcelWorkbook.Worksheets
                ' The source tab is the one named "Sheet2"; if none exists, the first worksheet by
                ' index is used as the source instead.
                If Worksheet.Name = "Sheet2" Then DataSheet = Worksheet
            Next Worksheet

            'Set the worksheet to the first sheet if no other sheets are found
            If DataSheet Is Nothing Then
                DataSheet = CType(mExcelWorkbook.Worksheets(1), Excel.Worksheet)
            End If

            'Get first sheet - start with populating the sheet with the information 
            For Each MyRange As Excel.Name In mExcelWorkbook.Names
                ' Clearing the "ViewList" named range first means a shorter new list leaves no
                ' rows from the previous run. Delete shifts the cells below upward.
                If MyRange.Name = "ViewList" Then
                    Dim ReferencedWorksheetIndex As Integer = MyRange.RefersToRange.Worksheet.Index
                    Dim ReferencedRange As Object = mExcelWorkbook.Worksheets(ReferencedWorksheetIndex)
                    excelrange = ReferencedRange.Range(MyRange.RefersTo)
                    Exit For
                End If
            Next
            If excelrange IsNot Nothing Then
                excelrange.Select()
                excelrange.Delete()
                mExcelWorksheet.Range("A5").Select()

            End If

            excelrange = Nothing
            For Each MyRange As Excel.Name In mExcelWorkbook.Names
                ' The sheet list is cleared the same way through the "SheetList" named range
                ' before it is refilled.
                If MyRange.Name = "SheetList" Then
                    Dim ReferencedWorksheetIndex As Integer = MyRange.RefersToRange.Worksheet.Index
                    Dim ReferencedRange As Object = mExcelWorkbook.Worksheets(ReferencedWorksheetIndex)
                    excelrange = ReferencedRange.Range(MyRange.RefersTo)
                    Exit For
                End If
            Next

            If excelrange IsNot Nothing Then
                excelrange.Select()
                excelrange.Delete()
                mExcelWorksheet.Range("A5").Select()
            End If


            ' Read Data from excel file and populate the sheets with data from Revit model.
            Dim SheetCountNumber As Integer = 0
            Dim LevelCount As Integer = 0
            Dim StartRowNumber As Integer = 5
            ' The fixed first data row on the source tab, added to LevelCount to form each source
            ' row number.
            Dim SourceFirstRow As Integer = 3

            Dim GenTool As GeneralTools = New GeneralTools
            Dim Myset = GenTool.GetElementSetFromCategory(MyDoc, BuiltInCategory.OST_Levels)

            'Create Sheets first using the excel workbook

            Try
                ' Fixed sheets are copied first, S to K and T to L, until the first blank S cell.
                ' SheetCountNumber keeps running, so the per-level rows below follow straight
                ' after them.
                Do Until CStr(DataSheet.Range("S" & LevelCount + SourceFirstRow).Value) = ""
                    mExcelWorksheet.Range("K" & SheetCountNumber + StartRowNumber).Value = DataSheet.Range("S" & LevelCount + SourceFirstRow).Value
                    mExcelWorksheet.Range("L" & SheetCountNumber + StartRowNumber).Value = DataSheet.Range("T" & LevelCount + SourceFirstRow).Value
                    SheetCountNumber = SheetCountNumber + 1
                    LevelCount = LevelCount + 1
                Loop
                ' Now create a list of possible views using the data fromt eh revit model

                ' Cycle through all levels and append to end of view names
                Dim OriginalView As Autodesk.Revit.DB.View = MyDoc.ActiveView

                Try

                    For Each myElement As Element In Myset

                        'Create Level objects to pass into function later
                        Dim LevelElement As Level
                        LevelElement = TryCast(myElement, Level)

                        ' Create scheduled sheet name using map and user designated info 
                        Dim ViewNameBase As String = LevelElement.Name
                        Dim LevelNumberToFind As String = ""
                        ' The grid's name column is compared with case to the level name; the
                        ' first match supplies the number, and a level missing from the grid gets
                        ' "X".
                        For LevelMapNum = 0 To DataGridView1.Rows.Count - 1
                            If ViewNameBase = DataGridView1.Rows(LevelMapNum).Cells(0).Value Then
                                LevelNumberToFind = DataGridView1.Rows(LevelMapNum).Cells(1).Value
                                Exit For
                            End If
                        Next
                        If LevelNumberToFind = "" Then LevelNumberToFind = "X"

                        ' The source row index restarts for each level, so every pattern in column
                        ' V is repeated once per level.
                        LevelCount = 0 'Start at the beginning of the level list
                        'Start at the beginning of the excel list row and copy everything to the main excel sheet then offset it out according to level


                        Do Until DataSheet.Range("V" & LevelCount + SourceFirstRow).Value = ""

                            'Gather user name base for views from the data sheet
                            Dim user_given_range As String = DataSheet.Range("V" & LevelCount + SourceFirstRow).Value

                            'Put view name base into view sheet
                            mExcelWorksheet.Range("K" & SheetCountNumber + StartRowNumber).Value = user_given_range.Replace("#", LevelNumberToFind)
                            ' Calc level format in view name
                            mExcelWorksheet.Range("L" & SheetCountNumber + StartRowNumber).Value = UCase(LevelElement.Name) & " - " & DataSheet.Range("W" & LevelCount + SourceFirstRow).Value
                            SheetCountNumber = SheetCountNumber + 1

                            LevelCount = LevelCount + 1
                        Loop
                    Next

                Catch ex As Exception
                End Try
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try

            ' Writes A to H only: name, level, sub-discipline, four template names and view type,
            ' matching what the reader takes from those columns.
            Try
                ' Write the top of the view list starting at row 5 in columns A-G and work down for each element in the lists

                Dim listrow As Integer = 0
                LevelCount = 0

                Dim activeLvl As Autodesk.Revit.DB.View = MyDoc.ActiveView
                ' See if current level is view active to set the defaults in the schedules
                Dim CurrentLvl As Level = CType(MyDoc.GetElement(activeLvl.LevelId), Level)

                ' Default to first level if floor plan cannot be located.
                If CurrentLvl Is Nothing Then
                    For Each myElement As Element In Myset

                        'Create Level objects to pass into function later
                        CurrentLvl = TryCast(myElement, Level)
                        Exit For
                    Next
                End If

                Do Until DataSheet.Range("C" & LevelCount + SourceFirstRow).Value = ""
                    mExcelWorksheet.Range("A" & listrow + StartRowNumber).Value = DataSheet.Range("C" & LevelCount + SourceFirstRow).Value
                    ' Set the default level to be the current active level.  Leave blank if current view is not a level based view.
                    mExcelWorksheet.Range("B" & listrow + StartRowNumber).Value = CurrentLvl.Name
                    mExcelWorksheet.Range("C" & listrow + StartRowNumber).Value = DataSheet.Range("D" & LevelCount + SourceFirstRow).Value
                    mExcelWorksheet.Range("D" & listrow + StartRowNumber).Value = DataSheet.Range("E" & LevelCount + SourceFirstRow).Value
                    mExcelWorksheet.Range("E" & listrow + StartRowNumber).Value = DataSheet.Range("F" & LevelCount + SourceFirstRow).Value
                    mExcelWorksheet.Range("F" & listrow + StartRowNumber).Value = DataSheet.Range("G" & LevelCount + SourceFirstRow).Value
                    mExcelWorksheet.Range("G" & listrow + StartRowNumber).Value = DataSheet.Range("H" & LevelCount + SourceFirstRow).Value
                    mExcelWorksheet.Range("H" & listrow + StartRowNumber).Value = DataSheet.Range("I" & LevelCount + SourceFirstRow).Value
                    listrow = listrow + 1
                    LevelCount = LevelCount + 1
                Loop

                ' Repeat and repeat again to fill all levels for view list
                Try
                    ' Rows from columns K to Q are then repeated for every level, with the view
                    ' name prefixed. Example: level "Level 2" and K text "HVAC" give "Level 2 -
                    ' HVAC".
                    For Each myElement As Element In Myset

                        'Create Level objects to pass into function later
                        CurrentLvl = TryCast(myElement, Level)
                        LevelCount = 0

                        Do Until DataSheet.Range("K" & LevelCount + SourceFirstRow).Value = ""
                            mExcelWorksheet.Range("A" & listrow + StartRowNumber).Value = CurrentLvl.Name & " - " & DataSheet.Range("K" & LevelCount + SourceFirstRow).Value
                            ' Set the default level to be the current active level.  Leave blank if current view is not a level based view.
                            mExcelWorksheet.Range("B" & listrow + StartRowNumber).Value = CurrentLvl.Name
                            mExcelWorksheet.Range("C" & listrow + StartRowNumber).Value = DataSheet.Range("L" & LevelCount + SourceFirstRow).Value
                            mExcelWorksheet.Range("D" & listrow + StartRowNumber).Value = DataSheet.Range("M" & LevelCount + SourceFirstRow).Value
                            mExcelWorksheet.Range("E" & listrow + StartRowNumber).Value = DataSheet.Range("N" & LevelCount + SourceFirstRow).Value
                            mExcelWorksheet.Range("F" & listrow + StartRowNumber).Value = DataSheet.Range("O" & LevelCount + SourceFirstRow).Value
                            mExcelWorksheet.Range("G" & listrow + StartRowNumber).Value = DataSheet.Range("P" & LevelCount + SourceFirstRow).Value
                            mExcelWorksheet.Range("H" & listrow + StartRowNumber).Value = DataSheet.Range("Q" & LevelCount + SourceFirstRow).Value
                            listrow = listrow + 1
                            LevelCount = LevelCount + 1
                        Loop
                    Next
                Catch ex As Exception 'This except code gets executed on the very last run of the code which is fine.  We do not want to see the error message on every non-valid code reference.

                End Try
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
            ' Saving persists the rebuilt lists, so the create step, which reopens the file by
            ' path, reads the new rows.
            mExcelWorkbook.Save()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Binding a file moniker opens the workbook in Excel, or reuses one that already has it open,
    ''' and returns the workbook object. Its parent then becomes the application this form works
    ''' with.
    ''' </summary>
    Private Sub InitializeExcel(ByVal strXlsFile As String, ByVal VisibleMode As Boolean)
        ' Open the Excel workbook from the passed in file name
        mExcelWorkbook = Marshal.BindToMoniker(strXlsFile)
        mExcelApplication = mExcelWorkbook.Parent
        ' The application is always made visible; VisibleMode only controls whether the workbook's
        ' own windows are shown.
        mExcelApplication.Visible = True
        ' Hide or show Excel
        For Each Window As Excel.Window In mExcelWorkbook.Windows
            Window.Visible = VisibleMode
        Next
        ' Picks the tab named "Sheet1" as the current worksheet and activates it. Otherwise the
        ' field keeps any earlier value, or falls back to the first worksheet when it is Nothing.
        For Each Worksheet As Excel.Worksheet In mExcelWorkbook.Worksheets
            If Worksheet.Name = "Sheet1" Then
                mExcelWorksheet = Worksheet
                mExcelWorksheet.Activate()
            End If
        Next
        If mExcelWorksheet Is Nothing Then
            mExcelWorksheet = CType(mExcelWorkbook.Worksheets(1), Excel.Worksheet)
        End If
    End Sub

    ''' <summary>
    ''' Makes the workbook's windows visible again, releases the workbook reference, and quits Excel
    ''' with alerts turned off so no save prompt blocks the quit.
    ''' </summary>
    Private Sub FinalizeExcel()
        For Each Window As Excel.Window In mExcelWorkbook.Windows
            Window.Visible = True
        Next
        mExcelWorkbook = Nothing
        mExcelApplication.DisplayAlerts = False
        mExcelApplication.Quit()
        mExcelApplication = Nothing
    End Sub

    ''' <summary>
    ''' One-click path: overwrite the default workbook with the embedded template, generate the
    ''' lists for every level, then create views from it without a dialog and without creating
    ''' sheets.
    ''' </summary>
    Private Sub AutoCreateViewsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AutoCreateViewsButton.Click

        ' Attempt to extract the template to My Documents so that we can manipulate it 
        Try
            System.IO.File.WriteAllBytes(MyFilePath, My.Resources.View_And_Sheet_Creator_Data)
        Catch ex As Exception
            If ex.Message.Contains("cannot access") Then
                MsgBox("Excel File is in use: '" & MyFilePath & "'." & Environment.NewLine & Environment.NewLine &
                       "Please close the current Excel file before overwriting it.", , Title:="File In Use")
            Else
                MsgBox("Failed to create new Excel File: " & MyFilePath & " from template." & Environment.NewLine &
                       "Error: " & ex.ToString())
            End If
        End Try

        'Create Views and Sheets based on the XlBook's user data
        SetUpExcelFile(MyFilePath)
        ' True selects views-only mode, which reads the default path the lists were just written
        ' to.
        CreateViewsAndSheetsFromExcel(True)


    End Sub

End Class
