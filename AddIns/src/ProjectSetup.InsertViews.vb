Imports System.IO
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI


Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form

#Region "Create Project Setup File"
    ''' <summary>
    ''' Works in two passes. The first reads the grid rows and groups the matching source views,
    ''' sheets and group types by source document, opening files where needed. The second copies
    ''' everything inside one transaction on MyDoc, with a progress bar and a cancel check. The
    ''' summary then lists the skipped items and the project view lists are refreshed.
    ''' </summary>
    Private Sub ApplySelectedParametersButton_Click(sender As System.Object, e As EventArgs) Handles ApplySelectedParametersButton.Click
        ' Collects one bullet line for each skipped or duplicate item, and is appended to the
        ' final message box.
        Dim CheckString As String = ""

        'collect existing views, compare by name of selected view, only copy those views with unique names.
        Dim ExistingViewlist As New List(Of View)
        ' Snapshot of the views, sheets and schedules already in the target, taken before anything
        ' is copied. Rows whose name and view type match one of these are skipped later, and
        ' sheet-placed drafting views are checked against it.
        Dim MyViewports = ReturnElementCollectionFromCategory(BuiltInCategory.OST_Views, MyDoc)
        For Each _vp In MyViewports
            Dim CurrView As View = TryCast(_vp, View)
            ExistingViewlist.Add(CurrView)
        Next
        For Each _vs In New FilteredElementCollector(MyDoc).WherePasses(New LogicalOrFilter(New ElementCategoryFilter(BuiltInCategory.OST_Sheets), New ElementCategoryFilter(BuiltInCategory.OST_Schedules))).WhereElementIsNotElementType
            ExistingViewlist.Add(TryCast(_vs, View))
        Next

        Dim SelectedRowsCount = DataGridViewInsertViewsSelected.Rows.Count
        ' Holds one entry per source document, each carrying the views and group types to copy
        ' from it.
        Dim DocumentsWithViewsToCopy As New List(Of DocumentWithViewsToCopy)
        'list of viewnames and filenames, our chance to get this right is here, cross check our AllViews collection and remove any that do not exist.
        Dim DocsNotOpen As New List(Of String)
        'iterate through the rows here, extract ViewName, ViewType, DocumentPathName... create an object with all of this and any duplicate views, and add it to the AlLSelectedViews collection
        If SelectedRowsCount = 0 Then GoTo FinishedCollectingDataEntries
        For Row = 0 To SelectedRowsCount - 1
            Dim CurrRow = DataGridViewInsertViewsSelected.Rows(Row) 'this represents the user input
            Dim CurrRowViewName As String = CStr(CurrRow.Cells(0).Value)
            Dim CurrRowViewType As String = CStr(CurrRow.Cells(1).Value)
            Dim CurrRowDocumentName As String = CStr(CurrRow.Cells(2).Value)
            'get current document
            Dim Document_To_Copy_From As Document = Nothing
            ' Matches on the full PathName of each open document, so the grid path must be
            ' identical to a loaded file's path. If several match, the last one wins.
            For Each d As Document In MyApp.Application.Documents
                If CurrRowDocumentName = d.PathName Then Document_To_Copy_From = d
            Next
            ' A file is opened only when it is not already loaded, exists on disk and has not
            ' failed before. Rows whose document stays Nothing are neither queued nor marked red.
            If Document_To_Copy_From Is Nothing And File.Exists(CurrRowDocumentName) And (Not DocsNotOpen.Contains(CurrRowDocumentName)) Then
                'document is not open, try to open it!
                Try
                    Document_To_Copy_From = MyApp.Application.OpenDocumentFile(CurrRowDocumentName)
                Catch ex As Exception
                    DocsNotOpen.Add(CurrRowDocumentName)
                    MsgBox($"The following document failed to load: {CurrRowDocumentName}" & vbCrLf & ex.Message, vbApplicationModal, "Load Failed")
                End Try
            End If
            'find the document that contains our view!
            Dim ViewToCopy As View = Nothing
            Dim GroupTypeToCopy As GroupType = Nothing
            If Document_To_Copy_From IsNot Nothing Then
                ' Rows prefixed "[Group]" name group types, not views; for example "[Group]Wall
                ' Detail" matches a group type named "Wall Detail".
                If CurrRowViewName.StartsWith("[Group]") Then
                    Dim MyGroupTypes = New FilteredElementCollector(Document_To_Copy_From).OfClass(GetType(Autodesk.Revit.DB.GroupType))
                    For Each _gt In MyGroupTypes
                        Dim GroupName As String = $"[Group]{_gt.Name}"
                        If GroupName = CurrRowViewName Then
                            GroupTypeToCopy = DirectCast(_gt, Autodesk.Revit.DB.GroupType)
                            Exit For
                        End If
                    Next
                    If GroupTypeToCopy IsNot Nothing Then
                        ' Reuse the entry already built for this source document, or start a new
                        ' one if this is the first row from that file.
                        Dim DWVtoCopy As New DocumentWithViewsToCopy
                        For Each dwv In DocumentsWithViewsToCopy
                            If dwv.DocumentToCopyFrom.Equals(Document_To_Copy_From) Then
                                DWVtoCopy = dwv
                                Exit For
                            End If
                        Next
                        If DWVtoCopy.DocumentToCopyFrom Is Nothing Then DWVtoCopy.DocumentToCopyFrom = Document_To_Copy_From
                        'add our viewtype to the collection inside the DWV class
                        Dim GrpTypes As New List(Of GroupType)
                        If DWVtoCopy.MyListOfGroupTypes IsNot Nothing Then GrpTypes = DWVtoCopy.MyListOfGroupTypes
                        Dim GrpTypeExists = False
                        For Each g In GrpTypes
                            If g.Equals(GroupTypeToCopy) Then
                                GrpTypeExists = True
                                Exit For
                            End If
                        Next
                        ' Group types are only compared with those already queued for this
                        ' document, not with group types in the target; any name clash there is
                        ' left to the copy handler.
                        If GrpTypeExists = False Then
                            If GrpTypeExists = False Then GrpTypes.Add(GroupTypeToCopy)
                        Else
                            CheckString &= vbCrLf & "● Existing Group Skipped: " & CurrRowViewName
                        End If
                        DWVtoCopy.MyListOfGroupTypes = GrpTypes
                        'Remove and then re-add this object to the collection!!
                        For Each d In DocumentsWithViewsToCopy
                            ' Removing and re-adding the entry keeps exactly one entry per source
                            ' document in the collection. Exit For runs straight after Remove, so
                            ' the loop never continues over the changed list.
                            If d.DocumentToCopyFrom.Equals(Document_To_Copy_From) Then DocumentsWithViewsToCopy.Remove(d) : Exit For
                        Next
                        DocumentsWithViewsToCopy.Add(DWVtoCopy)
                    End If
                    If GroupTypeToCopy Is Nothing Then
                        ' A red row means the named item was not found in an opened source
                        ' document; the label tells the user that some entries are missing.
                        CurrRow.Cells(0).Style.ForeColor = System.Drawing.Color.Red
                        CurrRow.Cells(1).Style.ForeColor = System.Drawing.Color.Red
                        CurrRow.Cells(2).Style.ForeColor = System.Drawing.Color.Red
                        MissingFileLabel.Visible = True
                    End If
                Else 'Views below
                    ' Sheets, schedules and ordinary views are searched together;
                    ' WhereElementIsNotElementType keeps only the view instances.
                    Dim Fltr = New LogicalOrFilter(New ElementCategoryFilter(BuiltInCategory.OST_Sheets),
                                                   New LogicalOrFilter(New ElementCategoryFilter(BuiltInCategory.OST_Schedules),
                                                                       New ElementCategoryFilter(BuiltInCategory.OST_Views)))
                    Dim MyElements = New FilteredElementCollector(Document_To_Copy_From).WherePasses(Fltr).WhereElementIsNotElementType.ToElements
                    For Each el In MyElements
                        Dim v As View = TryCast(el, View)
                        Dim elstring = v.Name
                        ' Sheets are displayed as "number: name", so a sheet numbered A101 named
                        ' Plans must appear in the grid as "A101: Plans" to match.
                        If v.ViewType = ViewType.DrawingSheet Then Dim DS = TryCast(v, ViewSheet) : elstring = $"{DS.SheetNumber}: {v.Name}"
                        ' Both the display string and the ViewType enum name must match, so two
                        ' views sharing a name but differing in type are told apart.
                        If elstring = CurrRowViewName And v.ViewType.ToString = CurrRowViewType Then
                            ViewToCopy = v
                            Exit For
                        End If
                    Next
                    If ViewToCopy IsNot Nothing Then
                        Dim DWVtoCopy As New DocumentWithViewsToCopy
                        For Each dwv In DocumentsWithViewsToCopy
                            If dwv.DocumentToCopyFrom.Equals(Document_To_Copy_From) Then
                                DWVtoCopy = dwv
                                Exit For
                            End If
                        Next
                        If DWVtoCopy.DocumentToCopyFrom Is Nothing Then DWVtoCopy.DocumentToCopyFrom = Document_To_Copy_From
                        'add our viewtype to the collection inside the DWV class
                        Dim LstViews As New List(Of View)
                        If DWVtoCopy.MyListOfViews IsNot Nothing Then LstViews = DWVtoCopy.MyListOfViews
                        Dim ViewExists = False
                        For Each v In LstViews
                            If v.Equals(ViewToCopy) Then
                                ViewExists = True
                                Exit For
                            End If
                        Next
                        ' A view is queued only if it is not already queued for this document and
                        ' no view in the target has the same name and type; otherwise it is
                        ' reported as skipped.
                        If ViewExists = False Then
                            'before we add, check to see if the view already exists and if that view is already on the list.
                            'add the view if it is not already listed and if the view has never been copied before
                            For Each _v In ExistingViewlist
                                Dim _vName As String = _v.Name
                                If _v.ViewType = ViewType.DrawingSheet Then _vName = $"{DirectCast(_v, ViewSheet).SheetNumber}: {_v.Name}"
                                If _vName = CurrRowViewName And _v.ViewType.ToString = CurrRowViewType Then
                                    ViewExists = True
                                    Exit For
                                End If
                            Next
                            If ViewExists = False Then LstViews.Add(ViewToCopy) Else CheckString &= vbCrLf & "● Existing View Skipped: " & CurrRowViewName
                        End If
                        DWVtoCopy.MyListOfViews = LstViews
                        'Remove and then re-add this object to the collection!!
                        For Each d In DocumentsWithViewsToCopy
                            If d.DocumentToCopyFrom.Equals(Document_To_Copy_From) Then DocumentsWithViewsToCopy.Remove(d) : Exit For
                        Next
                        DocumentsWithViewsToCopy.Add(DWVtoCopy)
                    End If
                    If ViewToCopy Is Nothing Then
                        CurrRow.Cells(0).Style.ForeColor = System.Drawing.Color.Red
                        CurrRow.Cells(1).Style.ForeColor = System.Drawing.Color.Red
                        CurrRow.Cells(2).Style.ForeColor = System.Drawing.Color.Red
                        MissingFileLabel.Visible = True
                    End If
                End If
            End If
        Next

