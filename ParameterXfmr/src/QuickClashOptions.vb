Imports Autodesk.Revit.DB.Analysis
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.UI
Imports System.Math
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports System.IO

Public Class QuickClashOptions
    ''' <summary>
    ''' Stays False until a constructor has set MyApp and MyDoc. The designer sets Checked on radio
    ''' buttons and check boxes inside InitializeComponent, which raises their CheckedChanged
    ''' handlers. Those handlers and RefreshSheetAndViewList test this flag, so they do nothing
    ''' before a Revit document is available.
    ''' </summary>
    Dim FinishedInitializing As Boolean = False
    ''' <summary>
    ''' Captured from the active UI document at construction. Every collector, transaction and
    ''' selection in the form works against MyDoc, so the form acts on whichever document was active
    ''' when it was created.
    ''' </summary>
    Private MyApp As Autodesk.Revit.UI.UIApplication
    Private MyDoc As Autodesk.Revit.DB.Document
    Private MyUIDoc As Autodesk.Revit.UI.UIDocument
    ''' <summary>
    ''' Refilled from ParamXfmrFunctions.GetLinkedDocuments on every clash run and then copied into
    ''' ListOfDocsToClash.
    ''' </summary>
    Dim ListOfLinkedDocs As New DocumentSet
    ''' <summary>
    ''' Set by the Cancel button and polled by the sheet, view, viewport and element loops. The
    ''' click can only be handled during a run because ClashViewAndActivateTempViewTemplate calls
    ''' DoEvents every ten elements.
    ''' </summary>
    Dim HasCancelled As Boolean 'Detects if user has cancelled the operation
    ''' <summary>
    ''' Filled as a side effect of GetListofCategoriesAndSubcategories. Every caller clears it
    ''' first, then checks the list box items whose exact text appears here.
    ''' </summary>
    Dim ListOfPreCheckedCategories As New List(Of String) 'List of category names that are checked by default
    ''' <summary>
    ''' Category ids used as the pre-checked set when the settings file gives no usable ids.
    ''' </summary>
    Dim ListOfOriginalCategoryIDs As New List(Of Integer) 'List of original IDs used by the tool
    ''' <summary>
    ''' View templates found when the form loads. ClashViewAndActivateTempViewTemplate matches the
    ''' combo box text against their names, so two templates with the same name resolve to the first
    ''' one listed.
    ''' </summary>
    Dim CurrentListOfViewTemplates As New List(Of View)

    ''' <summary>
    ''' Holds one entry per clashing element pair recorded in a view during the last run. It is
    ''' cleared at the start of each run and grouped by GenerateHTMLFromCurrentClashes into the
    ''' report.
    ''' </summary>
    Dim ListOfAllClashTypesPerView As New List(Of ClashTypesPerView)

    ''' <summary>
    ''' ElementIds of the categories checked for the current run. They build MyMultiCategoryFilter,
    ''' which restricts both the elements taken from a view and the elements they are tested
    ''' against.
    ''' </summary>
    Dim SelectedCategoryIDS As New List(Of ElementId)
    ''' <summary>
    ''' Supplies the linked documents and the link transforms used during a clash run.
    ''' </summary>
    Dim ParamXfmrFunctions As ParameterXfmrForm

    ''' <summary>
    ''' Lists the linked documents first and the host document last. Each source element's solid is
    ''' tested against every document in this list.
    ''' </summary>
    Public ListOfDocsToClash As New List(Of Document)
    ''' <summary>
    ''' Built in RunQuickClashButton_Click before any view is processed. Both collectors in
    ''' ClashViewAndActivateTempViewTemplate pass through it, so it must be set before that function
    ''' runs.
    ''' </summary>
    Public MyMultiCategoryFilter As ElementMulticategoryFilter

    ''' <summary>
    ''' One recorded clash: the label of the view it was found in, the alphabetically ordered
    ''' category pair, and the two elements involved. The element ids are split into host-model and
    ''' linked-model lists, and the worksharing creator names are kept in parallel lists in the same
    ''' order.
    ''' </summary>
    Public Structure ClashTypesPerView
        Dim ViewName As String
        Dim ClashType As String
        Dim InvolvedElementIDs As List(Of ElementId)
        Dim InvolvedLinkedElementIDs As List(Of ElementId)
        Dim InvolvedUserIDs As List(Of String)
        Dim InvolvedLinkedUserIDs As List(Of String)
    End Structure

    ''' <summary>
    ''' Also builds and pre-checks the category list before the form loads. The Load handler then
    ''' rebuilds that list, so the list the user sees is the one built in Load.
    ''' </summary>
    Public Sub New(ByVal uiapp As UIApplication, ByVal messageString As String)
        ' This call is required by the designer.
        InitializeComponent()

        ' When the user's domain differs from the one named here and messageString lacks the given
        ' text, the constructor shows an error and returns. In that case MyApp, MyDoc and
        ' ParamXfmrFunctions are never assigned, and FinishedInitializing stays False.
        If Environment.UserDomainName.ToUpper <> "TT" Then
            If messageString.Contains("RFProjects") = False Then
                MsgBox("Unable to initialize form.", MsgBoxStyle.ApplicationModal, "ERROR CODE: ID-10-T")
                Exit Sub
            End If
        End If

        MyApp = uiapp
        MyUIDoc = MyApp.ActiveUIDocument
        MyDoc = MyApp.ActiveUIDocument.Document

        'Fill out categories to be checked
        ListOfOriginalCategoryIDs.Add(-2008000)
        ListOfOriginalCategoryIDs.Add(-2008010)
        ListOfOriginalCategoryIDs.Add(-2008020)
        ListOfOriginalCategoryIDs.Add(-2008050)
        ListOfOriginalCategoryIDs.Add(-2008044)
        ListOfOriginalCategoryIDs.Add(-2008049)
        ListOfOriginalCategoryIDs.Add(-2008132)
        ListOfOriginalCategoryIDs.Add(-2008128)
        ListOfOriginalCategoryIDs.Add(-2008126)
        ListOfOriginalCategoryIDs.Add(-2008013)
        ListOfOriginalCategoryIDs.Add(-2001040)
        ListOfOriginalCategoryIDs.Add(-2001043)
        ListOfOriginalCategoryIDs.Add(-2001120)
        ListOfOriginalCategoryIDs.Add(-2001140)
        ListOfOriginalCategoryIDs.Add(-2001046)
        ListOfOriginalCategoryIDs.Add(-2008193)
        ListOfOriginalCategoryIDs.Add(-2008208)
        ListOfOriginalCategoryIDs.Add(-2001350)
        ListOfOriginalCategoryIDs.Add(-2001330)
        ListOfOriginalCategoryIDs.Add(-2001300)
        ListOfOriginalCategoryIDs.Add(-2001320)
        ListOfOriginalCategoryIDs.Add(-2001336)
        ListOfOriginalCategoryIDs.Add(-2008130)

        ' Both collections are cleared first because GetListofCategoriesAndSubcategories appends
        ' to ListOfPreCheckedCategories rather than replacing it.
        CategoryCheckedListBox.Items.Clear()
        ListOfPreCheckedCategories.Clear()

        ' The returned names are model categories only. The names the call also placed in
        ' ListOfPreCheckedCategories are checked by the loop below, matched on the exact display
        ' string.
        Dim TempCategoryList As List(Of String) = GetListofCategoriesAndSubcategories()
        CategoryCheckedListBox.Items.AddRange(TempCategoryList.ToArray)

        For i = 0 To CategoryCheckedListBox.Items.Count - 1
            If ListOfPreCheckedCategories.Contains(CategoryCheckedListBox.Items.Item(i).ToString) Then
                CategoryCheckedListBox.SetItemChecked(i, True)
            End If
        Next

        ' Built with the same text that passed the check above.
        ParamXfmrFunctions = New ParameterXfmrForm(uiapp, "RFProjects")

        FinishedInitializing = True
    End Sub

    ''' <summary>
    ''' For callers that supply only the UI application. It skips the check and the category setup
    ''' and leaves both to the Load handler.
    ''' </summary>
    Public Sub New(ByVal uiapp As UIApplication)
        ' This call is required by the designer.
        InitializeComponent()

        MyApp = uiapp
        MyUIDoc = MyApp.ActiveUIDocument
        MyDoc = MyApp.ActiveUIDocument.Document
        ParamXfmrFunctions = New ParameterXfmrForm(uiapp, "RFProjects")
        FinishedInitializing = True
    End Sub

    ''' <summary>
    ''' For the external-command entry point. ParamXfmrFunctions is built from the command data here
    ''' instead of from the application.
    ''' </summary>
    Public Sub New(ByVal revit As ExternalCommandData)
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim uiapp As UIApplication = revit.Application

        MyApp = uiapp
        MyUIDoc = MyApp.ActiveUIDocument
        MyDoc = MyApp.ActiveUIDocument.Document
        ParamXfmrFunctions = New ParameterXfmrForm(revit)
        FinishedInitializing = True
    End Sub

    ''' <summary>
    ''' Runs after a constructor has set MyDoc and FinishedInitializing; RefreshSheetAndViewList
    ''' needs both to do anything. It rebuilds the category list from saved defaults, fills the
    ''' sheet/view list and checks every item, and loads the document's view templates into the
    ''' combo box.
    ''' </summary>
    Private Sub QuickClashOptions_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'Fill out categories to be checked
        ListOfOriginalCategoryIDs.Add(-2008000)
        ListOfOriginalCategoryIDs.Add(-2008010)
        ListOfOriginalCategoryIDs.Add(-2008020)
        ListOfOriginalCategoryIDs.Add(-2008050)
        ListOfOriginalCategoryIDs.Add(-2008044)
        ListOfOriginalCategoryIDs.Add(-2008049)
        ListOfOriginalCategoryIDs.Add(-2008132)
        ListOfOriginalCategoryIDs.Add(-2008128)
        ListOfOriginalCategoryIDs.Add(-2008126)
        ListOfOriginalCategoryIDs.Add(-2008013)
        ListOfOriginalCategoryIDs.Add(-2001040)
        ListOfOriginalCategoryIDs.Add(-2001043)
        ListOfOriginalCategoryIDs.Add(-2001120)
        ListOfOriginalCategoryIDs.Add(-2001140)
        ListOfOriginalCategoryIDs.Add(-2001046)
        ListOfOriginalCategoryIDs.Add(-2008193)
        ListOfOriginalCategoryIDs.Add(-2008208)
        ListOfOriginalCategoryIDs.Add(-2001350)
        ListOfOriginalCategoryIDs.Add(-2001330)
        ListOfOriginalCategoryIDs.Add(-2001300)
        ListOfOriginalCategoryIDs.Add(-2001320)
        ListOfOriginalCategoryIDs.Add(-2001336)
        ListOfOriginalCategoryIDs.Add(-2008130)

        CategoryCheckedListBox.Items.Clear()
        ListOfPreCheckedCategories.Clear()

        Dim TempCategoryList As List(Of String) = GetListofCategoriesAndSubcategories()
        CategoryCheckedListBox.Items.AddRange(TempCategoryList.ToArray)

        For i = 0 To CategoryCheckedListBox.Items.Count - 1
            If ListOfPreCheckedCategories.Contains(CategoryCheckedListBox.Items.Item(i).ToString) Then
                CategoryCheckedListBox.SetItemChecked(i, True)
            End If
        Next

        ' Recomputed from CheckedItems after the loop so the label shows the final total.
        CategoryCountLabel.Text = CategoryCheckedListBox.CheckedItems.Count & " Categories Selected"

        '------------------SHEETS VIEW SELECT SETUP
        RefreshSheetAndViewList()

        ' Every listed item is checked by default. The designer checks only SheetsCheckBox, so the
        ' list holds sheets alone when the form first opens.
        For i = 0 To SheetsViewsCheckedListBox.Items.Count - 1
            SheetsViewsCheckedListBox.SetItemChecked(i, True)
        Next

        ViewCountLabel.Text = SheetsViewsCheckedListBox.CheckedItems.Count & " Items Selected"

        '--------------VIEW TEMPLATES
        CurrentListOfViewTemplates.Clear()
        ViewTemplateComboBox.Items.Clear()
        ' The blank first entry lets the user pick no template. The box is Sorted, so the blank
        ' string stays at the top.
        ViewTemplateComboBox.Items.Add("")
        ' The Views category returns views and view templates alike. Only elements with IsTemplate
        ' set are kept, in collector order, for both the combo box and CurrentListOfViewTemplates.
        Dim FilterCollector = New FilteredElementCollector(MyDoc)
        Dim categoryFilter = New ElementCategoryFilter(BuiltInCategory.OST_Views)
        Dim ElementsOnView As ICollection(Of Element) = FilterCollector.WherePasses(categoryFilter).ToElements
        For Each tempelem As Element In ElementsOnView
            If TypeOf tempelem Is View Then
                Dim viewElem As View = TryCast(tempelem, View)
                If viewElem.IsTemplate = True Then
                    CurrentListOfViewTemplates.Add(viewElem)
                    ViewTemplateComboBox.Items.Add(viewElem.Name)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns the category names offered in the category list: only top-level categories from
    ''' MyDoc.Settings.Categories, despite the name. As side effects it adds the pre-checked names
    ''' to ListOfPreCheckedCategories and sets the template check box and combo box from the saved
    ''' default template.
    ''' </summary>
    Private Function GetListofCategoriesAndSubcategories() As List(Of String)
        Dim ListOfCategoriesAndSubcategories As New List(Of String)
        Dim IDsToAdd As New List(Of Integer)

        ' The settings file sits at a fixed path under the user's Documents folder.
        ' SetAsDefaultsButton_Click and RestoreDefaultsButton_Click build the same path.
        Dim MySettingsFolderPath As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        Dim ParamXfmrFolderPath As String = MySettingsFolderPath & "\RFTools Files\"
        Dim ParamXfmrSettingsINIPath As String = ParamXfmrFolderPath & "RFSettings.ini"
        If File.Exists(ParamXfmrSettingsINIPath) = True Then
            ' The stored value is the comma-separated id list written by
            ' SetAsDefaultsButton_Click. Example: "12,,x,34" yields 12 and 34, because the empty
            ' entry is skipped and "x" fails the Integer conversion and is dropped by the empty
            ' Catch.
            Dim ListOfIDsToUse As String = FileRoutines.ReadValueFromIni("DefaultClashCategoryIDs", ParamXfmrSettingsINIPath)
            Dim ListOfIDsToUseAsArray As String() = ListOfIDsToUse.Split(",")
            For Each tempID As String In ListOfIDsToUseAsArray
                Try
                    If tempID <> "" Then
                        Dim TempInt As Integer = tempID
                        IDsToAdd.Add(TempInt)
                    End If
                Catch ex As Exception
                    Dim IgnoredText As String = ""
                End Try
            Next
            ' A Nothing result leaves the template controls as they are, and an empty string
            ' unchecks the template box. Any other text checks the box and puts that name in the
            ' combo box, even if no template by that name exists.
            Dim LastViewTemplate As String = FileRoutines.ReadValueFromIni("DefaultClashViewTemplate", ParamXfmrSettingsINIPath)
            If Not LastViewTemplate Is Nothing Then
                If LastViewTemplate = "" Then
                    TemporaryViewTemplateCheckBox.Checked = False
                    ViewTemplateComboBox.Text = ""
                Else
                    TemporaryViewTemplateCheckBox.Checked = True
                    ViewTemplateComboBox.Text = LastViewTemplate
                End If
            End If
        End If

        ' An absent or empty setting, or one whose entries all failed to convert, falls back to
        ' the built-in list. That is why RestoreDefaultsButton_Click only has to blank the
        ' setting.
        If IDsToAdd.Count = 0 Then
            For Each TempID As Integer In ListOfOriginalCategoryIDs
                IDsToAdd.Add(TempID)
            Next
        End If

        ' Only model categories that allow bound parameters are offered. Names containing ".dwg"
        ' are skipped, and a repeated name is added once.
        For Each tempcategory As Category In MyDoc.Settings.Categories
            Try
                Dim somestring As String = tempcategory.Name
                If somestring.ToLower.Contains(".dwg") = True Then
                    Continue For
                End If
                If ListOfCategoriesAndSubcategories.Contains(somestring) = False Then
                    If tempcategory.CategoryType = CategoryType.Model And tempcategory.AllowsBoundParameters = True Then
                        ' Id.Value is narrowed with CInt so it can be compared with the stored
                        ' Integer ids. A category is pre-checked when its id is in IDsToAdd.
                        If IDsToAdd.Contains(CInt(tempcategory.Id.Value)) = True Then
                            ListOfPreCheckedCategories.Add((somestring))
                        End If
                        ListOfCategoriesAndSubcategories.Add(somestring)
                    End If
                End If
            Catch ex As Exception
                ' A category whose properties throw is left out of the list.
                Dim IgnoredText As String = ""
            End Try
        Next

        Return ListOfCategoriesAndSubcategories
    End Function

    ''' <summary>
    ''' Maps a displayed name back to a Category by scanning every open document, linked ones
    ''' included. It returns the first top-level category whose Name matches, or the first
    ''' subcategory whose "Parent: Sub" label matches. It returns Nothing when no open document has
    ''' the name, and callers drop such names.
    ''' </summary>
    Function GetCategoryFromString(ByVal CurrentCategory As String) As Category
        Dim CategoryToReturn As Category = Nothing

        For Each Doc As Document In MyApp.Application.Documents
            For Each tempcategory As Category In Doc.Settings.Categories
                Try
                    If tempcategory.Name = CurrentCategory Then
                        CategoryToReturn = tempcategory
                        Return CategoryToReturn
                    End If
                    For Each tempsubcat As Category In tempcategory.SubCategories
                        Try
                            If tempcategory.Name & ": " & tempsubcat.Name = CurrentCategory Then
                                CategoryToReturn = tempsubcat
                                Return CategoryToReturn
                            End If
                        Catch ex As Exception
                        End Try
                    Next
                Catch ex As Exception
                End Try
            Next
        Next

        Return CategoryToReturn
    End Function

    ''' <summary>
    ''' Runs the clash for either the active view/sheet or the checked list items inside a single
    ''' transaction. It first resets the results and resolves the checked categories into
    ''' MyMultiCategoryFilter, then gathers the documents, clashes each view in turn and relabels
    ''' the list, commits, and opens the report.
    ''' </summary>
    Private Sub RunQuickClashButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RunQuickClashButton.Click
        ' Holds the last result returned by ClashViewAndActivateTempViewTemplate. It starts as
        ' "-1", and the report opens automatically at the end only if some view replaced that
        ' value.
        Dim CurrentClashString As String = "-1"
        ListOfAllClashTypesPerView.Clear()

        ViewClashReportLinkLabel.Visible = False

        ' The sheet count and the sheet ids for printing are gathered afresh on every run and
        ' handed to the report viewer.
        NumberOfSheetsInReport = 0
        ListOfSheetsToPrint.Clear()

        'Allow the user to cancel out of the operation
        ProgressBar1.Visible = True
        ExcelCancelButton.Visible = True
        HasCancelled = False

        ' Checked names are turned back into categories through GetCategoryFromString. Names that
        ' no open document knows are dropped silently, so the count test below sees only
        ' categories that resolved.
        Dim SelectedCategories As IList(Of Category) = New List(Of Category)() 'Create an empty list of categories
        For Each sCategory As String In CategoryCheckedListBox.CheckedItems()
            Dim tempCategory As Category = GetCategoryFromString(sCategory) 'Get the category based on the string
            If Not tempCategory Is Nothing Then
                SelectedCategories.Add(tempCategory) 'Add to category list
            End If
        Next

        SelectedCategoryIDS.Clear()
        For Each tempcategory As Category In SelectedCategories
            SelectedCategoryIDS.Add(tempcategory.Id)
        Next

        ' Stops before any transaction is opened when no checked name resolved to a category.
        If SelectedCategoryIDS.Count = 0 Then
            MsgBox("Select one or more categories to clash against.", MsgBoxStyle.ApplicationModal, "No Categories Selected")
            Exit Sub
        End If
        ' The same filter restricts both the source elements and the elements they are tested
        ' against, so only checked categories can clash with each other.
        MyMultiCategoryFilter = New ElementMulticategoryFilter(SelectedCategoryIDS)

        ' Sheets and views are collected once per run. The selected-items branch looks up each
        ' checked entry by name in these two lists.
        Dim MySheetCollector = New FilteredElementCollector(MyDoc)
        Dim categoryFilter = New ElementCategoryFilter(BuiltInCategory.OST_Sheets)
        Dim SheetsList As ICollection(Of Element) = MySheetCollector.WherePasses(categoryFilter).WhereElementIsNotElementType.ToElements

        Dim MyViewCollector = New FilteredElementCollector(MyDoc)
        Dim categoryFilter2 = New ElementCategoryFilter(BuiltInCategory.OST_Views)
        Dim ViewsList As ICollection(Of Element) = MyViewCollector.WherePasses(categoryFilter2).WhereElementIsNotElementType.ToElements

        ' Rebuilt on every run: the linked documents first, then MyDoc.
        ListOfLinkedDocs = ParamXfmrFunctions.GetLinkedDocuments(MyDoc)
        ListOfDocsToClash.Clear()
        For Each tempDoc As Document In ListOfLinkedDocs
            ListOfDocsToClash.Add(tempDoc)
        Next
        ListOfDocsToClash.Add(MyDoc)

        ' One transaction covers every view processed and is committed once after the loops. All
        ' analysis results, display styles and temporary templates from a run therefore land in
        ' the document together.
        Using t As Transaction = New Transaction(MyDoc, "Show Clashes In View")
        t.Start()

        ' When a sheet is active, every view placed on it is clashed and the sheet always joins
        ' the print list. When any other view is active, only that view is clashed.
        If CurrentViewRadioButton.Checked = True Then
            Dim tempview As View = MyDoc.ActiveView

            Dim tempVSheet As ViewSheet = TryCast(tempview, ViewSheet)
            If Not tempVSheet Is Nothing Then
                ListOfSheetsToPrint.Add(tempVSheet.Id)
                NumberOfSheetsInReport = NumberOfSheetsInReport + 1

                Dim ProcessViewportsCount As Integer = 0
                Dim ClashesFoundCount As Integer = 0

                ' Each viewport's ViewId gives the placed view that is actually clashed. The
                ' progress text counts every viewport, including any whose view cannot be found.
                Dim viewportIds = tempVSheet.GetAllViewports()
                Dim count As Integer = 0
                For Each Vportid As ElementId In viewportIds
                    If HasCancelled = True Then
                        Exit For
                    End If

                    count = count + 1
                    Dim ThisViewport As Viewport = CType(MyDoc.GetElement(Vportid), Viewport)
                    Dim ThisViewID As ElementId = ThisViewport.ViewId
                    Dim ThisView As View = CType(MyDoc.GetElement(ThisViewID), View)
                    If Not ThisView Is Nothing Then
                        ProcessViewportsCount = ProcessViewportsCount + 1
                        ProgressLabel.Text = "Processing Viewport " & count & " of " & viewportIds.Count & "..."
                        ProgressLabel.Visible = True

                        CurrentClashString = ClashViewAndActivateTempViewTemplate(ThisView)
                        ' A numeric result is added to the sheet total; a result of "-1" ends the
                        ' viewport loop early.
                        If CurrentClashString <> "-1" Then
                            Dim ClashCountInCurrentView As Integer = 0
                            Try
                                ClashCountInCurrentView = CInt(CurrentClashString)
                                ClashesFoundCount = ClashesFoundCount + ClashCountInCurrentView
                            Catch ex As Exception
                            End Try
                        Else
                            Exit For
                        End If
                    End If
                Next

                ProgressLabel.Visible = False
            Else
                ProgressLabel.Text = "Processing view..."
                ProgressLabel.Visible = True
                CurrentClashString = ClashViewAndActivateTempViewTemplate(tempview)
                ProgressLabel.Visible = False
            End If
        ElseIf SelectedViewsRadioButton.Checked = True Then
            ' Collects index and new-label pairs; the items are renamed only after the loop ends,
            ' so the CheckedItems collection is not altered while it is being enumerated.
            Dim ChecklistItemNames As New List(Of ChecklistNewName)
            If SheetsViewsCheckedListBox.CheckedItems.Count = 0 Then
                MsgBox("Please select sheets or views from the list.", MsgBoxStyle.ApplicationModal, "No Views Selected")
            Else
                Dim ProcessedItemsCount As Integer = 0
                Dim ClashesFoundCount As Integer = 0
                For Each tempitem As String In SheetsViewsCheckedListBox.CheckedItems
                    Dim CurrentListBoxItemName As String = ""
                    ' A previous run may have appended " (Clashes: n)" to the label, and it is cut
                    ' off so the name can be compared. Example: "Sheet: A101: Level 1 (Clashes:
                    ' 3)" becomes "Sheet: A101: Level 1".
                    If tempitem.Contains(" (Clashes:") = True Then
                        CurrentListBoxItemName = tempitem.Substring(0, tempitem.IndexOf(" (Clashes:"))
                    Else
                        CurrentListBoxItemName = tempitem
                    End If

                    If HasCancelled = True Then
                        Exit For
                    End If

                    ProcessedItemsCount = ProcessedItemsCount + 1
                    ProgressLabel.Text = "Processing item " & ProcessedItemsCount & " of " & SheetsViewsCheckedListBox.CheckedItems.Count & "..."
                    ProgressLabel.Visible = True

                    Try
                        ' "Sheet: " is seven characters, so Substring(7) leaves "A101: Level 1".
                        ' That text is compared with the same SheetNumber & ": " & Name format
                        ' that RefreshSheetAndViewList used to build the label.
                        If tempitem.StartsWith("Sheet: ") = True Then
                            Dim tempSheetName As String = CurrentListBoxItemName.Substring(7)
                            For Each CurrentSheet As ViewSheet In SheetsList
                                If HasCancelled = True Then
                                    Exit For
                                End If

                                Dim NewSheetName As String = CurrentSheet.SheetNumber & ": " & CurrentSheet.Name
                                If NewSheetName = tempSheetName Then
                                    ' Sums the clashes across all of this sheet's viewports. Only
                                    ' a sheet with more than zero clashes is added to the print
                                    ' list and relabelled, and the search of SheetsList stops at
                                    ' the first sheet whose label matches.
                                    Dim ClashCountInCurrentSheet As Integer = 0
                                    Dim viewportIdsInSheet = CurrentSheet.GetAllViewports()
                                    Dim countnum As Integer = 0
                                    For Each Vportid As ElementId In viewportIdsInSheet
                                        If HasCancelled = True Then
                                            Exit For
                                        End If

                                        countnum = countnum + 1
                                        Dim ThisViewport As Viewport = CType(MyDoc.GetElement(Vportid), Viewport)
                                        Dim ThisViewID As ElementId = ThisViewport.ViewId
                                        Dim ThisView As View = CType(MyDoc.GetElement(ThisViewID), View)
                                        If Not ThisView Is Nothing Then
                                            CurrentClashString = ClashViewAndActivateTempViewTemplate(ThisView)
                                            If CurrentClashString <> "-1" Then
                                                Dim ClashCountInThisView As Integer = 0
                                                Try
                                                    ClashCountInThisView = CInt(CurrentClashString)
                                                    ClashesFoundCount = ClashesFoundCount + ClashCountInThisView
                                                    ClashCountInCurrentSheet = ClashCountInCurrentSheet + ClashCountInThisView
                                                Catch ex As Exception
                                                End Try
                                            Else
                                                Exit For
                                            End If
                                        End If
                                    Next

                                    If ClashCountInCurrentSheet > 0 Then
                                        ListOfSheetsToPrint.Add(CurrentSheet.Id)
                                        NumberOfSheetsInReport = NumberOfSheetsInReport + 1

                                        Dim tempitemname As New ChecklistNewName
                                        ' IndexOf finds the item by its current text, which still
                                        ' carries any old clash suffix, so the new label replaces
                                        ' exactly that item.
                                        tempitemname.Index = SheetsViewsCheckedListBox.Items.IndexOf(tempitem)
                                        tempitemname.Name = CurrentListBoxItemName & " (Clashes: " & ClashCountInCurrentSheet & ")"
                                        ChecklistItemNames.Add(tempitemname)
                                    End If
                                    Exit For
                                End If
                            Next
                        ElseIf tempitem.StartsWith("View: ") = True Then
                            ' "View: " is six characters. The remainder is compared with
                            ' View.Name, and only the first view in ViewsList with that name is
                            ' clashed.
                            Dim tempViewName As String = CurrentListBoxItemName.Substring(6)
                            For Each CurrentView As View In ViewsList
                                If HasCancelled = True Then
                                    Exit For
                                End If

                                Dim ThisViewName As String = CurrentView.Name
                                If ThisViewName = tempViewName Then
                                    CurrentClashString = ClashViewAndActivateTempViewTemplate(CurrentView)
                                    Dim clashCountInView As Integer = 0
                                    Try
                                        ' A result that cannot be converted to an Integer is
                                        ' swallowed by the Catch, which leaves the view's label
                                        ' unchanged.
                                        clashCountInView = CInt(CurrentClashString)
                                        ClashesFoundCount = ClashesFoundCount + clashCountInView
                                        If clashCountInView > 0 Then
                                            Dim tempitemname As New ChecklistNewName
                                            tempitemname.Index = SheetsViewsCheckedListBox.Items.IndexOf(tempitem)
                                            tempitemname.Name = CurrentListBoxItemName & " (Clashes: " & clashCountInView & ")"
                                            ChecklistItemNames.Add(tempitemname)
                                        End If

                                    Catch ex As Exception
                                    End Try
                                    Exit For
                                End If
                            Next
                        End If
                    Catch ex As Exception
                    End Try
                Next

                ' Applies the deferred renames. Example: three clashes found in "View: Level 1"
                ' turn that item into "View: Level 1 (Clashes: 3)".
                For Each tempitem As ChecklistNewName In ChecklistItemNames
                    SheetsViewsCheckedListBox.Items(tempitem.Index) = tempitem.Name
                Next

                ' A cancel in this branch is reported and cleared here. HasCancelled is also reset
                ' at the start of the next run.
                If HasCancelled = True Then
                    HasCancelled = False
                    MsgBox("User Cancelled.", MsgBoxStyle.ApplicationModal, "User Cancelled")
                End If

                ProgressBar1.Visible = False
                ExcelCancelButton.Visible = False
                ProgressLabel.Visible = False
            End If
        End If

        t.Commit()
        End Using

        ProgressBar1.Visible = False
        ExcelCancelButton.Visible = False
        ' The report link is shown after every run that reaches this point, so the report can be
        ' reopened later from the stored records.
        ViewClashReportLinkLabel.Visible = True

        ' The report opens automatically unless no view replaced the "-1" starting value. If the
        ' run produced no records, it shows the no-clashes message instead.
        If CurrentClashString <> "-1" Then
            DisplayClashDetailedReport()
        End If
    End Sub

    ''' <summary>
    ''' Clashes the checked-category elements visible in one view against every document, colors the
    ''' elements involved with analysis surfaces, selects the host elements, and can apply the
    ''' chosen template as temporary view properties. It returns the recorded pair count as a
    ''' string, or "0" when no host element was involved. An open transaction and
    ''' MyMultiCategoryFilter must already exist.
    ''' </summary>
    Function ClashViewAndActivateTempViewTemplate(ByVal ViewToClash As View) As String
        Dim ReturnString As String = ""
        Dim ClashCount As Integer = 0
        Dim ElementCollectorOrig1 As FilteredElementCollector = New FilteredElementCollector(MyDoc, ViewToClash.Id)
        ' The collector is tied to the view, so only elements visible in ViewToClash become
        ' sources. WhereElementIsViewIndependent drops view-specific elements, which have no model
        ' solid.
        Dim CurrentElementsBeingClashed As ICollection(Of Element) = ElementCollectorOrig1.WhereElementIsViewIndependent.WhereElementIsNotElementType.WherePasses(MyMultiCategoryFilter).ToElements
        ' The maximum equals the element count, so the value set in the loop runs from 1 up to
        ' that count.
        ProgressBar1.Maximum = CurrentElementsBeingClashed.Count
        ProgressBar1.Value = 0
        Dim tempincrcount As Integer = 0
        Refresh()

        ' Fine detail and no hidden objects make the solids match what is drawn. References are
        ' not computed because the solids are only used for filtering and for coloring faces.
        Dim MyOptions As Autodesk.Revit.DB.Options = MyDoc.Application.Create.NewGeometryOptions
        MyOptions.ComputeReferences = False
        MyOptions.DetailLevel = ViewDetailLevel.Fine
        MyOptions.IncludeNonVisibleObjects = False
        Dim IDSToAddToFilter As ICollection(Of ElementId) = New List(Of ElementId)
        ' Kept as three lists because each gets its own analysis value when colored: 4 for host
        ' source elements, 14 for host elements they hit, and 24 for linked elements they hit.
        Dim ClashingElementSolidList As New List(Of Solid)
        Dim InterferingElementSolidList As New List(Of Solid)
        Dim LinkedDocumentSolidList As New List(Of Solid)

        For Each CurrentElement As Element In CurrentElementsBeingClashed

            If HasCancelled = True Then
                ProgressBar1.Value = 0
                Refresh()
                Exit For
            End If
            tempincrcount = tempincrcount + 1
            ProgressBar1.Value = tempincrcount
            ' Every tenth element the bar repaints and DoEvents runs, letting a Cancel click reach
            ' ExcelCancelButton_Click. Other pending events can also run at that point.
            If tempincrcount Mod 10 = 0 Then
                ProgressBar1.Refresh()
                System.Windows.Forms.Application.DoEvents()
            End If

            Dim TransformToUse As Transform = Autodesk.Revit.DB.Transform.Identity
            Dim tempsolid As Solid = Nothing
            ' Returns Nothing for elements without a usable solid, and those elements are skipped.
            tempsolid = GetSolidFromElement(CurrentElement, MyOptions)

            If Not tempsolid Is Nothing Then
                ' Documents are compared by PathName. An element from a document other than MyDoc
                ' has its solid moved into host coordinates with the link transform.
                If CurrentElement.Document.PathName <> MyDoc.PathName Then
                    TransformToUse = ParamXfmrFunctions.GetLinkTransformFromExternalForm(CurrentElement.Document, MyDoc)
                    tempsolid = SolidUtils.CreateTransformed(tempsolid, TransformToUse)
                End If
                ' A solid without a bounding box is skipped.
                Dim ParameterSourceBBox As BoundingBoxXYZ = tempsolid.GetBoundingBox
                If Not ParameterSourceBBox Is Nothing Then

                    For Each tempdoc As Document In ListOfDocsToClash
                        ' Each document's pass starts from the host-coordinate solid. For a linked
                        ' document, the solid is moved by the inverse of the link transform
                        ' before testing. Example: a link whose origin is (10, 0, 0) moves
                        ' the solid by (-10, 0, 0).
                        Dim CurrentOrigSolid As Solid = tempsolid
                        Dim NewTransformToUse As Transform = Transform.Identity
                        If tempdoc.PathName <> MyDoc.PathName Then
                            NewTransformToUse = ParamXfmrFunctions.GetLinkTransformFromExternalForm(tempdoc, MyDoc)
                            NewTransformToUse = NewTransformToUse.Inverse
                            CurrentOrigSolid = SolidUtils.CreateTransformed(CurrentOrigSolid, NewTransformToUse)
                        End If
                        Dim CurrentOrigSolidBBox As BoundingBoxXYZ = CurrentOrigSolid.GetBoundingBox
                        ' A solid's bounding box stores Min and Max relative to its own Transform,
                        ' so the origin is added to get the absolute corners for the Outline.
                        Dim CurrentOrigSolidOutline = New Outline(CurrentOrigSolidBBox.Min + CurrentOrigSolidBBox.Transform.Origin, CurrentOrigSolidBBox.Max + CurrentOrigSolidBBox.Transform.Origin)
                        ' The bounding-box filter is a quick filter and runs first, so the slower
                        ' solid-intersection test only sees elements whose boxes overlap. The
                        ' collector is not tied to a view, which is why the report says a clash
                        ' can lie outside the view.
                        Dim bbfilter = New BoundingBoxIntersectsFilter(CurrentOrigSolidOutline)
                        Dim SolidFilter As ElementIntersectsSolidFilter = New ElementIntersectsSolidFilter(CurrentOrigSolid)
                        Dim ElementCollectorDest1 As FilteredElementCollector = New FilteredElementCollector(tempdoc)
                        Dim DocumentElementsBeingClashed As FilteredElementCollector = ElementCollectorDest1.WhereElementIsNotElementType.WherePasses(MyMultiCategoryFilter).WherePasses(bbfilter).WherePasses(SolidFilter)
                        For Each InterferingDocElement As Element In DocumentElementsBeingClashed
                            ' An element always intersects its own solid, so it is skipped by
                            ' matching Id.
                            If InterferingDocElement.Document.PathName = CurrentElement.Document.PathName AndAlso InterferingDocElement.Id = CurrentElement.Id Then
                                Continue For
                            End If
                            Try
                                If Not CurrentElement.Category Is Nothing Then
                                    If Not InterferingDocElement.Category Is Nothing Then
                                        ' Pairs of elements from the same category never count as
                                        ' clashes.
                                        If CurrentElement.Category.Id = InterferingDocElement.Category.Id Then
                                            Continue For
                                        End If
                                        ' Each listed pair of category ids is skipped in both
                                        ' orders, so those categories are never recorded or
                                        ' colored against each other. A new excluded pair needs
                                        ' both directions written out to keep the rule symmetric.
                                        If CurrentElement.Category.Id.Value = -2008132 Then
                                            If InterferingDocElement.Category.Id.Value = -2001040 Then
                                                Continue For
                                            End If
                                        End If
                                        If CurrentElement.Category.Id.Value = -2001040 Then
                                            If InterferingDocElement.Category.Id.Value = -2008132 Then
                                                Continue For
                                            End If
                                        End If
                                        If CurrentElement.Category.Id.Value = -2008044 Then
                                            If InterferingDocElement.Category.Id.Value = -2001140 Then
                                                Continue For
                                            End If
                                        End If
                                        If CurrentElement.Category.Id.Value = -2001140 Then
                                            If InterferingDocElement.Category.Id.Value = -2008044 Then
                                                Continue For
                                            End If
                                        End If
                                        If CurrentElement.Category.Id.Value = -2008000 Then
                                            If InterferingDocElement.Category.Id.Value = -2001140 Then
                                                Continue For
                                            End If
                                        End If
                                        If CurrentElement.Category.Id.Value = -2001140 Then
                                            If InterferingDocElement.Category.Id.Value = -2008000 Then
                                                Continue For
                                            End If
                                        End If
                                        If CurrentElement.Category.Id.Value = -2008010 Then
                                            If InterferingDocElement.Category.Id.Value = -2001140 Then
                                                Continue For
                                            End If
                                        End If
                                        If CurrentElement.Category.Id.Value = -2001140 Then
                                            If InterferingDocElement.Category.Id.Value = -2008010 Then
                                                Continue For
                                            End If
                                        End If
                                        If CurrentElement.Category.Id.Value = -2008000 Then
                                            If InterferingDocElement.Category.Id.Value = -2008013 Then
                                                Continue For
                                            End If
                                        End If
                                        If CurrentElement.Category.Id.Value = -2008013 Then
                                            If InterferingDocElement.Category.Id.Value = -2008000 Then
                                                Continue For
                                            End If
                                        End If
                                        If CurrentElement.Category.Id.Value = -2008000 Then
                                            If InterferingDocElement.Category.Id.Value = -2008010 Then
                                                Continue For
                                            End If
                                        End If
                                        If CurrentElement.Category.Id.Value = -2008010 Then
                                            If InterferingDocElement.Category.Id.Value = -2008000 Then
                                                Continue For
                                            End If
                                        End If
                                        If CurrentElement.Category.Id.Value = -2008130 Then
                                            If InterferingDocElement.Category.Id.Value = -2008126 Then
                                                Continue For
                                            End If
                                        End If
                                        If CurrentElement.Category.Id.Value = -2008126 Then
                                            If InterferingDocElement.Category.Id.Value = -2008130 Then
                                                Continue For
                                            End If
                                        End If
                                        If CurrentElement.Category.Id.Value = -2008132 Then
                                            If InterferingDocElement.Category.Id.Value = -2008128 Then
                                                Continue For
                                            End If
                                        End If
                                        If CurrentElement.Category.Id.Value = -2008128 Then
                                            If InterferingDocElement.Category.Id.Value = -2008132 Then
                                                Continue For
                                            End If
                                        End If
                                        If CurrentElement.Category.Id.Value = -2008044 Then
                                            If InterferingDocElement.Category.Id.Value = -2008049 Then
                                                Continue For
                                            End If
                                        End If
                                        If CurrentElement.Category.Id.Value = -2008049 Then
                                            If InterferingDocElement.Category.Id.Value = -2008044 Then
                                                Continue For
                                            End If
                                        End If
                                        If CurrentElement.Category.Id.Value = -2008020 Then
                                            If InterferingDocElement.Category.Id.Value = -2008010 Then
                                                Continue For
                                            End If
                                        End If
                                        If CurrentElement.Category.Id.Value = -2008010 Then
                                            If InterferingDocElement.Category.Id.Value = -2008020 Then
                                                Continue For
                                            End If
                                        End If
                                        If CurrentElement.Category.Id.Value = -2008020 Then
                                            If InterferingDocElement.Category.Id.Value = -2008000 Then
                                                Continue For
                                            End If
                                        End If
                                        If CurrentElement.Category.Id.Value = -2008000 Then
                                            If InterferingDocElement.Category.Id.Value = -2008020 Then
                                                Continue For
                                            End If
                                        End If
                                        If CurrentElement.Category.Id.Value = -2008020 Then
                                            If InterferingDocElement.Category.Id.Value = -2008013 Then
                                                Continue For
                                            End If
                                        End If
                                        If CurrentElement.Category.Id.Value = -2008013 Then
                                            If InterferingDocElement.Category.Id.Value = -2008020 Then
                                                Continue For
                                            End If
                                        End If
                                        If CurrentElement.Category.Id.Value = -2008020 Then
                                            If InterferingDocElement.Category.Id.Value = -2001140 Then
                                                Continue For
                                            End If
                                        End If
                                        If CurrentElement.Category.Id.Value = -2001140 Then
                                            If InterferingDocElement.Category.Id.Value = -2008020 Then
                                                Continue For
                                            End If
                                        End If
                                    End If
                                End If
                            Catch ex As Exception
                                ' If checking the categories throws, the error is ignored and the
                                ' pair is still treated as a clash below.
                                Dim IgnoredText = ""
                            End Try

                            ' A record needs both categories. A pair where either element has no
                            ' category is neither recorded nor counted, but it is still colored
                            ' below.
                            If Not CurrentElement.Category Is Nothing And Not InterferingDocElement.Category Is Nothing Then
                                Dim ClashTypeName As String = ""
                                Dim ClashTypeArray As New List(Of String)
                                ClashTypeArray.Add(CurrentElement.Category.Name)
                                ClashTypeArray.Add(InterferingDocElement.Category.Name)
                                ' Sorting the two names makes the label independent of which
                                ' element is the source. Example: a duct hitting a wall and a wall
                                ' hitting a duct both give "Ducts vs. Walls".
                                ClashTypeArray.Sort()
                                ClashTypeName = ClashTypeArray(0) & " vs. " & ClashTypeArray(1)

                                Dim tempClashItem As New ClashTypesPerView
                                Dim ThisViewName As String = ""
                                Dim ThisViewNumberString As String = "---"
                                ' For a placed view this parameter yields a label such as "A101:
                                ' Level 1"; when the view has no such parameter, the label stays
                                ' "Level 1". The report groups records by this label.
                                Dim ThisViewNumberParam As Parameter = ViewToClash.Parameter(BuiltInParameter.VIEWPORT_SHEET_NUMBER)
                                If Not ThisViewNumberParam Is Nothing Then
                                    ThisViewNumberString = ThisViewNumberParam.AsString
                                End If
                                If ThisViewNumberString <> "---" Then
                                    ThisViewName = ThisViewNumberString & ": " & ViewToClash.Name
                                Else
                                    ThisViewName = ViewToClash.Name
                                End If
                                tempClashItem.ViewName = ThisViewName
                                tempClashItem.ClashType = ClashTypeName
                                tempClashItem.InvolvedElementIDs = New List(Of ElementId)
                                tempClashItem.InvolvedLinkedElementIDs = New List(Of ElementId)
                                tempClashItem.InvolvedUserIDs = New List(Of String)
                                tempClashItem.InvolvedLinkedUserIDs = New List(Of String)

                                Dim CurrentElementCreatorID As String = ""
                                Try
                                    ' Creator names come from the worksharing tooltip. When the
                                    ' call throws, the name stays empty.
                                    Dim WorksharingInfo As WorksharingTooltipInfo = WorksharingUtils.GetWorksharingTooltipInfo(CurrentElement.Document, CurrentElement.Id)
                                    CurrentElementCreatorID = WorksharingInfo.Creator
                                Catch ex As Exception
                                End Try
                                Dim InterferingDocElementCreatorID As String = ""
                                Try
                                    Dim WorksharingInfo As WorksharingTooltipInfo = WorksharingUtils.GetWorksharingTooltipInfo(InterferingDocElement.Document, InterferingDocElement.Id)
                                    InterferingDocElementCreatorID = WorksharingInfo.Creator
                                Catch ex As Exception
                                End Try

                                ' The PathName test decides whether each id goes into the host
                                ' list or the linked list, so the report can separate them. The
                                ' creator name goes into the matching user list at the same
                                ' position.
                                If CurrentElement.Document.PathName = MyDoc.PathName Then
                                    tempClashItem.InvolvedElementIDs.Add(CurrentElement.Id)
                                    tempClashItem.InvolvedUserIDs.Add(CurrentElementCreatorID)
                                Else
                                    tempClashItem.InvolvedLinkedElementIDs.Add(CurrentElement.Id)
                                    tempClashItem.InvolvedLinkedUserIDs.Add(CurrentElementCreatorID)
                                End If

                                If InterferingDocElement.Document.PathName = MyDoc.PathName Then
                                    tempClashItem.InvolvedElementIDs.Add(InterferingDocElement.Id)
                                    tempClashItem.InvolvedUserIDs.Add(InterferingDocElementCreatorID)
                                Else
                                    tempClashItem.InvolvedLinkedElementIDs.Add(InterferingDocElement.Id)
                                    tempClashItem.InvolvedLinkedUserIDs.Add(InterferingDocElementCreatorID)
                                End If

                                ListOfAllClashTypesPerView.Add(tempClashItem)

                                ClashCount = ClashCount + 1
                            End If

                            ' The interfering element's solid is read in its own document's
                            ' coordinates.
                            Dim tempSolid2 As Solid = GetSolidFromElement(InterferingDocElement, MyOptions)
                            ' Marked solids are shifted by 0.01 so the colored surface sits just
                            ' off the element's own faces. The default shift is along Z; for views
                            ' whose up direction is Z and whose view direction is a horizontal
                            ' axis, it is along the view direction instead. Example: a view
                            ' direction of -Y shifts by (0, -0.01, 0).
                            Dim TempTransform As Transform = Transform.CreateTranslation(New XYZ(0, 0, 0.01))
                            If ViewToClash.UpDirection.IsAlmostEqualTo(XYZ.BasisZ) Then
                                If ViewToClash.ViewDirection.IsAlmostEqualTo(XYZ.BasisX) Then
                                    TempTransform = Transform.CreateTranslation(New XYZ(0.01, 0, 0))
                                ElseIf ViewToClash.ViewDirection.IsAlmostEqualTo(-XYZ.BasisX) Then
                                    TempTransform = Transform.CreateTranslation(New XYZ(-0.01, 0, 0))
                                ElseIf ViewToClash.ViewDirection.IsAlmostEqualTo(XYZ.BasisY) Then
                                    TempTransform = Transform.CreateTranslation(New XYZ(0, 0.01, 0))
                                ElseIf ViewToClash.ViewDirection.IsAlmostEqualTo(-XYZ.BasisY) = True Then
                                    TempTransform = Transform.CreateTranslation(New XYZ(0, -0.01, 0))
                                End If
                            End If

                            ' A host element is selected and colored only once per view, because
                            ' IDSToAddToFilter also serves as the list of ids already handled.
                            If InterferingDocElement.Document.PathName = MyDoc.PathName Then
                                If IDSToAddToFilter.Contains(InterferingDocElement.Id) = False Then
                                    IDSToAddToFilter.Add(InterferingDocElement.Id)

                                    If Not tempSolid2 Is Nothing Then
                                        tempSolid2 = SolidUtils.CreateTransformed(tempSolid2, TempTransform)
                                        InterferingElementSolidList.Add(tempSolid2)
                                    End If
                                End If
                            Else
                                ' Linked elements are colored but never added to the selection,
                                ' since their ids belong to the linked document.
                                If Not tempSolid2 Is Nothing Then
                                    ' The inverse stored at the start of this document's pass is
                                    ' inverted back and the offset is applied after it, which takes
                                    ' the solid from link coordinates into host coordinates. Example:
                                    ' origin (10, 0, 0) becomes (10, 0, 0.01)
                                    ' under the default Z offset.
                                    Dim LinkedSolidTransform As Transform = TempTransform.Multiply(NewTransformToUse.Inverse)
                                    tempSolid2 = SolidUtils.CreateTransformed(tempSolid2, LinkedSolidTransform)
                                    LinkedDocumentSolidList.Add(tempSolid2)
                                End If
                            End If

                            ' The source element is colored the first time it is found clashing.
                            ' tempsolid is replaced by its shifted copy, which stays in host
                            ' coordinates.
                            If CurrentElement.Document.PathName = MyDoc.PathName Then
                                If IDSToAddToFilter.Contains(CurrentElement.Id) = False Then
                                    IDSToAddToFilter.Add(CurrentElement.Id)

                                    If Not tempsolid Is Nothing Then
                                        tempsolid = SolidUtils.CreateTransformed(tempsolid, TempTransform)
                                        ClashingElementSolidList.Add(tempsolid)
                                    End If
                                End If
                            End If
                        Next
                    Next
                End If
            End If
        Next

        ProgressBar1.Value = 0

        ' A view where no host element was involved returns "0" and its analysis display is left
        ' untouched.
        If IDSToAddToFilter.Count <> 0 Then
            Dim MyUIDoc As UIDocument = MyApp.ActiveUIDocument
            Dim AVF As AnalysisResultSchema = Nothing
            Dim AVFSchemaID As Integer = -1
            ' Each view gets one spatial field manager with one measurement. Clear removes
            ' primitives left by an earlier run, so only this run's surfaces remain.
            Dim SpatialFieldManager As SpatialFieldManager = SpatialFieldManager.GetSpatialFieldManager(ViewToClash)
            If SpatialFieldManager Is Nothing Then
                SpatialFieldManager = SpatialFieldManager.CreateSpatialFieldManager(ViewToClash, 1)
            End If
            SpatialFieldManager.Clear()
            SpatialFieldManager.ResultsVisibleInView = True

            ' An existing result schema named "RF Clashes" is reused; otherwise a new one is
            ' registered. ClearClashesAllViewsButton_Click finds marked views by this same name.
            Dim RegResult As IList(Of Integer) = SpatialFieldManager.GetRegisteredResults()
            For Each RegisteredAnalysisResultId As Integer In RegResult 'Look through each analysis result that is currently registered in the view.
                Dim ExistingResult As AnalysisResultSchema = SpatialFieldManager.GetResultSchema(RegisteredAnalysisResultId) 'Get previous result
                If ExistingResult.Name = "RF Clashes" Then
                    AVFSchemaID = RegisteredAnalysisResultId 'Set analysis results schema
                End If
            Next

            If AVFSchemaID <> -1 Then 'If results were found, check if still active.
                Dim m_alreadyExist As New List(Of Integer)
                m_alreadyExist = SpatialFieldManager.GetRegisteredResults()
                If Not m_alreadyExist.Contains(AVFSchemaID) Then
                    AVFSchemaID = -1
                End If
            End If

            If AVFSchemaID = -1 Then
                AVF = New AnalysisResultSchema("RF Clashes", "RF Clashes") 'Create the resultschema
                AVFSchemaID = SpatialFieldManager.RegisterResult(AVF)
            End If

            Dim ReturnDisplayStyle As AnalysisDisplayStyle = Nothing
            ' The display style is set only when the view has the analysis display style
            ' parameter. "RFClashDisplay" is updated if it already exists and created otherwise,
            ' so every marked view shares one style.
            Dim p = ViewToClash.Parameter(BuiltInParameter.VIEW_ANALYSIS_DISPLAY_STYLE)
            If Not p Is Nothing Then
                Dim displayId As ElementId = AnalysisDisplayStyle.FindByName(ViewToClash.Document, "RFClashDisplay")

                Dim showRegionsAndGradientValues As Boolean = False
                If Not displayId Is Nothing Then
                    ' FindByName gives an invalid id when no style has that name, so only a
                    ' positive id counts as found.
                    If displayId.Value > 0 Then
                        p.[Set](displayId)
                        showRegionsAndGradientValues = True
                        ReturnDisplayStyle = CType(MyDoc.GetElement(displayId), AnalysisDisplayStyle)
                    End If
                End If

                Dim solidSettings As AnalysisDisplayColoredSurfaceSettings = New AnalysisDisplayColoredSurfaceSettings()
                solidSettings.ShowGridLines = False
                solidSettings.GridColor = New Color(&H0, &HFF, &H0)
                solidSettings.Transparency = 20

                Dim colorSettings As AnalysisDisplayColorSettings = New AnalysisDisplayColorSettings()
                colorSettings.ColorSettingsType = AnalysisDisplayStyleColorSettingsType.SolidColorRanges

                ' Values map to solid color bands: below 5 gives the minimum color, between 5 and
                ' 15 the second entry, and above 15 the maximum color. The values 4, 14 and 24
                ' used below fall one in each band, matching the red, blue and green legend in the
                ' report.
                Dim intermediateColors As List(Of AnalysisDisplayColorEntry) = New List(Of AnalysisDisplayColorEntry)()
                Dim red1 As New AnalysisDisplayColorEntry(New Color(&HFF, 59, 40), 5.0)
                intermediateColors.Add(red1)
                Dim blue1 As New AnalysisDisplayColorEntry(New Color(0, 167, 250), 15.0)
                intermediateColors.Add(blue1)
                colorSettings.SetIntermediateColors(intermediateColors)
                colorSettings.MaxColor = New Color(72, 235, 18)
                colorSettings.MinColor = New Color(&HFF, 59, 40)

                Dim legendSettings As AnalysisDisplayLegendSettings = New AnalysisDisplayLegendSettings()
                legendSettings.NumberOfSteps = 4
                legendSettings.ColorRangeHeight = 25 ' mm
                legendSettings.ShowLegend = False

                If showRegionsAndGradientValues = False Then
                    Dim displayStyle As AnalysisDisplayStyle = AnalysisDisplayStyle.CreateAnalysisDisplayStyle(ViewToClash.Document, "RFClashDisplay", solidSettings, colorSettings, legendSettings)
                    p.[Set](displayStyle.Id)
                Else
                    ReturnDisplayStyle.SetColoredSurfaceSettings(solidSettings)
                    ReturnDisplayStyle.SetColorSettings(colorSettings)
                    ReturnDisplayStyle.SetLegendSettings(legendSettings)
                End If
            End If

            ' The template is applied as temporary view properties, so the view's own template
            ' assignment is untouched, and the clear buttons turn the mode off again. A name with
            ' no matching template applies nothing, and errors from enabling the mode are ignored.
            If TemporaryViewTemplateCheckBox.Checked = True Then
                Try
                    Dim TempCurrentViewTemplate As View = Nothing
                    For Each tempviewtemp As View In CurrentListOfViewTemplates
                        If tempviewtemp.Name = ViewTemplateComboBox.Text Then
                            TempCurrentViewTemplate = tempviewtemp
                            Exit For
                        End If
                    Next

                    If Not TempCurrentViewTemplate Is Nothing Then
                        ViewToClash.EnableTemporaryViewPropertiesMode(TempCurrentViewTemplate.Id)
                    End If
                Catch ex As Exception
                End Try
            End If

            ' Each face becomes its own spatial field primitive, carrying 4 for source elements,
            ' 14 for host elements hit and 24 for linked elements hit.
            For Each tempsolid3 As Solid In ClashingElementSolidList
                For Each SolidFace As Face In tempsolid3.Faces
                    ColorElementFace(MyDoc, SolidFace, 4, ViewToClash, SpatialFieldManager, AVFSchemaID)
                Next
            Next
            For Each tempsolid3 As Solid In InterferingElementSolidList
                For Each SolidFace As Face In tempsolid3.Faces
                    ColorElementFace(MyDoc, SolidFace, 14, ViewToClash, SpatialFieldManager, AVFSchemaID)
                Next
            Next
            For Each tempsolid3 As Solid In LinkedDocumentSolidList
                For Each SolidFace As Face In tempsolid3.Faces
                    ColorElementFace(MyDoc, SolidFace, 24, ViewToClash, SpatialFieldManager, AVFSchemaID)
                Next
            Next

            If FinishedInitializing = False Then
                FinishedInitializing = True
            End If

            ' The host elements involved become the UI selection. Each view that reaches this
            ' point replaces it, so after a multi-view run only the last such view's elements stay
            ' selected.
            MyUIDoc.Selection.SetElementIds(IDSToAddToFilter)

            ReturnString = ClashCount.ToString

            Return ReturnString
        End If

        ReturnString = "0"
        Return ReturnString
    End Function

    ''' <summary>
    ''' Returns a solid taken from the element's geometry, searching top-level objects and the
    ''' contents of each GeometryInstance. The outer Exit For stops at a top-level solid that has
    ''' edges and is not in the excluded style category. The Exit For inside an instance ends only
    ''' the inner loop, so later geometry objects are still examined. The result is the last solid
    ''' assigned, or Nothing when the geometry holds no solid.
    ''' </summary>
    Private Function GetSolidFromElement(ByVal CurrentElement As Element, ByVal m_geoOptions As Options) As Solid
        Dim tempGeometrySolid As Solid = Nothing
        Dim tempGeometryElement As GeometryElement = CurrentElement.Geometry(m_geoOptions)
        If Not tempGeometryElement Is Nothing Then
            For Each tempGeometryObject As GeometryObject In tempGeometryElement
                Dim checkSolid = TryCast(tempGeometryObject, Solid)
                If Not checkSolid Is Nothing Then
                    tempGeometrySolid = checkSolid
                    ' Solids without edges never stop the search. The style is looked up in the
                    ' element's document, and a solid whose style category has the id tested below
                    ' does not stop it either.
                    If Not tempGeometrySolid.Edges.IsEmpty Then
                        Dim GS As GraphicsStyle = CType(CurrentElement.Document.GetElement(tempGeometrySolid.GraphicsStyleId), GraphicsStyle)
                        If Not GS Is Nothing Then
                            If GS.GraphicsStyleCategory.Id.Value = -2001121 Then
                                Continue For
                            End If
                        End If
                        Exit For
                    End If
                End If
                Dim geomInst = TryCast(tempGeometryObject, GeometryInstance)
                If (geomInst Is Nothing) = False Then
                    ' GetInstanceGeometry returns the instance's geometry already placed by its
                    ' transform, so solids found here share the coordinates of the element's
                    ' document.
                    Dim geometryElement3 As GeometryElement = geomInst.GetInstanceGeometry()
                    If Not geometryElement3 Is Nothing Then
                        For Each obj2 As GeometryObject In geometryElement3
                            Dim checkSolid2 = TryCast(obj2, Solid)
                            If (checkSolid2 Is Nothing) = False Then
                                tempGeometrySolid = checkSolid2
                                If tempGeometrySolid.Edges.IsEmpty = False Then
                                    Dim GS As GraphicsStyle = CType(CurrentElement.Document.GetElement(tempGeometrySolid.GraphicsStyleId), GraphicsStyle)
                                    If Not GS Is Nothing Then
                                        If GS.GraphicsStyleCategory.Id.Value = -2001121 Then
                                            Continue For
                                        End If
                                    End If
                                    Exit For
                                End If
                            End If
                        Next
                    End If
                End If
            Next

        End If

        Return tempGeometrySolid
    End Function

    ''' <summary>
    ''' Colors one face with a single analysis value. One sample point at the face's UV minimum
    ''' carries ReceivedValue, so the whole primitive takes the color of that value's band. The
    ''' identity transform is used because callers have already moved the solid into host
    ''' coordinates and applied the offset.
    ''' </summary>
    Private Sub ColorElementFace(ByVal ElementDoc As Document, ByVal FaceToColor As Face, ByVal ReceivedValue As Double, ByVal ViewToClash As View, ByVal MySpatialFieldManager As SpatialFieldManager, ByVal AVFSchemaID As Integer)
        Dim uvs As List(Of UV) = New List(Of UV)()
        Dim BBox As BoundingBoxUV = FaceToColor.GetBoundingBox()
        uvs.Add(BBox.Min)

        Dim domainPoints As FieldDomainPointsByUV = New FieldDomainPointsByUV(uvs)

        Dim values As List(Of ValueAtPoint) = New List(Of ValueAtPoint)()
        Dim valList As List(Of Double) = New List(Of Double)()
        valList.Add(ReceivedValue)
        values.Add(New ValueAtPoint(valList))

        Dim Analysisresults As FieldValues = New FieldValues(values)

        Dim idx As Integer = MySpatialFieldManager.AddSpatialFieldPrimitive(FaceToColor, Transform.Identity)
        MySpatialFieldManager.UpdateSpatialFieldPrimitive(idx, domainPoints, Analysisresults, AVFSchemaID)
    End Sub

    ''' <summary>
    ''' Only records the request. The running loops notice HasCancelled at their next check, and the
    ''' click itself can only be handled when DoEvents runs.
    ''' </summary>
    Private Sub ExcelCancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExcelCancelButton.Click
        HasCancelled = True
    End Sub

    ''' <summary>
    ''' Enables the category and template controls only while customizing. Before
    ''' FinishedInitializing is set, the designer's Checked changes are ignored and the controls
    ''' keep their designed state.
    ''' </summary>
    Private Sub CustomizeSettingsRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CustomizeSettingsRadioButton.CheckedChanged
        If FinishedInitializing = True Then
            CategoryCheckedListBox.Enabled = CustomizeSettingsRadioButton.Checked
            SetAsDefaultsButton.Enabled = CustomizeSettingsRadioButton.Checked
            AllLinkLabel.Enabled = CustomizeSettingsRadioButton.Checked
            NoneLinkLabel.Enabled = CustomizeSettingsRadioButton.Checked
            ViewTemplateComboBox.Enabled = CustomizeSettingsRadioButton.Checked
            TemporaryViewTemplateCheckBox.Enabled = CustomizeSettingsRadioButton.Checked
        End If
    End Sub

    ''' <summary>
    ''' Saves the checked categories as a comma-separated id list, plus the template name when the
    ''' template box is checked, to the settings file read by GetListofCategoriesAndSubcategories.
    ''' Names that resolve to no category are left out. Example: categories with ids 10 and 20 are
    ''' written as "10,20".
    ''' </summary>
    Private Sub SetAsDefaultsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetAsDefaultsButton.Click
        Dim SelectedCategories As IList(Of Category) = New List(Of Category)() 'Create an empty list of categories
        For Each sCategory As String In CategoryCheckedListBox.CheckedItems()
            Dim tempCategory As Category = GetCategoryFromString(sCategory) 'Get the category based on the string
            If Not tempCategory Is Nothing Then
                SelectedCategories.Add(tempCategory) 'Add to category list
            End If
        Next

        Dim ListOfIDsToWrite As New List(Of ElementId)
        For Each tempcategory As Category In SelectedCategories
            ListOfIDsToWrite.Add(tempcategory.Id)
        Next

        ' The ids are joined with commas. An empty selection writes an empty string, which the
        ' reader treats as no setting and falls back to the original list.
        Dim TempString As String = ""
        For Each tempId As ElementId In ListOfIDsToWrite
            If TempString = "" Then
                TempString = tempId.ToString
            Else
                TempString = TempString & "," & tempId.ToString
            End If
        Next

        Dim MySettingsFolderPath As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        Dim ParamXfmrFolderPath As String = MySettingsFolderPath & "\RFTools Files\"
        Dim ParamXfmrSettingsINIPath As String = ParamXfmrFolderPath & "RFSettings.ini"
        FileRoutines.WriteorCreateValueAndIni(ParamXfmrSettingsINIPath, "DefaultClashCategoryIDs", TempString)
        If TemporaryViewTemplateCheckBox.Checked = True Then
            FileRoutines.WriteorCreateValueAndIni(ParamXfmrSettingsINIPath, "DefaultClashViewTemplate", ViewTemplateComboBox.Text)
        Else
            FileRoutines.WriteorCreateValueAndIni(ParamXfmrSettingsINIPath, "DefaultClashViewTemplate", "")
        End If

        MsgBox("Settings have been stored as defaults", MsgBoxStyle.ApplicationModal, "Settings Stored")
    End Sub

    Private Sub CategoryCheckedListBox_MouseClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CategoryCheckedListBox.MouseClick
    End Sub

    ''' <summary>
    ''' Checks every category. ItemCheck also fires for each item, but the label is rewritten from
    ''' the final CheckedItems count afterwards.
    ''' </summary>
    Private Sub AllLinkLabel_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles AllLinkLabel.LinkClicked
        For i = 0 To CategoryCheckedListBox.Items.Count - 1
            CategoryCheckedListBox.SetItemChecked(i, True)
        Next

        CategoryCountLabel.Text = CategoryCheckedListBox.CheckedItems.Count & " Categories Selected"
    End Sub

    Private Sub NoneLinkLabel_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles NoneLinkLabel.LinkClicked
        For i = 0 To CategoryCheckedListBox.Items.Count - 1
            CategoryCheckedListBox.SetItemChecked(i, False)
        Next

        CategoryCountLabel.Text = CategoryCheckedListBox.CheckedItems.Count & " Categories Selected"
    End Sub

    ''' <summary>
    ''' Choosing default settings discards any unsaved check marks and rebuilds the list from the
    ''' settings file. It acts only when this button becomes checked, not when it is cleared.
    ''' </summary>
    Private Sub UseDefaultSettingsRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseDefaultSettingsRadioButton.CheckedChanged
        If FinishedInitializing = True Then
            If UseDefaultSettingsRadioButton.Checked = True Then
                CategoryCheckedListBox.Items.Clear()
                ListOfPreCheckedCategories.Clear()

                Dim TempCategoryList As List(Of String) = GetListofCategoriesAndSubcategories()
                CategoryCheckedListBox.Items.AddRange(TempCategoryList.ToArray)

                For i = 0 To CategoryCheckedListBox.Items.Count - 1
                    If ListOfPreCheckedCategories.Contains(CategoryCheckedListBox.Items.Item(i).ToString) Then
                        CategoryCheckedListBox.SetItemChecked(i, True)
                    End If
                Next

                CategoryCountLabel.Text = CategoryCheckedListBox.CheckedItems.Count & " Categories Selected"
            End If
        End If
    End Sub

    ''' <summary>
    ''' Blanks both saved settings, so later reads fall back to ListOfOriginalCategoryIDs, and
    ''' rebuilds and re-checks the category list immediately.
    ''' </summary>
    Private Sub RestoreDefaultsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RestoreDefaultsButton.Click
        Dim MySettingsFolderPath As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        Dim ParamXfmrFolderPath As String = MySettingsFolderPath & "\RFTools Files\"
        Dim ParamXfmrSettingsINIPath As String = ParamXfmrFolderPath & "RFSettings.ini"
        FileRoutines.WriteorCreateValueAndIni(ParamXfmrSettingsINIPath, "DefaultClashCategoryIDs", "")
        FileRoutines.WriteorCreateValueAndIni(ParamXfmrSettingsINIPath, "DefaultClashViewTemplate", "")

        CategoryCheckedListBox.Items.Clear()
        ListOfPreCheckedCategories.Clear()

        Dim TempCategoryList As List(Of String) = GetListofCategoriesAndSubcategories()
        CategoryCheckedListBox.Items.AddRange(TempCategoryList.ToArray)

        For i = 0 To CategoryCheckedListBox.Items.Count - 1
            If ListOfPreCheckedCategories.Contains(CategoryCheckedListBox.Items.Item(i).ToString) Then
                CategoryCheckedListBox.SetItemChecked(i, True)
            End If
        Next

        CategoryCountLabel.Text = CategoryCheckedListBox.CheckedItems.Count & " Categories Selected"


        MsgBox("Original defaults have been restored", MsgBoxStyle.ApplicationModal, "Defaults restored")
    End Sub

    ''' <summary>
    ''' Removes clash markings from the active view, or from every view placed on the active sheet,
    ''' inside one transaction. A dependent view is resolved to its primary view, its spatial field
    ''' manager is cleared and deleted, and temporary view properties are turned off. All analysis
    ''' results in those views are removed, not only this tool's.
    ''' </summary>
    Private Sub ClearClashesCurrentViewButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearClashesCurrentViewButton.Click
        Dim t As Transaction = New Transaction(MyDoc, "Clear Clash Results In Current View")
        t.Start()

        Dim tempview As View = MyDoc.ActiveView
        Dim tempVSheet As ViewSheet = TryCast(tempview, ViewSheet)

        If Not tempVSheet Is Nothing Then
            Try
                Dim viewportIds = tempVSheet.GetAllViewports()
                For Each Vportid As ElementId In viewportIds
                    Dim ThisViewport As Viewport = CType(MyDoc.GetElement(Vportid), Viewport)
                    Dim ThisViewID As ElementId = ThisViewport.ViewId
                    Dim ThisView As View = CType(MyDoc.GetElement(ThisViewID), View)
                    If Not ThisView Is Nothing Then
                        Dim tempView2 As View
                        If Not ThisView.GetPrimaryViewId.Value = -1 Then
                            tempView2 = CType(MyDoc.GetElement(ThisView.GetPrimaryViewId), View)
                        Else
                            tempView2 = ThisView
                        End If
                        ' GetPrimaryViewId above returns an invalid id, with value -1, for views
                        ' that are not dependent. A manager is created when none exists so Clear
                        ' and Delete always have one to act on, and Delete errors are ignored.
                        Dim SpatialFieldManager As SpatialFieldManager = SpatialFieldManager.GetSpatialFieldManager(tempView2)
                        If SpatialFieldManager Is Nothing Then
                            SpatialFieldManager = SpatialFieldManager.CreateSpatialFieldManager(tempView2, 1)
                        End If
                        SpatialFieldManager.Clear()
                        Try
                            MyDoc.Delete(SpatialFieldManager.Id)
                        Catch ex As Exception
                            Dim ErrorMessage = ex.Message
                        End Try
                        tempView2.DisableTemporaryViewMode(TemporaryViewMode.TemporaryViewProperties)
                    End If
                Next

            Catch ex As Exception
                ' An exception on any viewport ends the loop for the rest of the sheet and shows
                ' this message. The transaction is still committed afterwards.
                MsgBox("Error clearing clashes." & vbCrLf & ex.Message, MsgBoxStyle.ApplicationModal, "Error Clearing Clash Results")
            End Try
        Else
            Try
                Dim tempView2 As View
                If Not MyDoc.ActiveView.GetPrimaryViewId.Value = -1 Then
                    tempView2 = CType(MyDoc.GetElement(MyDoc.ActiveView.GetPrimaryViewId), View)
                Else
                    tempView2 = MyDoc.ActiveView
                End If
                Dim SpatialFieldManager As SpatialFieldManager = SpatialFieldManager.GetSpatialFieldManager(tempView2)
                If SpatialFieldManager Is Nothing Then
                    SpatialFieldManager = SpatialFieldManager.CreateSpatialFieldManager(tempView2, 1)
                End If
                SpatialFieldManager.Clear()
                Try
                    MyDoc.Delete(SpatialFieldManager.Id)
                Catch ex As Exception
                    Dim ErrorMessage = ex.Message
                End Try
                tempView2.DisableTemporaryViewMode(TemporaryViewMode.TemporaryViewProperties)
            Catch ex As Exception
                MsgBox("Error clearing clashes." & vbCrLf & ex.Message, MsgBoxStyle.ApplicationModal, "Error Clearing Clash Results")
            End Try
        End If

        t.Commit()

        MsgBox("Finished clearing clash results in current view", MsgBoxStyle.ApplicationModal, "Clear Clash Results")
    End Sub

    ''' <summary>
    ''' Scans every view and touches only those whose spatial field manager has a schema named "RF
    ''' Clashes". In a matching view the whole manager is cleared and deleted. The manager comes
    ''' from the primary view of a dependent view, while temporary view properties are turned off on
    ''' the view itself.
    ''' </summary>
    Private Sub ClearClashesAllViewsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearClashesAllViewsButton.Click
        Dim ViewCollectorAll = New FilteredElementCollector(MyDoc)
        Dim AllViewCategoryFilter = New ElementCategoryFilter(BuiltInCategory.OST_Views)
        Dim AllsElementsUsingView As ICollection(Of Element) = ViewCollectorAll.WherePasses(AllViewCategoryFilter).WhereElementIsNotElementType.ToElements

        Dim t As Transaction = New Transaction(MyDoc, "Clear Clash Results In All Views")
        t.Start()

        For Each tempview2 As View In AllsElementsUsingView
            Dim tempPrimaryView As View
            If Not tempview2.GetPrimaryViewId.Value = -1 Then
                tempPrimaryView = CType(MyDoc.GetElement(tempview2.GetPrimaryViewId), View)
            Else
                tempPrimaryView = tempview2
            End If
            Dim SpatialFieldManager As SpatialFieldManager = SpatialFieldManager.GetSpatialFieldManager(tempPrimaryView)
            If Not SpatialFieldManager Is Nothing Then
                Dim RegResult As List(Of Integer) = SpatialFieldManager.GetRegisteredResults
                For Each ResultID As Integer In RegResult
                    Dim CurrentResultSchema As AnalysisResultSchema = SpatialFieldManager.GetResultSchema(ResultID)
                    If CurrentResultSchema.Name = "RF Clashes" Then
                        SpatialFieldManager.Clear()
                        Try
                            MyDoc.Delete(SpatialFieldManager.Id)
                        Catch ex As Exception
                            Dim ErrorMessage = ex.Message
                        End Try
                        tempview2.DisableTemporaryViewMode(TemporaryViewMode.TemporaryViewProperties)
                        ' Stops scanning schemas once this manager has been cleared and deleted.
                        Exit For
                    End If
                Next
            End If
        Next

        t.Commit()

        MsgBox("Finished clearing clash results in all views", MsgBoxStyle.ApplicationModal, "Clear Clash Results")
    End Sub

    Private Sub CategoryCheckedListBox_MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles CategoryCheckedListBox.MouseClick
    End Sub

    ''' <summary>
    ''' Checks every listed item, then recomputes the label from the final count.
    ''' </summary>
    Private Sub AllViewsLinkLabel_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles AllViewsLinkLabel.LinkClicked
        For i = 0 To SheetsViewsCheckedListBox.Items.Count - 1
            SheetsViewsCheckedListBox.SetItemChecked(i, True)
        Next
        ViewCountLabel.Text = SheetsViewsCheckedListBox.CheckedItems.Count & " Items Selected"
    End Sub

    ''' <summary>
    ''' The search box, the type filters, the list and its links are usable only in selected-views
    ''' mode.
    ''' </summary>
    Private Sub SelectedViewsRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SelectedViewsRadioButton.CheckedChanged
        If FinishedInitializing = True Then
            SearchLabel.Enabled = SelectedViewsRadioButton.Checked
            SearchTextBox.Enabled = SelectedViewsRadioButton.Checked
            SheetsCheckBox.Enabled = SelectedViewsRadioButton.Checked
            ViewsCheckBox.Enabled = SelectedViewsRadioButton.Checked
            SheetsViewsCheckedListBox.Enabled = SelectedViewsRadioButton.Checked
            ViewCountLabel.Enabled = SelectedViewsRadioButton.Checked

            AllViewsLinkLabel.Enabled = SelectedViewsRadioButton.Checked
            NoneViewsLinkLabel.Enabled = SelectedViewsRadioButton.Checked
            CopyToClipboardLinkLabel.Enabled = SelectedViewsRadioButton.Checked
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the sheet/view list from the document, filtered by the Sheets and Views boxes and
    ''' the search text. New items start unchecked, so check marks and clash suffixes from a run are
    ''' lost on every refresh. The labels "Sheet: number: name" and "View: name" are the formats
    ''' RunQuickClashButton_Click parses.
    ''' </summary>
    Private Sub RefreshSheetAndViewList()
        If FinishedInitializing = False Then
            Exit Sub
        End If

        SheetsViewsCheckedListBox.Items.Clear()

        If SheetsCheckBox.Checked = True Then
            Dim SheetFilterCollector = New FilteredElementCollector(MyDoc)
            Dim SheetCategoryFilter = New ElementCategoryFilter(BuiltInCategory.OST_Sheets)
            Dim SheetElementsUsingView As ICollection(Of Element) = SheetFilterCollector.WherePasses(SheetCategoryFilter).WhereElementIsNotElementType.ToElements
            For Each tempSheet As ViewSheet In SheetElementsUsingView
                Dim SheetNumberName As String = tempSheet.SheetNumber & ": " & tempSheet.Name
                ' An empty search shows everything; otherwise the lower-cased search text must
                ' appear in the lower-cased label.
                If SearchTextBox.Text = "" Or SheetNumberName.ToLower.Contains(SearchTextBox.Text.ToLower) Then
                    SheetsViewsCheckedListBox.Items.Add("Sheet: " & SheetNumberName)
                End If
            Next
        End If

        If ViewsCheckBox.Checked = True Then
            Dim ViewFilterCollector = New FilteredElementCollector(MyDoc)
            Dim ViewCategoryFilter = New ElementCategoryFilter(BuiltInCategory.OST_Views)
            Dim ViewElementsUsingView As ICollection(Of Element) = ViewFilterCollector.WherePasses(ViewCategoryFilter).WhereElementIsNotElementType.ToElements
            For Each tempView As View In ViewElementsUsingView
                Dim ViewName As String = tempView.Name
                If SearchTextBox.Text = "" Or ViewName.ToLower.Contains(SearchTextBox.Text.ToLower) Then
                    SheetsViewsCheckedListBox.Items.Add("View: " & ViewName)
                End If
            Next
        End If

        ' A rebuilt list has nothing checked, so this label shows 0 until items are checked.
        ViewCountLabel.Text = SheetsViewsCheckedListBox.CheckedItems.Count & " Items Selected"
    End Sub

    ''' <summary>
    ''' Restarting the timer on each keystroke delays the refresh until 500 ms after the last
    ''' change, instead of rebuilding the list on every character.
    ''' </summary>
    Private Sub SearchTextBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SearchTextBox.TextChanged
        SearchTimer1.Stop()
        SearchTimer1.Start()
    End Sub

    ''' <summary>
    ''' Stops itself so it fires once per pause. The text box is refocused with the caret at the end
    ''' so typing can continue, and it turns light yellow while a filter is active.
    ''' </summary>
    Private Sub SearchTimer1_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles SearchTimer1.Tick
        SearchTimer1.Stop()

        RefreshSheetAndViewList()

        SearchTextBox.Focus()
        Try
            SearchTextBox.[Select](SearchTextBox.Text.Length, 0)
        Catch ex As Exception
            Dim IgnoredText = ""
        End Try

        If SearchTextBox.Text <> "" Then
            SearchTextBox.BackColor = System.Drawing.Color.LightGoldenrodYellow
        Else
            ' An empty Color resets BackColor to the control's default.
            SearchTextBox.BackColor = New System.Drawing.Color
        End If
    End Sub

    ''' <summary>
    ''' The designer leaves the timer enabled, so it is stopped here and no refresh runs until the
    ''' user types.
    ''' </summary>
    Private Sub QuickClashOptions_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        SearchTimer1.Stop()
    End Sub

    ''' <summary>
    ''' Changing either type box rebuilds the list, but only after initialization.
    ''' </summary>
    Private Sub SheetsCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SheetsCheckBox.CheckedChanged
        If FinishedInitializing = True Then
            RefreshSheetAndViewList()
        End If
    End Sub

    Private Sub ViewsCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ViewsCheckBox.CheckedChanged
        If FinishedInitializing = True Then
            RefreshSheetAndViewList()
        End If
    End Sub

    Private Sub NoneViewsLinkLabel_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles NoneViewsLinkLabel.LinkClicked
        For i = 0 To SheetsViewsCheckedListBox.Items.Count - 1
            SheetsViewsCheckedListBox.SetItemChecked(i, False)
        Next

        ViewCountLabel.Text = SheetsViewsCheckedListBox.CheckedItems.Count & " Items Selected"
    End Sub

    ''' <summary>
    ''' The index and new label of a list item, renamed after a run finishes.
    ''' </summary>
    Public Structure ChecklistNewName
        Dim Index As Integer
        Dim Name As String
    End Structure

    Private Sub CategoryCheckedListBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CategoryCheckedListBox.SelectedIndexChanged
    End Sub

    ''' <summary>
    ''' ItemCheck fires before the check state changes, so CheckedItems still holds the old count
    ''' and the label adds or subtracts one. Example: with 5 items checked, checking another shows
    ''' 6.
    ''' </summary>
    Private Sub CategoryCheckedListBox_ItemCheck(ByVal sender As Object, ByVal e As ItemCheckEventArgs) Handles CategoryCheckedListBox.ItemCheck
        If e.NewValue = CheckState.Checked Then
            CategoryCountLabel.Text = CategoryCheckedListBox.CheckedItems.Count + 1 & " Categories Selected"
        Else
            CategoryCountLabel.Text = CategoryCheckedListBox.CheckedItems.Count - 1 & " Categories Selected"
        End If
    End Sub

    ''' <summary>
    ''' Uses the same before-change adjustment as the category list.
    ''' </summary>
    Private Sub SheetsViewsCheckedListBox_ItemCheck(ByVal sender As Object, ByVal e As ItemCheckEventArgs) Handles SheetsViewsCheckedListBox.ItemCheck
        If e.NewValue = CheckState.Checked Then
            ViewCountLabel.Text = SheetsViewsCheckedListBox.CheckedItems.Count + 1 & " Items Selected"
        Else
            ViewCountLabel.Text = SheetsViewsCheckedListBox.CheckedItems.Count - 1 & " Items Selected"
        End If
    End Sub

    ''' <summary>
    ''' Copies all listed items, checked or not, in two sections: items with a clash suffix under a
    ''' "FOUND CLASHES" heading, then every item under "FULL LIST", one per line. Example: "View: A
    ''' (Clashes: 2)" and "View: B" give the heading, the first item, a blank line, the full-list
    ''' heading, then both items.
    ''' </summary>
    Private Sub CopyToClipboardLinkLabel_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles CopyToClipboardLinkLabel.LinkClicked
        Clipboard.Clear()

        Dim finalstring As String = ""

        For Each tempitem As String In SheetsViewsCheckedListBox.Items
            If tempitem.Contains(" (Clashes:") = True Then
                If finalstring = "" Then
                    finalstring = "////FOUND CLASHES////"
                    finalstring = finalstring & vbCrLf & tempitem
                Else
                    finalstring = finalstring & vbCrLf & tempitem
                End If
            End If
        Next

        If finalstring = "" Then
            finalstring = "////FULL LIST////"
        Else
            finalstring = finalstring & vbCrLf & vbCrLf & "////FULL LIST////"
        End If

        For Each tempitem As String In SheetsViewsCheckedListBox.Items
            ' finalstring always holds a heading at this point, so every item is appended after a
            ' line break.
            If finalstring = "" Then
                finalstring = tempitem
            Else
                finalstring = finalstring & vbCrLf & tempitem
            End If
        Next

        Clipboard.SetText(finalstring)

        MsgBox("View/Sheet List Copied to Clipboard." & vbCrLf & "Paste into Excel or any other application.", MsgBoxStyle.ApplicationModal, "Copied To Clipboard")
    End Sub

    ''' <summary>
    ''' Reopens the report built from the records of the last run.
    ''' </summary>
    Private Sub ViewClashReportLinkLabel_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles ViewClashReportLinkLabel.LinkClicked
        DisplayClashDetailedReport()
    End Sub

    ''' <summary>
    ''' Builds the HTML and shows it modally in ReportViewer. When the run counted sheets, the print
    ''' button is labelled with that count and given the document and sheet ids. Example: 3 sheets
    ''' give "Print 3 Sheets Shown in Report".
    ''' </summary>
    Private Sub DisplayClashDetailedReport()
        If ListOfAllClashTypesPerView.Count = 0 Then
            MsgBox("No clashes to display in current results.", MsgBoxStyle.ApplicationModal, "No Clash Results To Display")
            Exit Sub
        End If

        Dim TempHTMLstring As String = GenerateHTMLFromCurrentClashes()
        Dim NewForm As New ReportViewer(TempHTMLstring, MyApp)
        NewForm.Text = "RF Display Clashes Detailed Results"
        ' The clash report's viewer has none of the QAQC report's controls (the model box, its label and Hide Items With No Issues).
        For Each Box As String In {"MechModelComboBox", "Label2", "CheckBoxHideNonIssues"} : NewForm.Controls(Box).Visible = False : Next
        ' The button is the viewer's own (Friend in 2027AddIns), so it is reached through the form's controls.
        If NumberOfSheetsInReport > 0 Then
            If NumberOfSheetsInReport = 1 Then
                NewForm.Controls("PrintClashSheetsButton").Text = "Print 1 Sheet Shown in Report"
            Else
                NewForm.Controls("PrintClashSheetsButton").Text = "Print " & NumberOfSheetsInReport & " Sheets Shown in Report"
            End If
            NewForm.Controls("PrintClashSheetsButton").Visible = True
            NewForm.MyDoc = MyDoc
            NewForm.MyListOfSheets = ListOfSheetsToPrint
        End If
        NewForm.ShowDialog()
    End Sub
    ''' <summary>
    ''' Set during RunQuickClashButton_Click, reset at the start of each run, and read by
    ''' DisplayClashDetailedReport.
    ''' </summary>
    Dim NumberOfSheetsInReport As Integer = 0
    Dim ListOfSheetsToPrint As New List(Of ElementId)

    ''' <summary>
    ''' Sorts the records by view label and clash type so equal keys sit next to each other. Running
    ''' totals and de-duplicated id strings build up for each group, and a group is flushed into
    ''' NewClahListPerView when the key changes and once more after the loop. The groups are then
    ''' written as a nested HTML list of view labels with their clash types.
    ''' </summary>
    Public Function GenerateHTMLFromCurrentClashes() As String
        Dim ReturnString As String
        Dim DocPathLocation As String = MyDoc.PathName

        Dim newClashListSortedAscendingByLongerName = From c As ClashTypesPerView In ListOfAllClashTypesPerView
                                                Order By c.ViewName, c.ClashType
                                                Select c

        Dim NewClahListPerView As New List(Of ClashTypesPerView)
        Dim CurrentViewName As String = ""
        Dim CurrentClashType As String = ""
        Dim ClashTypeCount As Integer = 0
        Dim OverallElementIDs As String = ""
        Dim OverallLinkedElementIDs As String = ""
        Dim OverallUserIDs As String = ""
        Dim OverallLinkedUserIDs As String = ""

        For Each tempclash As ClashTypesPerView In newClashListSortedAscendingByLongerName
            ' The first record also passes this test because CurrentViewName starts empty, but
            ' nothing is flushed until a group exists. Example: records (A, X), (A, X), (A, Y)
            ' flush "(2) X" when (A, Y) arrives and "(1) Y" after the loop.
            If tempclash.ViewName <> CurrentViewName Or tempclash.ClashType <> CurrentClashType Then
                If CurrentViewName <> "" Then
                    Dim tempclashadd As New ClashTypesPerView

                    tempclashadd.ViewName = CurrentViewName
                    If OverallLinkedElementIDs = "" Then
                        tempclashadd.ClashType = "(" & ClashTypeCount & ") <b>" & CurrentClashType & "</b><br> &nbsp &nbsp &nbsp &nbsp &nbsp &nbsp <u>ElementIDs</u> In Current Model: " & OverallElementIDs
                    Else
                        tempclashadd.ClashType = "(" & ClashTypeCount & ") <b>" & CurrentClashType & "</b><br> &nbsp &nbsp &nbsp &nbsp &nbsp &nbsp <u>ElementIDs</u> In Current Model: " & OverallElementIDs & "  [Linked ElementIDs: " & OverallLinkedElementIDs & "]"
                    End If
                    If OverallLinkedUserIDs = "" Then
                        tempclashadd.ClashType = tempclashadd.ClashType & "<br> &nbsp &nbsp &nbsp &nbsp &nbsp &nbsp <u>Element Creator IDs</u> In Current Model: " & OverallUserIDs
                    Else
                        tempclashadd.ClashType = tempclashadd.ClashType & "<br> &nbsp &nbsp &nbsp &nbsp &nbsp &nbsp <u>Element Creator IDs</u> In Current Model: " & OverallUserIDs & "  [Linked Element Creator IDs: " & OverallLinkedUserIDs & "]"
                    End If

                    NewClahListPerView.Add(tempclashadd)
                End If
                ClashTypeCount = 0
                OverallElementIDs = ""
                OverallLinkedElementIDs = ""
                OverallUserIDs = ""
                OverallLinkedUserIDs = ""
            End If

            For Each ElementID As ElementId In tempclash.InvolvedElementIDs
                ' De-duplication checks whether the id text already appears as an entry in the
                ' joined string, so an id repeated within a group is written once.
                If Array.IndexOf(OverallElementIDs.Split(New String() {"; "}, StringSplitOptions.None), ElementID.ToString) < 0 Then
                    If OverallElementIDs = "" Then
                        OverallElementIDs = ElementID.ToString
                    Else
                        OverallElementIDs = OverallElementIDs & "; " & ElementID.ToString
                    End If
                End If
            Next

            For Each ElementID As ElementId In tempclash.InvolvedLinkedElementIDs
                If Array.IndexOf(OverallLinkedElementIDs.Split(New String() {"; "}, StringSplitOptions.None), ElementID.ToString) < 0 Then
                    If OverallLinkedElementIDs = "" Then
                        OverallLinkedElementIDs = ElementID.ToString
                    Else
                        OverallLinkedElementIDs = OverallLinkedElementIDs & "; " & ElementID.ToString
                    End If
                End If
            Next

            For Each CreatorString As String In tempclash.InvolvedUserIDs
                If Array.IndexOf(OverallUserIDs.Split(New String() {"; "}, StringSplitOptions.None), CreatorString) < 0 Then
                    If OverallUserIDs = "" Then
                        OverallUserIDs = CreatorString
                    Else
                        OverallUserIDs = OverallUserIDs & "; " & CreatorString
                    End If
                End If
            Next

            For Each CreatorString As String In tempclash.InvolvedLinkedUserIDs
                If Array.IndexOf(OverallLinkedUserIDs.Split(New String() {"; "}, StringSplitOptions.None), CreatorString) < 0 Then
                    If OverallLinkedUserIDs = "" Then
                        OverallLinkedUserIDs = CreatorString
                    Else
                        OverallLinkedUserIDs = OverallLinkedUserIDs & "; " & CreatorString
                    End If
                End If
            Next

            ' Counts records in the group, not distinct element ids.
            ClashTypeCount = ClashTypeCount + 1
            CurrentViewName = tempclash.ViewName
            CurrentClashType = tempclash.ClashType
        Next

        ' Flushes the last group. DisplayClashDetailedReport returns early on an empty list, so
        ' when called from there a group always exists.
        Dim tempclashaddx As New ClashTypesPerView
        tempclashaddx.ViewName = CurrentViewName
        If OverallLinkedElementIDs = "" Then
            tempclashaddx.ClashType = "(" & ClashTypeCount & ") <b>" & CurrentClashType & "</b><br> &nbsp &nbsp &nbsp &nbsp &nbsp &nbsp <u>ElementIDs</u> In Current Model: " & OverallElementIDs
        Else
            tempclashaddx.ClashType = "(" & ClashTypeCount & ") <b>" & CurrentClashType & "</b><br> &nbsp &nbsp &nbsp &nbsp &nbsp &nbsp <u>ElementIDs</u> In Current Model: " & OverallElementIDs & "  [Linked ElementIDs: " & OverallLinkedElementIDs & "]"
        End If
        If OverallLinkedUserIDs = "" Then
            tempclashaddx.ClashType = tempclashaddx.ClashType & "<br> &nbsp &nbsp &nbsp &nbsp &nbsp &nbsp <u>Element Creator IDs</u> In Current Model: " & OverallUserIDs
        Else
            tempclashaddx.ClashType = tempclashaddx.ClashType & "<br> &nbsp &nbsp &nbsp &nbsp &nbsp &nbsp <u>Element Creator IDs</u> In Current Model: " & OverallUserIDs & "  [Linked Element Creator IDs: " & OverallLinkedUserIDs & "]"
        End If
        NewClahListPerView.Add(tempclashaddx)

        Dim addstring As String
        addstring = "<HTML>"
        addstring = addstring & "<head><meta http-equiv=""Content-Type"" content=""text/html; charset=utf-8""><style type=""text/css"">BODY { border-style:none;} .RoundedShadow{border-radius: 14px;box-shadow: 4px 4px 10px #888888;}.SquareShadow{box-shadow: 4px 4px 10px #888888;} </style>"
        addstring = addstring & "<TITLE>RF Display Clashes Detailed Results</TITLE></head><BODY bgcolor=""#ffffff"">"

        addstring = addstring & "<div align=""center"">" & "<table bgcolor=""#ffffff"" style=""text-align: Left; width: 100%;"" border=""0"" cellpadding=""3"" cellspacing=""0"">"
        addstring = addstring & "<tbody>"
        addstring = addstring & "<tr>"
        addstring = addstring & "<td style=""width: 100%; vertical-align: CENTER;"">"
        ' Inserts the host document path into the header. The legend text describes the three
        ' color bands used by the analysis display style.
        addstring = addstring & "<h1 align=""center"" style=""font-family:Arial;font-size:11pt;font-weight:normal""><b>RF Display Clashes Detailed Results</b>" & "<BR><span style=" & """ font-size:8pt; """ & ">" & DocPathLocation & "<BR><BR>Clashes are now highlighted in the selected sheets/views.  Elements in a view that are involved in a clash are highlighted for visibility, even if the actual clash occurs outside of the view.<ul><li><span style='color: red;'><b>Red</b></span> = Clashing Element</li><li><span style='color: blue;'><b>Blue</b></span> = Clash Found - Local Model</li><li><span style='color: green;'><b>Green</b></span> = Clash Found - Linked Model</li></ul> Print sheets or views (in color) with the clash results to have a visual representation of all the clashes.  <BR><B>REMINDER: OPEN THE TOOL AND CLEAR CLASH RESULTS IN VIEWS IN ORDER TO RESET VIEW GRAPHICS TO DEFAULTS.</B></span></h1>"
        addstring = addstring & "</td>"
        addstring = addstring & "</tr>"

        addstring = addstring & "<tr>"
        addstring = addstring & "<td style=""width: 100%; vertical-align: CENTER;"">"
        ' The headline shows the raw number of records, which can exceed the number of grouped
        ' lines below it.
        addstring = addstring & "<h1 align=""left"" style=""font-family:Arial;font-size:11pt;font-weight:normal""><b>CLASHES FOUND (" & ListOfAllClashTypesPerView.Count & ")</b><hr></h1>"
        addstring = addstring & "</td>"
        addstring = addstring & "</tr>"

        addstring = addstring & "<tr>"
        addstring = addstring & "<td style=""width: 100%; vertical-align: CENTER;"">"
        addstring = addstring & "<ul>"
        Dim CurrentViewNameBeingWritten As String = ""
        ' NewClahListPerView is in view order, so one outer list item opens per view label with
        ' its clash types nested inside. Closing tags are added whenever the label changes and
        ' once after the loop.
        For Each tempclash As ClashTypesPerView In NewClahListPerView
            If tempclash.ViewName <> CurrentViewNameBeingWritten Then
                If CurrentViewNameBeingWritten <> "" Then
                    addstring = addstring & "</ul></li>"
                End If
                addstring = addstring & "<li>" & tempclash.ViewName & "<ul>"
            End If
            addstring = addstring & "<li>" & tempclash.ClashType & "</li>"
            CurrentViewNameBeingWritten = tempclash.ViewName
        Next
        addstring = addstring & "</ul></li>"
        addstring = addstring & "</ul>"
        addstring = addstring & "</td>"
        addstring = addstring & "</tr>"
        addstring = addstring & "</tbody>"
        addstring = addstring & "</table>"
        ReturnString = addstring
        Return ReturnString
    End Function

End Class
