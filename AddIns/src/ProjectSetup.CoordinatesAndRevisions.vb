Imports Autodesk
Imports Autodesk.Revit
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports System.IO


Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form

    Private Sub RefreshCoordinateReport()
        ' Navigating to about:blank gives the control a Document. OpenNew(True) then clears it
        ' without adding a history entry, so the Write at the end replaces the previous report
        ' instead of appending to it.
        Me.WebBrowser1.Navigate("about:blank")
        Me.WebBrowser1.Document.OpenNew(True)

        Dim myContent As String = "<HTML>"
        myContent += "<head><meta http-equiv=""Content-Type"" content=""text/html; charset=utf-8""><style type=""text/css"">BODY { border-style:solid;} .RoundedShadow{border-radius: 14px;box-shadow: 4px 4px 10px #888888;}.SquareShadow{box-shadow: 4px 4px 10px #888888;} </style>"
        myContent += "<TITLE>Coordinate Systems</TITLE></head><BODY bgcolor=""#ffffff"">"

        myContent += "<div align=""center""><table bgcolor=""#ffffff"" style=""text-align: Left; width: 100%;"" border=""0"" cellpadding=""3"" cellspacing=""0"">"
        myContent += "<tbody>"


        myContent += "<tr>"
        myContent += "<td style=""width: 100%; vertical-align: CENTER;"">"
        myContent += "<h1 align=""left"" style=""font-family:Arial;font-size:11pt;font-weight:normal"">Coordinate Systems Review<br><hr></h1>"
        myContent += "</td>"
        myContent += "</tr>"


        ' These points start at zero so that any value that is not found, such as when a model has
        ' no base point element, prints as (0 , 0 , 0).
        Dim pt_TopLeft As XYZ = DB.XYZ.Zero
        Dim pt_ThisSheetPBP As XYZ = DB.XYZ.Zero
        Dim pt_ThisSheetShared As XYZ = DB.XYZ.Zero
        Dim pt_ThisSurveyPoint As XYZ = DB.XYZ.Zero
        Dim survey_PointGlobalOrigin As XYZ = DB.XYZ.Zero


        Dim acbpl As Autodesk.Revit.DB.ProjectLocation = MyDoc.ActiveProjectLocation
        ' Asks for the project position at the internal origin (0,0,0). Its EastWest, NorthSouth
        ' and Elevation values are the offsets the two modes below either negate or use directly.
        Dim acpp As ProjectPosition = acbpl.GetProjectPosition(XYZ.Zero)
        If Not acpp Is Nothing Then
            'this thing is recorded from WCS into ACS coordinates so need to be  negated
            survey_PointGlobalOrigin = New XYZ(-acpp.EastWest, -acpp.NorthSouth, -acpp.Elevation)
            ' Example with EastWest 100, NorthSouth 50 and Elevation 10. In Internal mode,
            ' pt_TopLeft becomes (-100,-50,-10) and pt_ThisSurveyPoint stays at zero. In the other
            ' mode, pt_TopLeft stays (0,0,0) and pt_ThisSurveyPoint becomes (100,50,10).
            If ComboBox_OriginSelector.Text.Contains("Internal") Then
                pt_TopLeft = New XYZ(-acpp.EastWest, -acpp.NorthSouth, -acpp.Elevation)
            Else
                pt_TopLeft = New XYZ(0, 0, 0)
                pt_ThisSurveyPoint = New XYZ(acpp.EastWest, acpp.NorthSouth, acpp.Elevation)

            End If

        End If

        Dim col1 As New FilteredElementCollector(MyDoc)
        ' WhereElementIsNotElementType keeps only instances, so type elements in the same category
        ' are never tested as base points.
        Dim sites1 As IList(Of Element) = col1.OfCategory(DB.BuiltInCategory.OST_ProjectBasePoint).WhereElementIsNotElementType().ToElements()

        For Each bnk1 In sites1
            Dim BPnt As BasePoint = TryCast(bnk1, BasePoint)
            If Not BPnt Is Nothing Then
                If ComboBox_OriginSelector.Text.Contains("Internal") Then
                    ' In Internal mode, the base point's own east/west, north/south and elevation
                    ' parameter values are shifted by pt_TopLeft. With pt_TopLeft (-100,-50,-10)
                    ' and parameters (20,0,0), the result is (-80,-50,-10). In the other mode, the
                    ' raw parameter values are used.
                    pt_ThisSheetPBP = pt_TopLeft + New XYZ(BPnt.Parameter(BuiltInParameter.BASEPOINT_EASTWEST_PARAM).AsDouble, BPnt.Parameter(BuiltInParameter.BASEPOINT_NORTHSOUTH_PARAM).AsDouble, BPnt.Parameter(BuiltInParameter.BASEPOINT_ELEVATION_PARAM).AsDouble)
                Else
                    pt_ThisSheetPBP = New XYZ(BPnt.Parameter(BuiltInParameter.BASEPOINT_EASTWEST_PARAM).AsDouble, BPnt.Parameter(BuiltInParameter.BASEPOINT_NORTHSOUTH_PARAM).AsDouble, BPnt.Parameter(BuiltInParameter.BASEPOINT_ELEVATION_PARAM).AsDouble)
                End If
                ' Only the first element that casts to BasePoint is used. Exit For stops the scan
                ' there.
                Exit For
            End If
        Next


        Dim col2 As New FilteredElementCollector(MyDoc)
        ' Same pattern as the project base point above, but for the survey point category. The
        ' result goes into pt_ThisSheetShared.
        Dim sites2 As IList(Of Element) = col2.OfCategory(DB.BuiltInCategory.OST_SharedBasePoint).WhereElementIsNotElementType().ToElements()

        For Each bnk1 In sites2
            Dim BPnt As BasePoint = TryCast(bnk1, BasePoint)
            If Not BPnt Is Nothing Then
                If ComboBox_OriginSelector.Text.Contains("Internal") Then
                    pt_ThisSheetShared = pt_TopLeft + New XYZ(BPnt.Parameter(BuiltInParameter.BASEPOINT_EASTWEST_PARAM).AsDouble, BPnt.Parameter(BuiltInParameter.BASEPOINT_NORTHSOUTH_PARAM).AsDouble, BPnt.Parameter(BuiltInParameter.BASEPOINT_ELEVATION_PARAM).AsDouble)
                Else
                    pt_ThisSheetShared = New XYZ(BPnt.Parameter(BuiltInParameter.BASEPOINT_EASTWEST_PARAM).AsDouble, BPnt.Parameter(BuiltInParameter.BASEPOINT_NORTHSOUTH_PARAM).AsDouble, BPnt.Parameter(BuiltInParameter.BASEPOINT_ELEVATION_PARAM).AsDouble)
                End If
                Exit For
            End If
        Next


        myContent += "<tr>"
        myContent += "<td style=""width: 100%; vertical-align: CENTER;"">"
        Dim xPad As Integer = 10
        myContent += "<p style=""padding:0px 0px 0px " & xPad & "px;font-family:Arial;font-size:10pt;font-weight:normal"">"
        myContent += "<u>Current Model</u></p>"
        myContent += "</td>"
        myContent += "</tr>"



        myContent += "<tr>"
        myContent += "<td style=""width: 100%; vertical-align: CENTER;"">"
        myContent += "<table style=""width: 100%; vertical-align: CENTER;"">"
        myContent += "<tbody>"
        myContent += "<tr>"
        myContent += "<td style=""width: 50%; vertical-align: top;"">"
        xPad = 30
        myContent += "<p style=""padding:0px 0px 0px " & xPad & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
        myContent += "Origin:<br>"
        myContent += "<span style=""color:red;"">Project Base Point:</span><br>"
        myContent += "<span style=""color:blue;"">Shared Coordinates:</span><br>"
        myContent += "<span style=""color:green;"">Survey Point:</span></p>"
        myContent += "</td>"
        myContent += "<td style=""width: 50%; vertical-align: top;"">"
        xPad = 30
        myContent += "<p style=""padding:0px 0px 0px " & xPad & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
        ' The four coordinate strings line up, row for row, with the four labels in the left cell:
        ' Origin, then the red, blue and green rows. Each component goes through
        ' ConvertFeetToProjectUnits and is rounded to five decimal places.
        myContent += "<span>(" & Math.Round(ConvertFeetToProjectUnits(pt_ThisSurveyPoint.X), 5).ToString & " , " & Math.Round(ConvertFeetToProjectUnits(pt_ThisSurveyPoint.Y), 5).ToString & " , " & Math.Round(ConvertFeetToProjectUnits(pt_ThisSurveyPoint.Z), 5).ToString & ")</span><br>"
        myContent += "<span style=""color:red;"">(" & Math.Round(ConvertFeetToProjectUnits(pt_ThisSheetPBP.X), 5).ToString & " , " & Math.Round(ConvertFeetToProjectUnits(pt_ThisSheetPBP.Y), 5).ToString & " , " & Math.Round(ConvertFeetToProjectUnits(pt_ThisSheetPBP.Z), 5).ToString & ")</span><br>"
        myContent += "<span style=""color:blue;"">(" & Math.Round(ConvertFeetToProjectUnits(pt_TopLeft.X), 5).ToString & " , " & Math.Round(ConvertFeetToProjectUnits(pt_TopLeft.Y), 5).ToString & " , " & Math.Round(ConvertFeetToProjectUnits(pt_TopLeft.Z), 5).ToString & ")</span><br>"
        myContent += "<span style=""color:green;"">(" & Math.Round(ConvertFeetToProjectUnits(pt_ThisSheetShared.X), 5).ToString & " , " & Math.Round(ConvertFeetToProjectUnits(pt_ThisSheetShared.Y), 5).ToString & " , " & Math.Round(ConvertFeetToProjectUnits(pt_ThisSheetShared.Z), 5).ToString & ")</span></p>"
        myContent += "</td>"
        myContent += "</tr>"
        myContent += "</tbody>"
        myContent += "</table>"
        myContent += "</td>"
        myContent += "</tr>"



        Dim fColLinks As New FilteredElementCollector(MyDoc)
        ' Only RevitLinkInstance elements are taken. Each instance gets its own section of the
        ' report, so a link placed twice appears twice.
        Dim linkInstanceList = fColLinks.OfCategory(BuiltInCategory.OST_RvtLinks).OfClass(GetType(RevitLinkInstance)).ToElements()
        For Each linx As Element In linkInstanceList
            Try
                Dim rliLink As RevitLinkInstance = TryCast(linx, RevitLinkInstance)
                If Not rliLink Is Nothing Then
                    'Need to ignore perfectly rotated links (at .00001 Atan2 level)
                    Dim LinkRotationTransform As Transform = rliLink.GetTotalTransform
                    ' Measures the angle of the link's X axis in the XY plane and reports it in
                    ' degrees, rounded to five places. For example, BasisX (0,1,0) gives
                    ' Atan2(1,0) = π/2, which becomes 90. BasisX (1,0,0) gives 0.
                    Dim LinkRotationRadians As Double = Math.Round(System.Math.Atan2(LinkRotationTransform.BasisX.Y, LinkRotationTransform.BasisX.X) * 180.0 / Math.PI, 5)


                    ' This is the link's insertion offset from the host's internal origin, taken
                    ' from the total transform.
                    Dim pt_LinkLoc As XYZ = LinkRotationTransform.Origin 'offset from 0,0,0
                    ' These points are reset for every link so that values from the host model or
                    ' an earlier link never show up in this link's rows.
                    pt_TopLeft = DB.XYZ.Zero
                    pt_ThisSheetPBP = DB.XYZ.Zero
                    pt_ThisSheetShared = DB.XYZ.Zero
                    pt_ThisSurveyPoint = DB.XYZ.Zero
                    Dim LinkName As String = ""
                    Dim N_TopLeft As XYZ = DB.XYZ.Zero


                    Dim zdoc = rliLink.GetLinkDocument
                    If ComboBox_OriginSelector.Text.Contains("Internal") Then
                        'Do nothing
                    Else
                        ' Moves the link origin into the host's shared frame. Subtracting the
                        ' negated host position adds it back. With a host position of (100,50,10)
                        ' and a link origin of (5,0,0), the result is (105,50,10).
                        pt_LinkLoc -= survey_PointGlobalOrigin
                    End If
                    ' GetLinkDocument returns Nothing for a link that is not loaded. Such links
                    ' are skipped by the Continue For below and get no section in the report.
                    If Not zdoc Is Nothing Then 'If links is actually loaded

                        LinkName = Path.GetFileName(zdoc.PathName)
                        Dim acbpl1 As Autodesk.Revit.DB.ProjectLocation = zdoc.ActiveProjectLocation
                        Dim acpp1 As ProjectPosition = acbpl1.GetProjectPosition(XYZ.Zero)
                        'this thing is recorded from WCS into ACS coordinates so need to be negated
                        If Not acpp1 Is Nothing Then
                            ' The link's own internal-origin position, negated as for the host, is
                            ' shifted by where the link sits in the host. This makes it comparable
                            ' with the host's rows.
                            N_TopLeft = New XYZ(-acpp1.EastWest, -acpp1.NorthSouth, -acpp1.Elevation) + pt_LinkLoc 'added since they're reporting in ACS
                        End If

                        Dim col1b As New FilteredElementCollector(zdoc)
                        Dim sites1b As IList(Of Element) = col1b.OfCategory(DB.BuiltInCategory.OST_ProjectBasePoint).WhereElementIsNotElementType().ToElements()
                        For Each bnk1b In sites1b
                            Dim BPnt As BasePoint = TryCast(bnk1b, BasePoint)
                            ' Only the first element that casts to BasePoint is used, and the loop
                            ' then exits.
                            If Not BPnt Is Nothing Then
                                pt_ThisSheetPBP = N_TopLeft + New XYZ(BPnt.Parameter(BuiltInParameter.BASEPOINT_EASTWEST_PARAM).AsDouble, BPnt.Parameter(BuiltInParameter.BASEPOINT_NORTHSOUTH_PARAM).AsDouble, BPnt.Parameter(BuiltInParameter.BASEPOINT_ELEVATION_PARAM).AsDouble)
                                Exit For
                            End If
                        Next

                        Dim col2b As New FilteredElementCollector(zdoc)
                        Dim sites2b As IList(Of Element) = col2b.OfCategory(DB.BuiltInCategory.OST_SharedBasePoint).WhereElementIsNotElementType().ToElements()
                        For Each bnk2b In sites2b
                            Dim BPnt As BasePoint = TryCast(bnk2b, BasePoint)
                            If Not BPnt Is Nothing Then
                                ' BasePoint.SharedPosition gives the survey point in the link's
                                ' shared coordinates. It is shifted by N_TopLeft like the other
                                ' link values.
                                pt_ThisSheetShared = N_TopLeft + BPnt.SharedPosition
                                Exit For
                            End If
                        Next

                    Else
                        Continue For
                    End If



                    myContent += "<tr>"
                    myContent += "<td style=""width: 100%; vertical-align: CENTER;"">"
                    xPad = 10
                    myContent += "<p style=""padding:0px 0px 0px " & xPad & "px;font-family:Arial;font-size:10pt;font-weight:normal"">"
                    ' The section heading is the link's file name only. Path.GetFileName strips
                    ' the folder from PathName.
                    myContent += "<u>" & LinkName & "</u></p>"
                    myContent += "</td>"
                    myContent += "</tr>"
                    myContent += "<tr>"
                    myContent += "<td style=""width: 100%; vertical-align: CENTER;"">"
                    myContent += "<table style=""width: 100%; vertical-align: CENTER;"">"
                    myContent += "<tbody>"
                    myContent += "<tr>"
                    myContent += "<td style=""width: 50%; vertical-align: top;"">"
                    xPad = 30
                    myContent += "<p style=""padding:0px 0px 0px " & xPad & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
                    myContent += "Rotation Degrees:<br>"
                    myContent += "Origin:<br>"
                    myContent += "<span style=""color:red;"">Project Base Point:</span><br>"
                    myContent += "<span style=""color:blue;"">Shared Coordinates:</span><br>"
                    myContent += "<span style=""color:green;"">Survey Point:</span></p>"
                    myContent += "</td>"
                    myContent += "<td style=""width: 50%; vertical-align: top;"">"
                    xPad = 30
                    myContent += "<p style=""padding:0px 0px 0px " & xPad & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
                    ' The value concatenated here is the degree figure computed from Atan2 above.
                    myContent += "" & LinkRotationRadians & "<br>"
                    myContent += "(" & Math.Round(ConvertFeetToProjectUnits(pt_LinkLoc.X), 5).ToString & " , " & Math.Round(ConvertFeetToProjectUnits(pt_LinkLoc.Y), 5).ToString & " , " & Math.Round(ConvertFeetToProjectUnits(pt_LinkLoc.Z), 5).ToString & ")<br>"
                    myContent += "<span style=""color:red;"">(" & Math.Round(ConvertFeetToProjectUnits(pt_ThisSheetPBP.X), 5).ToString & " , " & Math.Round(ConvertFeetToProjectUnits(pt_ThisSheetPBP.Y), 5).ToString & " , " & Math.Round(ConvertFeetToProjectUnits(pt_ThisSheetPBP.Z), 5).ToString & ")</span><br>"
                    myContent += "<span style=""color:blue;"">(" & Math.Round(ConvertFeetToProjectUnits(N_TopLeft.X), 5).ToString & " , " & Math.Round(ConvertFeetToProjectUnits(N_TopLeft.Y), 5).ToString & " , " & Math.Round(ConvertFeetToProjectUnits(N_TopLeft.Z), 5).ToString & ")</span><br>"
                    myContent += "<span style=""color:green;"">(" & Math.Round(ConvertFeetToProjectUnits(pt_ThisSheetShared.X), 5).ToString & " , " & Math.Round(ConvertFeetToProjectUnits(pt_ThisSheetShared.Y), 5).ToString & " , " & Math.Round(ConvertFeetToProjectUnits(pt_ThisSheetShared.Z), 5).ToString & ")</span></p>"
                    myContent += "</td>"
                    myContent += "</tr>"
                    myContent += "</tbody>"
                    myContent += "</table>"
                    myContent += "</td>"
                    myContent += "</tr>"
                End If
            Catch ex As Exception
                ' Any exception while handling one link abandons the rest of that link's rows, and
                ' the loop moves on to the next link. Rows already appended for that link stay in
                ' myContent.
            End Try
        Next

        myContent += "</tbody>"
        myContent += "</table></div>"
        myContent += "</BODY></HTML>"

        ' The whole report is written in one call, after every link has been processed.
        Me.WebBrowser1.Document.Write(myContent)
        Me.WebBrowser1.Refresh()
    End Sub
    Private Sub LevelNameToComeAfterCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles LevelNameToComeAfterCheckBox.CheckedChanged
        ' With DoneInitializing set to False, setting the twin checkbox below raises its
        ' CheckedChanged handler, but that handler returns at once. This stops the two handlers
        ' from calling each other back and forth and from refreshing the lists twice.
        If Me.DoneInitializing Then
            Me.DoneInitializing = False
            LevelNameToComeAfterCheckBox2.Checked = LevelNameToComeAfterCheckBox.Checked
            Me.DoneInitializing = True
            ' The refresh follows whichever link-list radio button is checked, so the list being
            ' shown is rebuilt with the new checkbox value.
            If LinkSheetListRadioButton.Checked Then
                RefreshSheetListFromModifiedTemplate()
            End If
            If LinkViewsListRadioButton.Checked Then
                RefreshViewListFromModifiedTemplate()
            End If

        End If
    End Sub


    ''' <summary>
    ''' This mirrors the handler above with the roles of the two checkboxes swapped. Both use the
    ''' same DoneInitializing guard.
    ''' </summary>
    Private Sub LevelNameToComeAfterCheckBox2_CheckedChanged(sender As Object, e As EventArgs) Handles LevelNameToComeAfterCheckBox2.CheckedChanged
        If Me.DoneInitializing Then
            Me.DoneInitializing = False
            LevelNameToComeAfterCheckBox.Checked = LevelNameToComeAfterCheckBox2.Checked
            Me.DoneInitializing = True
            If LinkSheetListRadioButton.Checked Then
                RefreshSheetListFromModifiedTemplate()
            End If
            If LinkViewsListRadioButton.Checked Then
                RefreshViewListFromModifiedTemplate()
            End If

        End If
    End Sub


    Private Sub DependentViewsSearchTextBox_TextChanged(sender As Object, e As EventArgs) Handles DependentViewsSearchTextBox.TextChanged
        ' Stopping and restarting the timer on every keystroke pushes the refresh back. The list
        ' is rebuilt only once the user pauses for the timer's interval.
        DependentSearchTimer.Stop()
        DependentSearchTimer.Start()

    End Sub

    Private Sub DependentSearchTimer_Tick(sender As Object, e As EventArgs) Handles DependentSearchTimer.Tick
        ' The timer is stopped first so the refresh runs once per pause instead of repeating every
        ' interval.
        DependentSearchTimer.Stop()
        RefreshProjectViewsLists(False)
        ' Focus is put back on the search box and the caret moved to the end, so the user can keep
        ' typing after the view lists are rebuilt.
        DependentViewsSearchTextBox.Focus()
        Try
            DependentViewsSearchTextBox.Select(DependentViewsSearchTextBox.Text.Length, 0)
        Catch ex As Exception
            Dim blah As String = ""
        End Try
        If DependentViewsSearchTextBox.Text <> "" Then
            ' The yellow background shows that a filter is active. Setting BackColor to Nothing,
            ' which is Color.Empty, returns the box to its default color when the text is cleared.
            DependentViewsSearchTextBox.BackColor = System.Drawing.Color.LightGoldenrodYellow
        Else
            DependentViewsSearchTextBox.BackColor = Nothing
        End If
    End Sub

    Private Sub ButtonListSheetRevisionClouds_Click(sender As Object, e As EventArgs) Handles ButtonListSheetRevisionClouds.Click
        ' Selected cells can come from any column. Each is mapped to its row, so several selected
        ' cells in one row yield that sheet only once.
        If Me.ManageSheetsDataGridView.SelectedCells.Count > 0 Then
            'Init Progress bar
            Me.GlobalListOfRevisionToReport.Clear()
            Dim TopLevelSheetList As New List(Of ElementId)
            For Each dgvCell As DataGridViewCell In Me.ManageSheetsDataGridView.SelectedCells
                Dim ThisSheetIdText As String = ""
                ' Column 0 holds the sheet's element id as text. Rows where it is empty are
                ' skipped.
                ThisSheetIdText = Me.ManageSheetsDataGridView.Rows(dgvCell.RowIndex).Cells(0).EditedFormattedValue
                If ThisSheetIdText = "" Then
                    Continue For
                End If

                Dim ThisSheetIdElementId As New ElementId(CInt(ThisSheetIdText))
                ' Skips sheets already added, for example when more than one cell in the same row
                ' is selected.
                If TopLevelSheetList.Contains(ThisSheetIdElementId) Then
                    Continue For
                End If
                Dim SelectionText As String = ""
                SelectionText = Me.ManageSheetsDataGridView.Rows(dgvCell.RowIndex).Cells(5).EditedFormattedValue
                ' A row is kept only when column 5 reads "true" in any letter case. Selected rows
                ' without that value are left out.
                If SelectionText.ToLower = "true" Then
                    TopLevelSheetList.Add(ThisSheetIdElementId)
                End If
            Next

            Me.ProgressBottomLabel.Text = "Gathering Revision Data.."
            ' The maximum equals the sheet count because the value goes up by one per sheet.
            Me.ProgressBarBottom.Maximum = TopLevelSheetList.Count
            Me.ProgressBottomLabel.Visible = True
            Me.ProgressBarBottom.Visible = True
            Me.ProgressBottomLabel.Refresh()
            Me.ProgressCancelButton.Visible = True

            'Fill progress bar
            Me.ProgressBarBottom.Value = 0
            For Each SelectedSheet As ElementId In TopLevelSheetList
                Me.ProgressBarBottom.Value += 1
                ' Every third sheet, the bar is repainted and DoEvents lets queued clicks run,
                ' such as one on ProgressCancelButton. With 7 sheets, this happens at values 3 and
                ' 6.
                If Me.ProgressBarBottom.Value Mod 3 = 0 Then
                    Me.ProgressBarBottom.Refresh()
                    System.Windows.Forms.Application.DoEvents()
                End If
                If Me.HasCancelled Then
                    MsgBox("User Cancelled.", vbApplicationModal, "User Cancelled")
                    Me.ProgressCancelButton.Visible = False
                    Exit For
                End If
                'Captures and logs base sheet revision data to Export Dataset
                Dim ReturnedSheet As ViewSheet = TryCast(MyDoc.GetElement(SelectedSheet), ViewSheet)
                If Not ReturnedSheet Is Nothing Then
                    If HasCancelled Then
                        Exit For
                    End If
                    ' The sheet itself is recorded first, with empty strings for the last two
                    ' arguments. Each placed view is then recorded under the same sheet name and
                    ' number.
                    AddToGlobalRevisionListFromView(ReturnedSheet, ReturnedSheet.Name, ReturnedSheet.SheetNumber, "", "")

                    ' GetAllViewports returns viewport element ids. Each is turned into its
                    ' Viewport, then into the View it shows, through ViewId.
                    Dim theSheetViewportSet As ICollection(Of ElementId) = ReturnedSheet.GetAllViewports
                    For Each ThisViewport As DB.ElementId In theSheetViewportSet
                        If HasCancelled Then
                            Exit For
                        End If
                        Dim RevSrcViewport As DB.Viewport = TryCast(MyDoc.GetElement(ThisViewport), DB.Viewport)
                        Dim RevSrcId As ElementId = RevSrcViewport.ViewId
                        Dim ReturnedView As DB.View = TryCast(MyDoc.GetElement(RevSrcId), DB.View)
                        If Not ReturnedView Is Nothing Then
                            'get the crop scope for vaiable just in case

                            Dim ThisCropScopeName As String = ""
                            ' Reads the viewport's VIEWPORT_DETAIL_NUMBER_VISIBILITY parameter as
                            ' a string. The value stays empty if the parameter is missing, and it
                            ' is passed as the fourth argument.
                            Dim ThisViewPortCropRegionShapeVis As Parameter = RevSrcViewport.Parameter(BuiltInParameter.VIEWPORT_DETAIL_NUMBER_VISIBILITY)


                            If Not ThisViewPortCropRegionShapeVis Is Nothing Then
                                ThisCropScopeName = ThisViewPortCropRegionShapeVis.AsString
                            End If
                            Dim ThisViewName As String = ""
                            ' The view's VIEW_NAME parameter supplies the fifth argument. It stays
                            ' empty if the parameter is missing.
                            Dim ThisViewNameParameter As Parameter = ReturnedView.Parameter(BuiltInParameter.VIEW_NAME)
                            If Not ThisViewNameParameter Is Nothing Then
                                ThisViewName = ThisViewNameParameter.AsString
                            End If

                            AddToGlobalRevisionListFromView(ReturnedView, ReturnedSheet.Name, ReturnedSheet.SheetNumber, ThisCropScopeName, ThisViewName)
                        End If
                    Next
                End If
            Next

            ' This runs whether the loop finished or was cancelled, so the report is shown for
            ' whatever was gathered. Resetting HasCancelled lets the next run start normally.
            Me.ProgressBottomLabel.Text = "Finishing..."
            Me.ProgressBarBottom.Value = 0
            Me.ProgressBottomLabel.Visible = False
            Me.ProgressBarBottom.Visible = False
            Me.HasCancelled = False
            Me.ProgressCancelButton.Visible = False
            DisplayRevisionReport()
        Else
            ' Shown when no cells are selected at all. No data is cleared and no report is shown.
            MsgBox("Select multiple sheets above first by click-and-drag, CTRL key, or SHIFT key.", vbApplicationModal, "No Sheets Selected")
        End If

    End Sub

End Class