FinishedCollectingDataEntries:
        ' All copies run inside this single transaction. If it fails to start, nothing is copied,
        ' but the finished message and list refresh still follow.
        Using t2 = New Transaction(MyDoc, "Insert Views")
        ' The identity transform keeps copied elements at their original coordinates.
        Dim Tf As Transform = Transform.Identity
        If t2.Start = TransactionStatus.Started Then

            Dim copyPasteOtions = New CopyPasteOptions
            ' Every copy, both between documents and between views, uses these options, so
            ' duplicate type names are resolved by MyCopyHandler.
            copyPasteOtions.SetDuplicateTypeNamesHandler(New MyCopyHandler)

            'get total views/grouptypes for progress bar
            Dim Total As Integer = 0
            For Each DWV In DocumentsWithViewsToCopy
                ' A list never filled for a document is Nothing and counts as zero, so Total
                ' equals the number of progress steps taken below.
                Total += If(DWV.MyListOfViews?.Count, 0) 'Figure views_and_sheets in selected list
                Total += If(DWV.MyListOfGroupTypes?.Count, 0) 'Figure group types in selected list
            Next
            ProgressBottomLabel.Text = "Inserting Views.."
            ProgressBarBottom.Maximum = Total
            ProgressBottomLabel.Visible = True
            ProgressBarBottom.Visible = True
            ProgressBottomLabel.Refresh
            ProgressCancelButton.Visible = True
            ProgressBarBottom.Value = 0

            'Work regarding Views_Sheets and Legends
            For Each DWV In DocumentsWithViewsToCopy
                Dim CopyFromDoc = DWV.DocumentToCopyFrom
                ' Empty lists replace Nothing so both loops below can run without null checks.
                If DWV.MyListOfViews Is Nothing Then DWV.MyListOfViews = New List(Of View)
                If DWV.MyListOfGroupTypes Is Nothing Then DWV.MyListOfGroupTypes = New List(Of GroupType)
                For Each CurrView In DWV.MyListOfViews
                    'doing some progress work here:
                    ProgressBarBottom.Value += 1
                    ProgressBarBottom.Refresh()
                    ' Lets pending window events, such as a click on the cancel button, run before
                    ' HasCancelled is read.
                    Application.DoEvents()
                    If HasCancelled Then
                        MsgBox("User Cancelled.", vbApplicationModal, "User Cancelled")
                        ProgressCancelButton.Visible = False
                        ' Leaves only this document's view loop. HasCancelled stays True until the
                        ' reset after all loops, so each later loop meets this check on its first
                        ' item and exits too. Everything copied so far is still committed.
                        Exit For
                    End If

                    Dim MyViewsToCopy As New List(Of ElementId)
                    If CurrView.ViewType = ViewType.DrawingSheet Then
                        'for sheets: copy the drafting views that are on sheets
                        Dim Vsheets = TryCast(CurrView, ViewSheet)
                        ' For a sheet, the drafting views placed on it are copied in the same call
                        ' as the sheet. Other placed view types are not added. A duplicate is only
                        ' reported, never removed.
                        Dim MyIds As HashSet(Of ElementId) = Vsheets.GetAllPlacedViews
                        For Each Id In MyIds
                            Dim AnElement As Element = CurrView.Document.GetElement(Id)
                            If AnElement IsNot Nothing Then
                                Dim V As View = TryCast(AnElement, View) 'this is the view on the sheet
                                If V IsNot Nothing Then
                                    If V.ViewType = ViewType.DraftingView Then
                                        Dim CheckingForDuplicateView = False
                                        For Each ExistingView In ExistingViewlist
                                            If ExistingView.Name = V.Name And ExistingView.ViewType = V.ViewType Then
                                                CheckString &= vbCrLf & "● View placed on sheet is a duplicate of existing view: " & V.Name
                                                Exit For
                                            End If
                                        Next
                                        MyViewsToCopy.Add(Id)
                                    End If
                                End If
                            End If
                        Next
                    End If
                    ' The view or sheet itself is always added last, so the list is never empty.
                    MyViewsToCopy.Add(CurrView.Id)
                    If MyViewsToCopy.Count > 0 Then
                        'for views we simply copy them over
                        'copy original view
                        Dim NewElementIds As List(Of ElementId) = Nothing
                        Try
                            ' One cross-document call copies the sheet together with its drafting
                            ' views, so the placed views arrive with the sheet. The ids returned
                            ' are the new elements in MyDoc.
                            NewElementIds = DirectCast(ElementTransformUtils.CopyElements(CopyFromDoc, MyViewsToCopy, MyDoc, Tf, copyPasteOtions), List(Of ElementId))
                        Catch ex As Exception
                            MsgBox($"Error on copying: {CurrView.Name}, {ex.Message}", vbApplicationModal, "Could not Insert Item")
                        End Try
                        ' When the copy threw, the error was already shown, so this item is
                        ' skipped and its view contents are not copied.
                        If NewElementIds Is Nothing Then Continue For 'something bad happened if this is nothing
                        'match each copied view to its original so that we can copy the contents of the stuff on the sheet
                        For Each Id In NewElementIds
                            Dim AnElement As Element = MyDoc.GetElement(Id)
                            If AnElement IsNot Nothing AndAlso TypeOf AnElement Is View Then
                                Dim V As View = TryCast(AnElement, View) 'this is the view on the sheet
                                'find new elements on copied view and then copy over on this one, if it exists!
                                Dim V2original As View = Nothing
                                For Each vid In MyViewsToCopy
                                    Dim AnElement2 As Element = CurrView.Document.GetElement(vid)
                                    Dim V2 As View = TryCast(AnElement2, View) 'this is the view on the sheet 'get this view on the new sheet
                                    ' Pairs a copied view with its source by ViewType and either
                                    ' the same name or the copied name minus its last character.
                                    ' For example, a copy named "Detail1" pairs with a source
                                    ' named "Detail". An exact name match wins over a shortened one.
                                    If V.Name = V2.Name And V.ViewType = V2.ViewType Then
                                        V2original = V2 'get this view on the old sheet
                                        Exit For
                                    ElseIf V2original Is Nothing And V.Name.Substring(0, V.Name.Length - 1) = V2.Name And V.ViewType = V2.ViewType Then
                                        V2original = V2
                                    End If
                                Next
                                If V2original IsNot Nothing Then
                                    Dim MyElements As New List(Of ElementId)
                                    Dim MyElementsDirectlyOnView As New List(Of Element)
                                    ' Collecting with a view id yields the elements owned by or
                                    ' visible in that source view, which are then filtered to the
                                    ' view-specific ones.
                                    Dim myCollector = New FilteredElementCollector(V2original.Document, V2original.Id)
                                    MyElementsDirectlyOnView = myCollector.ToElements
                                    For Each el In MyElementsDirectlyOnView
                                        ' Only view-specific elements with a category are copied,
                                        ' such as annotations and detail lines; model elements and
                                        ' uncategorised internals are left out.
                                        If el.ViewSpecific And el.Category IsNot Nothing Then
                                            If V2original.ViewType = ViewType.DrawingSheet Then
                                                'skipping viewports which already get created on sheets
                                                Dim VPtemp = TryCast(el, Viewport)
                                                If VPtemp Is Nothing Then
                                                    MyElements.Add(el.Id)
                                                Else
                                                    Dim CheckingForDuplicateView = "Skipping viewports which already get created on sheets"
                                                End If
                                            Else
                                                MyElements.Add(el.Id)
                                            End If
                                        End If
                                    Next
                                    If MyElements.Count > 0 And Not V Is Nothing Then
                                        Try
                                            ' The view-to-view overload places the collected
                                            ' annotation content into the matching copied view.
                                            ElementTransformUtils.CopyElements(V2original, MyElements, V, Tf, copyPasteOtions)  'copy everything else!
                                        Catch ex As Exception
                                            Dim Test = ""
                                            CheckString &= vbCrLf & "● Could not copy contents of view: " & V.Name & ", " & ex.Message
                                        End Try
                                    End If
                                End If
                            End If
                        Next
                    End If
                Next
                'Work regarding Detail Groups 04-juni-2023
                For Each GrpType In DWV.MyListOfGroupTypes
                    Dim MyListOfGroupIdsToCopy As New List(Of ElementId)
                    ' The group type is copied as a type only; no group instance is placed in the
                    ' target.
                    MyListOfGroupIdsToCopy.Add(GrpType.Id) 'add group to copy

                    'doing some progress work here:
                    ProgressBarBottom.Value += 1
                    ProgressBarBottom.Refresh()
                    Application.DoEvents()
                    If HasCancelled Then
                        MsgBox("User Cancelled.", vbApplicationModal, "User Cancelled")
                        ProgressCancelButton.Visible = False
                        Exit For
                    End If

                    'check if there is a included detail group:
                    Dim IncludedDetailGroupTypeId = ElementId.InvalidElementId
                    ' The loop only takes the first attached detail group type id and then exits.
                    ' If there is none, the id stays InvalidElementId and only the model group
                    ' type is copied.
                    For Each IncludedDetailGroupTypeId In GrpType.GetAvailableAttachedDetailGroupTypeIds
                        Exit For
                    Next
                    If Not IncludedDetailGroupTypeId.Equals(ElementId.InvalidElementId) Then
                        MyListOfGroupIdsToCopy.Add(IncludedDetailGroupTypeId) 'add group to copy
                    End If

                    Try
                        ElementTransformUtils.CopyElements(CopyFromDoc, MyListOfGroupIdsToCopy, MyDoc, Tf, copyPasteOtions)
                    Catch ex As Exception
                        MsgBox($"Error on copying: {GrpType.Name}, {ex.Message}", vbApplicationModal, "Could not Insert Item")
                    End Try
                Next 'end grouptypes

            Next


            ProgressBottomLabel.Text = "Finishing..."
            ProgressBarBottom.Value = 0
            ProgressBottomLabel.Visible = False
            ProgressBarBottom.Visible = False
            HasCancelled = False
            ProgressCancelButton.Visible = False
            ' Commits even after a cancel, so items copied before the cancel stay in the project.
            t2.Commit()
        End If
        End Using
        MsgBox("Done inserting views/groups.  Check your Project Browser for the newly created views/groups." & vbCrLf & CheckString, vbApplicationModal, "Finished Inserting Views/Groups")
        '31-OCT-2023

        RefreshProjectViewsLists(ManageViewportLocationsCheckBox.Checked)

    End Sub
#End Region

#Region "Create Project Setup File Main Form"
    ''' <summary>
    ''' Turning previews on builds them for the selected views; turning them off replaces the
    ''' browser page with a styled document that has no content.
    ''' </summary>
    Private Sub CheckBoxShowPreviews_CheckedChanged(sender As System.Object, e As EventArgs) Handles CheckBoxShowPreviews.CheckedChanged
        If CheckBoxShowPreviews.Checked Then
            'use generate webbrowser views
            GeneratePreviewsOfSelectedViews()
        Else
            'hide webbrowser views
            WebBrowser2.Navigate("about:blank")
            ' OpenNew(True) replaces the blank page's document, so the Write below fully sets what
            ' the browser shows.
            WebBrowser2.Document.OpenNew(True)
            Dim str As String
            str = "<HTML>"
            str = str & "<head><meta http-equiv=""Content-Type"" content=""text/html; charset=utf-8""><style type=""text/css"">BODY { border-style:solid;} .RoundedShadow{border-radius: 14px;box-shadow: 4px 4px 10px #888888;}.SquareShadow{box-shadow: 4px 4px 10px #888888;} </style>"
            str = str & "</BODY></HTML>"
            WebBrowser2.Document.Write(str)
        End If
    End Sub
#End Region


End Class
