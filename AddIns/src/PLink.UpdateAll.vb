Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Events
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Events

Partial Public Class PLink
    Inherits System.Windows.Forms.Form

#Region "Buttons and Checkboxes etc on form"


    ''' <summary>
    ''' Copies mapped parameter values for every element map in one pass. The values are read from
    ''' each source element and written to its destination element inside a single transaction, so
    ''' the whole run commits as one change. The automatic updater is switched off while this runs
    ''' and restored afterwards, so these writes do not fire it on the mapped elements.
    ''' </summary>
    Private Sub UpdateAllElementMapsButton_Click(sender As Object, e As EventArgs) Handles UpdateAllElementMapsButton.Click

        Dim MyGeneralTools As New GeneralTools
        Dim ReregisterAutoUpdate As Boolean = False
        ' Failures while checking or unregistering the updater are caught and discarded, so the
        ' value transfer below still runs.
        Try ' Disable the auto-update tool if it is enabled.

            Dim MyUpdaterID As New UpdaterId(MyApp.ActiveAddInId, New Guid("AA43510F-38CB-4980-844C-72174A674DFF"))

            If UpdaterRegistry.IsUpdaterRegistered(MyUpdaterID) = True Then
                ' This remembers that syncing was on, so the same updater setup can be rebuilt
                ' once the transfer is finished.
                ReregisterAutoUpdate = True
                UpdaterRegistry.UnregisterUpdater(MyUpdaterID)
                RemoveHandler MyApp.Application.DocumentChanged, AddressOf ApplicationEvent_DocumentChanged_Handler
                ToggleAutoUpdatesButton.Text = "Enable Auto-Updates"
                ToggleAutoUpdatesButton.BackColor = System.Drawing.Color.Orange
            End If

        Catch ex As Exception
            Dim ErrorMsg As String = ex.Message
        End Try

        ' This one transaction is passed to every destination write in the loop and committed only
        ' after the loop ends.
        Dim MyTran As New Transaction(MyDoc, "TransferLinkedValues")
        MyTran.Start()
        Dim MyError As String = ""

        ProgressBar1.Maximum = AllElementMaps.Count
        ProgressBar1.Value = 0
        ProgressTextBox.Text = "Updating " & AllElementMaps.Count.ToString & " Element Maps..."
        Dim i As Integer = 0

        ' Each map resolves its own source and destination documents by name, so host-to-link and
        ' link-to-host maps can be mixed in the list.
        Try
        For Each MyElementMap In AllElementMaps.ToList()
            i += 1
            ProgressBar1.Maximum = AllElementMaps.Count
            ProgressBar1.Value = i
            ' The bar is repainted and the message queue pumped only every 20th map. For example,
            ' 45 maps refresh at map 20 and map 40, which keeps the form responsive without
            ' redrawing on every item.
            If i Mod 20 = 0 Then
                ProgressBar1.Refresh()
                System.Windows.Forms.Application.DoEvents()
            End If
            Dim MyElementMapSourceDoc As Document = GetDocumentFromDocumentName(MyElementMap.SourceDocumentName)
            Dim MyElementMapDestinationDoc As Document = GetDocumentFromDocumentName(MyElementMap.DestinationDocumentName)
            ' AllParameterMaps is replaced by the returned list, which carries the values read
            ' from the source element. The next line writes those values to the destination, so
            ' the read must come first.
            AllParameterMaps = FillParameterValuePairsFromElement(MyElementMapSourceDoc.GetElement(MyElementMap.SourceUniqueID), MyElementMapSourceDoc, AllParameterMaps, MyElementMap.SourceParameterSet)
            Dim NewMyError As String = SetElementParametersFromMappedValues(MyElementMapDestinationDoc.GetElement(MyElementMap.DestinationUniqueID), MyElementMapDestinationDoc, AllParameterMaps, MyElementMap.DestinationParameterSet, MyTran)
            ' A message is added only if it is non-empty and its text is not already in the
            ' collected notes. This way the same problem repeated across many maps is reported
            ' once.
            If NewMyError <> "" And MyError.Contains(NewMyError) = False Then
                MyError += vbCrLf & NewMyError
            End If
        Next
        Catch ex As Exception
            MyTran.RollBack()
            MyTran.Dispose()
            Throw
        End Try
        ProgressBar1.Value = 0
        ProgressTextBox.Text = "Idle..."
        MyTran.Commit()

        If MyError <> "" Then MsgBox(MyError, MsgBoxStyle.ApplicationModal, Title:="Parameter Linker Notes:")
        ' This rebuilds the updater exactly as the toggle button does: register it, add triggers
        ' that include destination elements, and hook DocumentChanged. Failures are caught and
        ' discarded.
        Try ' Reenable the auto-update tool if it was enabled.

            Dim MyUpdaterID As New UpdaterId(MyApp.ActiveAddInId, New Guid("AA43510F-38CB-4980-844C-72174A674DFF"))

            If ReregisterAutoUpdate = True Then
                Dim MyPlinkUpdater As New PlinkUpdater(MyApp.ActiveAddInId)
                UpdaterRegistry.RegisterUpdater(MyPlinkUpdater, True)
                UpdateTriggerForUpdater(MyPlinkUpdater.GetUpdaterId(), True)
                AddHandler MyApp.Application.DocumentChanged, AddressOf ApplicationEvent_DocumentChanged_Handler
                ToggleAutoUpdatesButton.Text = "Disable Auto-Updates"
                ToggleAutoUpdatesButton.BackColor = System.Drawing.Color.PaleGreen
            End If

        Catch ex As Exception
            Dim ErrorMsg As String = ex.Message
        End Try

        ' The grid is redrawn around the map in the current row when there is one, so the user's
        ' place in the list is kept.
        If ElementMapsDataGrid.CurrentCell IsNot Nothing Then
            TransferMapsToDataGrid(False, GetElementMapFromSelectedDataGridRow(ElementMapsDataGrid.Rows(ElementMapsDataGrid.CurrentCell.RowIndex)), False)
        Else
            TransferMapsToDataGrid(False, Nothing, False)
        End If

        MsgBox("Done Updating Values", MsgBoxStyle.ApplicationModal, "Parameter Linker")

    End Sub


    ''' <summary>
    ''' This shows the pick-based group box and hides the match-based one. DoneInitializing stops it
    ''' from acting while the form is still being set up.
    ''' </summary>
    Private Sub CreateByPickRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles CreateByPickRadioButton.CheckedChanged

        If DoneInitializing = False Then Exit Sub
        If CreateByPickRadioButton.Checked = True Then
            GroupBox1.Visible = True
            GroupBox2.Visible = False

        End If

    End Sub

    ''' <summary>
    ''' This shows the match-based group box. The first time only (when TreeView1 is still empty),
    ''' it fills TreeView1 from the document named in Model1ComboBox.
    ''' </summary>
    Private Sub CreateByMatchRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles CreateByMatchRadioButton.CheckedChanged

        If DoneInitializing = False Then Exit Sub
        If CreateByMatchRadioButton.Checked = True Then
            GroupBox1.Visible = False
            GroupBox2.Visible = True
            If TreeView1.Nodes.Count = 0 Then
                RefreshTreeViewFromSelectedDocument(TreeView1, GetDocumentFromDocumentName(Model1ComboBox.Text))
                ' TreeView2 gets clones of TreeView1's top-level nodes. Both trees therefore start
                ' from the same document and can be changed on their own afterwards.
                For Each MyNode As TreeNode In TreeView1.Nodes
                    Dim SecondNode As New TreeNode
                    SecondNode = CType(MyNode.Clone, TreeNode)
                    TreeView2.Nodes.Add(SecondNode)
                Next
            End If

        End If

    End Sub

    ''' <summary>
    ''' This marks every element map as expanded ("-") and redraws the grid. "+" is the collapsed
    ''' state that maps get when read from the file.
    ''' </summary>
    Private Sub ExpandAllButton_Click(sender As Object, e As EventArgs) Handles ExpandAllButton.Click
        Dim TempAllElementMaps As New List(Of ElementMap)
        For Each MyElementMap As ElementMap In AllElementMaps
            MyElementMap.ShowParameters = "-"
            TempAllElementMaps.Add(MyElementMap)
        Next
        AllElementMaps = TempAllElementMaps
        TransferMapsToDataGrid(False, Nothing, False)
    End Sub

    ''' <summary>
    ''' This expands only the element maps in the selected rows. The map under the current cell is
    ''' kept so the grid can be redrawn around it.
    ''' </summary>
    Private Sub ExpandSelectedButton_Click(sender As Object, e As EventArgs) Handles ExpandSelectedButton.Click

        Dim MySelectedCell As DataGridViewCell = ElementMapsDataGrid.CurrentCell
        If MySelectedCell Is Nothing Then MsgBox("Please select rows first.", MsgBoxStyle.ApplicationModal, "Select Rows") : Exit Sub


        ' Every row that holds a selected cell is selected as a whole, so SelectedRows below
        ' covers partial selections too.
        For Each MySelectedCell1 As DataGridViewCell In ElementMapsDataGrid.SelectedCells
            ElementMapsDataGrid.Rows(MySelectedCell1.RowIndex).Selected = True
        Next

        Dim MyElementMap As ElementMap = GetElementMapFromSelectedDataGridRow(ElementMapsDataGrid.Rows(MySelectedCell.RowIndex))

        For Each MyCell As DataGridViewRow In ElementMapsDataGrid.SelectedRows
            Dim MyRow As DataGridViewCell = MyCell.Cells(1)
            ' Only rows whose second cell has a value are treated as element-map rows.
            If MyRow.Value IsNot Nothing Then

                Dim MyElementMap1 As ElementMap = GetElementMapFromSelectedDataGridRow(ElementMapsDataGrid.Rows(MyRow.RowIndex))
                MyRow.Value = "-"
                ' Each map is removed and added again after its flag changes, which moves it to
                ' the end of AllElementMaps.
                AllElementMaps.Remove(MyElementMap1)
                MyElementMap1.ShowParameters = "-"
                AllElementMaps.Add(MyElementMap1)


            End If
        Next

        TransferMapsToDataGrid(False, MyElementMap, False)

    End Sub
    ''' <summary>
    ''' This marks every element map as collapsed ("+") and redraws the grid.
    ''' </summary>
    Private Sub CollapseAllButton_Click(sender As Object, e As EventArgs) Handles CollapseAllButton.Click
        Dim TempAllElementMaps As New List(Of ElementMap)
        For Each MyElementMap As ElementMap In AllElementMaps
            MyElementMap.ShowParameters = "+"
            TempAllElementMaps.Add(MyElementMap)
        Next
        AllElementMaps = TempAllElementMaps
        TransferMapsToDataGrid(False, Nothing, False)
    End Sub

    ''' <summary>
    ''' This expands only the element-map rows whose fifth cell is coloured LightPink. It depends on
    ''' the grid having been drawn with that colour for those rows.
    ''' </summary>
    Private Sub ExpandDiscrepanciesButton_Click(sender As Object, e As EventArgs) Handles ExpandDiscrepanciesButton.Click
        For Each ERow As DataGridViewRow In ElementMapsDataGrid.Rows
            If ERow.Cells(0).Value.ToString = "ElementMap" Then
                If ERow.Cells(4).Style.BackColor = System.Drawing.Color.LightPink Then
                    Dim MyElementMap As ElementMap = GetElementMapFromSelectedDataGridRow(ERow)
                    AllElementMaps.Remove(MyElementMap)
                    MyElementMap.ShowParameters = "-"
                    AllElementMaps.Add(MyElementMap)
                End If
            End If
        Next
        TransferMapsToDataGrid(False, Nothing, False)
    End Sub
    ''' <summary>
    ''' This switches between the two syncing states, based on whether the fixed updater ID is
    ''' currently registered. Turning syncing on registers the updater as optional, adds triggers
    ''' for both source and destination elements, and hooks DocumentChanged.
    ''' </summary>
    Private Sub ToggleAutoUpdatesButton_Click(sender As Object, e As EventArgs) Handles ToggleAutoUpdatesButton.Click

        Try
            Dim MyUpdaterID As New UpdaterId(MyApp.ActiveAddInId, New Guid("AA43510F-38CB-4980-844C-72174A674DFF"))

            If UpdaterRegistry.IsUpdaterRegistered(MyUpdaterID) = True Then
                UpdaterRegistry.UnregisterUpdater(MyUpdaterID)
                RemoveHandler MyApp.Application.DocumentChanged, AddressOf ApplicationEvent_DocumentChanged_Handler
                ToggleAutoUpdatesButton.Text = "Enable Auto-Updates"
                ToggleAutoUpdatesButton.BackColor = System.Drawing.Color.Orange

                MsgBox(TranslateThisText("Automatic updating is now disabled."), MsgBoxStyle.ApplicationModal, TranslateThisText("Auto-Update Disabled"))
            Else
                Dim MyPlinkUpdater As New PlinkUpdater(MyApp.ActiveAddInId)
                UpdaterRegistry.RegisterUpdater(MyPlinkUpdater, True)
                UpdateTriggerForUpdater(MyPlinkUpdater.GetUpdaterId(), True)
                AddHandler MyApp.Application.DocumentChanged, AddressOf ApplicationEvent_DocumentChanged_Handler
                ToggleAutoUpdatesButton.Text = "Disable Auto-Updates"
                ToggleAutoUpdatesButton.BackColor = System.Drawing.Color.PaleGreen
                MsgBox(TranslateThisText("Bi-directional automatic updating is now enabled for this session of Revit.  Changes made to either a source or destination element will automatically synchronize.") & vbCrLf & vbCrLf &
                   TranslateThisText("Note: Discrepancies can occur due to permission issues, so save your work before enabling automatic updates and open the tool periodically to review for discrepancies."), MsgBoxStyle.ApplicationModal, TranslateThisText("Auto-Update Enabled"))

            End If


        Catch ex As Exception
            Dim ErrorMsg As String = ex.Message
        End Try

    End Sub

    ''' <summary>
    ''' This tells the updater which changes in MyDoc should wake it. The element IDs come from each
    ''' map's stored SourceID and, when IncludeDestination is set, DestinationID.
    ''' </summary>
    Private Sub UpdateTriggerForUpdater(MyUpdaterID As UpdaterId, IncludeDestination As Boolean)
        Dim TriggerIDs As New List(Of ElementId)
        For Each MyElementMap As ElementMap In AllElementMaps
            Try
                ' IDs are stored as strings and converted with CInt. A map whose ID cannot be
                ' converted is skipped without stopping the loop.
                TriggerIDs.Add(New ElementId(CInt(MyElementMap.SourceID)))
                If IncludeDestination = True Then
                    TriggerIDs.Add(New ElementId(CInt(MyElementMap.DestinationID)))
                End If
            Catch ex As Exception
                Dim ErrorMsg As String = ex.Message
            End Try
        Next

        ' Project information is always a trigger, which lets the idling handler's Author edit
        ' wake the updater.
        TriggerIDs.Add(MyDoc.ProjectInformation.Id)

        ' When any match-element rules exist, the trigger covers every element that is not an
        ' ElementType (the filter is inverted), for any change and for additions. Newly created
        ' elements can then be matched as well, instead of only a fixed ID list.
        If AllMatchElementRules.Count > 0 Then

            Dim MyElementClassFilter As New ElementClassFilter(GetType(ElementType), True)
            UpdaterRegistry.AddTrigger(MyUpdaterID, MyDoc, MyElementClassFilter, Element.GetChangeTypeAny())

            UpdaterRegistry.AddTrigger(MyUpdaterID, MyDoc, MyElementClassFilter, Element.GetChangeTypeElementAddition())
        Else
            UpdaterRegistry.AddTrigger(MyUpdaterID, MyDoc, TriggerIDs, Element.GetChangeTypeAny)
        End If

    End Sub

    ''' <summary>
    ''' This is shared, so it is independent of any form instance. On each document change it
    ''' re-enables the updater if it is registered, and it schedules one idle-time edit when a link
    ''' has just been loaded.
    ''' </summary>
    Public Shared Sub ApplicationEvent_DocumentChanged_Handler(ByVal sender As Object,
                                                         ByVal args As DocumentChangedEventArgs)

        Try 'Only operates during document change events and not during save events.
            Dim MyUpdaterID As New UpdaterId(args.GetDocument.Application.ActiveAddInId, New Guid("AA43510F-38CB-4980-844C-72174A674DFF"))
            Dim Transactions As List(Of String) = CType(args.GetTransactionNames(), List(Of String))
            ' Reloading a link fires this event. The follow-up edit cannot be made here, so it is
            ' deferred to the next Idling event.
            If Transactions.Contains("Load Link") Then
                Try
                    Dim docLink As Autodesk.Revit.ApplicationServices.Application = args.GetDocument.Application
                    Dim ApplicationUI As New UIApplication(docLink)
                    AddHandler ApplicationUI.Idling, AddressOf MyIdling_Handler
                Catch ex As Exception
                    Dim ErrorMsg As String = ex.Message
                End Try
            End If

            If UpdaterRegistry.IsUpdaterRegistered(MyUpdaterID) Then UpdaterRegistry.EnableUpdater(MyUpdaterID)

        Catch ex As Exception
            Dim ErrorMsg As String = ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' This runs once after a link reload. It first removes itself from Idling, then makes a small
    ''' edit to project information in its own transaction.
    ''' </summary>
    Public Shared Sub MyIdling_Handler(sender As Object,
                                         args As EventArgs)
        ' Remove idling handler 
        Dim uiapp As UIApplication = TryCast(sender, UIApplication)
        RemoveHandler uiapp.Idling, AddressOf MyIdling_Handler
        Dim uiappargs As IdlingEventArgs = TryCast(args, IdlingEventArgs)
        Try
            Dim MyTran As New Transaction(uiapp.ActiveUIDocument.Document, "RF Reload Link Updater")
            MyTran.Start()
            Dim MyAuthor As String = uiapp.ActiveUIDocument.Document.ProjectInformation.Author
            ' The trailing period on Author is toggled so the value always changes. For example,
            ' "X" becomes "X." and on the next reload "X." becomes "X" again, while an empty
            ' Author becomes ".".
            If MyAuthor.Length > 0 Then
                If Strings.Right(MyAuthor, 1) = "." Then
                    uiapp.ActiveUIDocument.Document.ProjectInformation.Author = MyAuthor.Substring(0, MyAuthor.Length - 1)
                Else
                    uiapp.ActiveUIDocument.Document.ProjectInformation.Author = MyAuthor & "."
                End If
            Else
                uiapp.ActiveUIDocument.Document.ProjectInformation.Author = "."
            End If
            MyTran.Commit()

        Catch ex As Exception
            Dim ErrorMsg As String = ex.Message
        End Try

    End Sub

    ''' <summary>
    ''' This parses the tab-separated maps file. It returns a three-item list in a fixed order:
    ''' parameter maps, element maps, then match rules. If the file does not exist, it returns
    ''' Nothing.
    ''' </summary>
    Private Function ReadElementAndParameterMapsFromTextFile(MyFileName As String) As List(Of Object)
        ReadElementAndParameterMapsFromTextFile = Nothing
        Dim ListArray As New List(Of Object)
        Dim NewAllElementMaps As New List(Of ElementMap)
        Dim NewAllParameterMaps As New List(Of ParameterMap)
        Dim AllMatchElementRules As New List(Of MatchElementsRule)

        If File.Exists(MyFileName) = True Then
            Dim lines() = File.ReadAllLines(MyFileName)

            Dim TempList As New List(Of String)(lines)
            Dim EntriesList As New List(Of String)
            EntriesList.AddRange(TempList)

            Try
                For iLine As Integer = 0 To EntriesList.Count - 1
                    Try
                        ' Blank lines are skipped. Any other line whose first field is not one of
                        ' the three record names is ignored.
                        If EntriesList(iLine).Trim = "" Then
                            Continue For
                        End If
                        Dim MyStrings() = EntriesList(iLine).Split(vbTab)
                        ' Element-map records carry nine fields: the tag, then source unique ID,
                        ' ID, document name and parameter set, then the same four for the
                        ' destination.
                        If MyStrings(0) = "ElementMap" Then
                            Dim NewElementMap As New ElementMap
                            NewElementMap.SourceUniqueID = MyStrings(1)
                            NewElementMap.SourceID = MyStrings(2)
                            NewElementMap.SourceDocumentName = MyStrings(3)
                            NewElementMap.SourceParameterSet = MyStrings(4)
                            NewElementMap.DestinationUniqueID = MyStrings(5)
                            NewElementMap.DestinationID = MyStrings(6)
                            NewElementMap.DestinationDocumentName = MyStrings(7)
                            NewElementMap.DestinationParameterSet = MyStrings(8)
                            NewElementMap.ShowParameters = "+"

                            Dim MyGeneralTools As New GeneralTools
                            ' The sorting key is family/type text, then "_", then the source
                            ' unique ID followed directly by the destination ID. Sorting on it
                            ' groups maps of the same family type together.
                            If NewElementMap.SourceUniqueID IsNot Nothing Then
                                Dim MyElementMapSourceDoc As Document = GetDocumentFromDocumentName(NewElementMap.SourceDocumentName)

                                Dim MyElement As Element = MyElementMapSourceDoc.GetElement(NewElementMap.SourceUniqueID)
                                Dim MyFamilyAndTypeString As String = MyGeneralTools.GetFamilyNameAndTypeString(MyElement, MyElementMapSourceDoc)
                                NewElementMap.SortingParameter = MyFamilyAndTypeString & "_" & NewElementMap.SourceUniqueID & NewElementMap.DestinationID
                            End If

                            NewAllElementMaps.Add(NewElementMap)
                        ElseIf MyStrings(0) = "ParameterMap" Then
                            Dim NewParameterMap As New ParameterMap
                            NewParameterMap.MapName = MyStrings(1)
                            NewParameterMap.Element1ParameterName = MyStrings(2)
                            NewParameterMap.Element2ParameterName = MyStrings(3)
                            NewParameterMap.ValueToUse = MyStrings(4)
                            NewParameterMap.Prefix = MyStrings(5)
                            NewParameterMap.Suffix = MyStrings(6)
                            NewParameterMap.Formula = MyStrings(7)
                            NewAllParameterMaps.Add(NewParameterMap)
                        ElseIf MyStrings(0) = "MatchElementsRule" Then
                            Dim NewMatchElementsRule As New MatchElementsRule
                            NewMatchElementsRule.SourceDocument = MyStrings(1)
                            NewMatchElementsRule.SourceCategory = MyStrings(2)
                            NewMatchElementsRule.SourceFamily = MyStrings(3)
                            NewMatchElementsRule.SourceType = MyStrings(4)
                            NewMatchElementsRule.SourceParameterName = MyStrings(5)
                            NewMatchElementsRule.ComparisonOperator = MyStrings(6)
                            NewMatchElementsRule.DestinationDocument = MyStrings(7)
                            NewMatchElementsRule.DestinationCategory = MyStrings(8)
                            NewMatchElementsRule.DestinationFamily = MyStrings(9)
                            NewMatchElementsRule.DestinationType = MyStrings(10)
                            NewMatchElementsRule.DestinationParameterName = MyStrings(11)
                            NewMatchElementsRule.RuleName = MyStrings(12)
                            NewMatchElementsRule.ParameterSet = MyStrings(13)
                            NewMatchElementsRule.SourceParameterName2 = MyStrings(14)
                            NewMatchElementsRule.DestinationParameterName2 = MyStrings(15)
                            AllMatchElementRules.Add(NewMatchElementsRule)
                        End If
                    Catch ex As Exception
                        Autodesk.Revit.UI.TaskDialog.Show("Read Error", "Error reading line " & iLine + 1 & " of file: " & MyFileName & " .  This line will be skipped." & vbCrLf & vbCrLf & "Contents of entry with error: " & EntriesList(iLine) & vbCrLf & vbCrLf & ex.Message)
                    End Try
                Next
                ' Callers index this list by position, so the order of these three adds must stay
                ' the same.
                ListArray.Add(NewAllParameterMaps)
                ListArray.Add(NewAllElementMaps)
                ListArray.Add(AllMatchElementRules)
                Return ListArray
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.ApplicationModal, "Read Error")
            End Try
            Exit Function
        End If
    End Function
    Private Sub ViewUserGuideButton_Click(sender As Object, e As EventArgs) Handles ViewUserGuideButton.Click


        Try
            OpenPathOrWebLink("https://www.addin-docs.example/Revit_To_Excel_and_Shared_Parameters_Tools_Documentation.html")
        Catch ex As Exception
            MsgBox("Unable to open documentation.  Please go to www.addin-docs.example and click on the documentation tab.", MsgBoxStyle.ApplicationModal, "Web error")
        End Try

    End Sub

    ''' <summary>
    ''' This records which multi-pick mode was chosen, linked or host elements, in
    ''' StatusCommandVariable, then closes the form.
    ''' </summary>
    Private Sub SelectMultipleElementsButton_Click(sender As Object, e As EventArgs) Handles SelectMultipleElementsButton.Click
        If PickedLinkedElements2CheckBox.Checked = True Then
            StatusCommandVariable = "PickLinkMultiple"
        Else
            StatusCommandVariable = "PickMultiple"
        End If
        Me.Close()
    End Sub

    ''' <summary>
    ''' This chooses between two video links based on the current user's Windows domain name, then
    ''' opens it.
    ''' </summary>
    Private Sub WatchVideoButton_Click(sender As Object, e As EventArgs) Handles WatchVideoButton.Click
        Try
            Dim MyLink As String = ""
            If System.Environment.UserDomainName.ToUpper.Contains("GARNETRA") = True Or System.Environment.UserDomainName.ToUpper = "TT" Then
                MyLink = "https://youtu.be/uzxXQrjVv7g"
            Else
                MyLink = "https://www.youtube.com/watch?v=WhCrUYw3o_U&list=UUhjE1VN4k4gjyJ5-LXw6SQA"
            End If
            OpenPathOrWebLink(MyLink)
        Catch ex As Exception
            MsgBox("Unable to open video.  Please go to www.addin-docs.example and click on the video link.", MsgBoxStyle.ApplicationModal, "Web error")
        End Try

    End Sub

    ''' <summary>
    ''' This returns only the file name of the document. A workshared model uses its central model
    ''' path, and any other model falls back to its own PathName.
    ''' </summary>
    Private Function GetDocCentralName(CurrentDoc As Document) As String
        GetDocCentralName = Nothing
        If CurrentDoc.IsWorkshared = True Then
            If CurrentDoc.GetWorksharingCentralModelPath IsNot Nothing Then
                GetDocCentralName = ModelPathUtils.ConvertModelPathToUserVisiblePath(CurrentDoc.GetWorksharingCentralModelPath)
            End If
        End If
        ' For example, a non-workshared document saved at C:\Proj\A.rvt yields "A.rvt".
        If GetDocCentralName = Nothing Then GetDocCentralName = CurrentDoc.PathName
        If GetDocCentralName <> Nothing Then GetDocCentralName = Path.GetFileName(GetDocCentralName)
    End Function

    ''' <summary>
    ''' This lets the user pick and store a new project files path, then reloads all maps from the
    ''' file found there.
    ''' </summary>
    Private Sub ChangePathLinkLabel_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles ChangePathLinkLabel.LinkClicked
        GetAndStoreUserSelectedProjectFilesPath(MyDoc)
        GetPLinkFilePath()
        RereadAllMaps()

    End Sub
    ''' <summary>
    ''' This clears all map lists and reloads them from the maps file. It records the file's last
    ''' write time in DateMapsFileLastModified, then refreshes the grid and combo boxes.
    ''' </summary>
    Private Sub RereadAllMaps()
        AllParameterMaps.Clear()
        OrigParameterMaps.Clear()
        AllElementMaps.Clear()
        OrigElementMaps.Clear()

        Dim MyPLinkFilePath As String = GetPLinkFilePath()
        Dim MyTempLists As List(Of Object) = ReadElementAndParameterMapsFromTextFile(MyPLinkFilePath)
        Dim MyFile As IO.FileInfo = New IO.FileInfo(MyPLinkFilePath)
        DateMapsFileLastModified = MyFile.LastWriteTime
        ' Items 0 and 1 of the parsed result are parameter maps and element maps. Match rules at
        ' item 2 are not taken here.
        If MyTempLists IsNot Nothing Then
            If MyTempLists(0) IsNot Nothing Then
                AllParameterMaps.Clear()
                AllParameterMaps = DirectCast(MyTempLists(0), List(Of ParameterMap))
                OrigParameterMaps.Clear()
                ' The Orig lists are separate lists that hold the same map items as loaded.
                For Each Pmap As ParameterMap In AllParameterMaps
                    OrigParameterMaps.Add(Pmap)
                Next
            End If
            If MyTempLists(1) IsNot Nothing Then
                AllElementMaps.Clear()
                AllElementMaps = DirectCast(MyTempLists(1), List(Of ElementMap))
                OrigElementMaps.Clear()
                For Each Emap As ElementMap In AllElementMaps
                    OrigElementMaps.Add(Emap)
                Next
            End If
        End If
        TransferMapsToDataGrid(False, Nothing, False)
        RefreshParameterMapComboBoxesFromMap()

        SortParametersComboBox.Items.Clear()
        SortParametersComboBox.Items.AddRange(GetListOfPropertiesAndParametersFromElementMap(AllElementMaps, "Source", False, New List(Of Element)))

        ' The sort box starts on this category/family/type entry after every reload.
        SortParametersComboBox.Text = "[Category]->Family-Type"

    End Sub

    ''' <summary>
    ''' This removes the stored project path from project information, then re-resolves the maps
    ''' file path and reloads the maps.
    ''' </summary>
    Private Sub ResetPathLinkLabel_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles ResetPathLinkLabel.LinkClicked
        Dim tran As New Transaction(MyDoc, "RemoveProjectPath")
        tran.Start()

        Try

            ' The schema with this fixed GUID is looked up, or rebuilt with this field name and
            ' schema name if absent. The entity stored under that schema on project information
            ' can then be deleted.
            Dim guidSchemaBuilderGuid As New Guid("DF0080CB-DA99-40DC-9415-E53F280AA1FD")
            Dim revitProjectFilesPathSchema As Schema = Schema.Lookup(guidSchemaBuilderGuid)
            If revitProjectFilesPathSchema Is Nothing Then
            'create the schema builder
            Dim schemaBuilder As New SchemaBuilder(guidSchemaBuilderGuid)

            'allow anyone to read the object
            schemaBuilder.SetReadAccessLevel(AccessLevel.Public)

            'restrict writing to this vendor only
            schemaBuilder.SetWriteAccessLevel(AccessLevel.Vendor)

            'required because of restricted write-access
            schemaBuilder.SetVendorId("RUSH")
            Dim PathFieldBuilder As FieldBuilder

            'create a simple field
            PathFieldBuilder = schemaBuilder.AddSimpleField("RFSharedFilesPath", GetType(String))

            schemaBuilder.SetSchemaName("RFProjects")

            revitProjectFilesPathSchema = schemaBuilder.Finish()
            End If

            Dim MyProjectPathObject As New Entity(revitProjectFilesPathSchema)

            Dim PathField As Field = revitProjectFilesPathSchema.GetField("RFSharedFilesPath")
            ' This deletion is the only document change the transaction makes. The transaction is
            ' committed even if building the schema failed.
            MyDoc.ProjectInformation.DeleteEntity(revitProjectFilesPathSchema)
        Catch ex As Exception
            MsgBox("Unable to store path information.  If this is the first time running the tools, try restarting Revit to correct the issue.  If you continue to receive this message, contact support.", MsgBoxStyle.ApplicationModal, "Unable To Store")
        End Try
        tran.Commit()

        ' With the stored path gone, the path lookup runs again before the maps are reread.
        GetPLinkFilePath()
        RereadAllMaps()

    End Sub

#End Region

End Class
