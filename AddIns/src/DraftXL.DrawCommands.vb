Imports System.Collections.Generic
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System
Imports System.Math
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports System.IO
Imports System.Reflection
Imports System.DirectoryServices.AccountManagement
Imports System.Media
Imports System.Linq
Imports Autodesk.Revit.DB.Architecture
Imports System.CodeDom.Compiler

Partial Public Class DraftXL
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Turns a tab-delimited command file into Revit drafting content. GetDrawingCommandsFromTxt
    ''' parses each line into a DrawingCommand, and CreateDraftingViewFromDrawingCommands draws that
    ''' list into a view. It draws all MText entries first as text notes, then Rectangle entries as
    ''' cell borders with optional filled regions, and Line entries as detail lines. ProgressBar1
    ''' and ProgressLabel show progress, and the drawing loops pump messages with
    ''' Application.DoEvents so the form's HasCancelled flag can end a loop. Form-level
    ''' GlobalXLImportOptions controls scale, shading and colouring, while GotSmallLineError records
    ''' geometry Revit rejected; GetDraftXLProjectFilesFromTxt separately reads the list of linked
    ''' spreadsheet project files.
    ''' </summary>
    Public Function FindWindowByTitle(ByVal Title As String) As IntPtr
        For Each prog As Process In Process.GetProcesses
            ' Contains is case-sensitive and the first matching process found wins; Return Nothing
            ' gives IntPtr.Zero when no title matches.
            If prog.MainWindowTitle.Contains(Title) Then
                Return prog.MainWindowHandle
            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Draws every command into CurrentView and does nothing when it is Nothing. All lengths are
    ''' divided by 12 to give feet, Revit's internal length unit, so an input of 36 places a point
    ''' at 3.0. Revit accepts these element creations only inside an open transaction, so the caller
    ''' must start one before calling.
    ''' </summary>
    Private Sub CreateDraftingViewFromDrawingCommands(ByVal MyDrawingCommandsList As List(Of DrawingCommand), ByVal CurrentView As Autodesk.Revit.DB.View, ByVal MyDoc As Autodesk.Revit.DB.Document, ByVal MyUIDoc As Autodesk.Revit.UI.UIDocument)

        ' Reset so the flag reports only short-geometry rejections from this run; the Rectangle
        ' handler sets it instead of showing a dialog for each cell.
        GotSmallLineError = False

        If Not CurrentView Is Nothing Then
            Dim ViewScaleFactor As Double
            ' A missing or non-numeric scale option falls back to 1, while a value such as "48"
            ' sets the view scale to 48.
            Try
                ViewScaleFactor = CDbl(GlobalXLImportOptions.ViewScaleFactor)
            Catch ex As Exception
                ViewScaleFactor = 1.0
            End Try
            CurrentView.Scale = CInt(ViewScaleFactor)

            ' The maximum counts every command, but only MText, Rectangle and Line entries advance
            ' the bar, so other types leave it short of full.
            ProgressBar1.Maximum = MyDrawingCommandsList.Count
            ProgressLabel.Text = "Drafting in Revit view..." & CurrentView.Name
            Me.Refresh()

            Dim FillPattern As Autodesk.Revit.DB.FilledRegionType = Nothing
            ' Shading needs a filled region type before any cell is drawn; one whose name contains
            ' RF_Solid is reused so repeated imports do not keep creating new types.
            If GlobalXLImportOptions.UseExcelShading = True Then
                Dim FillPatternCollector As Autodesk.Revit.DB.FilteredElementCollector = New FilteredElementCollector(MyDoc).OfClass(GetType(FilledRegionType))
                Dim FillPatternColl As ICollection(Of Autodesk.Revit.DB.Element) = FillPatternCollector.ToElements
                Dim OtherFPE As Autodesk.Revit.DB.FilledRegionType
                For Each fpe As Autodesk.Revit.DB.FilledRegionType In FillPatternColl
                    If fpe.Name.Contains("RF_Solid") Then
                        FillPattern = fpe
                        Exit For
                    End If
                Next

                ' With no RF_Solid type, this loop stops at the first type whose name contains
                ' Solid, or leaves OtherFPE on the last type if none does. That type is then
                ' duplicated under the RF_Solid name so later runs find it.
                If FillPattern Is Nothing Then
                    For Each fpe As Autodesk.Revit.DB.FilledRegionType In FillPatternColl
                        OtherFPE = fpe
                        If fpe.Name.Contains("Solid") Then
                            Exit For
                        End If
                    Next
                    FillPattern = OtherFPE.Duplicate("RF_Solid")
                    ' The element with this fixed id is used only if it is a FillPatternElement;
                    ' its id is written to two parameters of the new type, and each Set is skipped
                    ' when the type lacks that parameter.
                    Dim MyPat As Autodesk.Revit.DB.Element = MyDoc.GetElement(New ElementId(20L))
                    If Not MyPat Is Nothing Then
                        Dim MyPat2 As Autodesk.Revit.DB.FillPatternElement = TryCast(MyPat, Autodesk.Revit.DB.FillPatternElement)
                        If Not MyPat2 Is Nothing Then
                            Dim MyFPParam As Autodesk.Revit.DB.Parameter = FillPattern.Parameter(CType(-1002115, BuiltInParameter))
                            If Not MyFPParam Is Nothing Then
                                MyFPParam.Set(MyPat2.Id)
                            End If
                            MyFPParam = FillPattern.Parameter(CType(-1002114, BuiltInParameter))
                            If Not MyFPParam Is Nothing Then
                                MyFPParam.Set(MyPat2.Id)
                            End If
                        End If
                    End If
                End If
            End If

            ProgressBar1.Value = 0
            ' First pass: only MText commands, so all text notes exist before any cell, fill or
            ' line is drawn.
            For Each MyC As DrawingCommand In MyDrawingCommandsList
                If MyC.TypeName = "MText" Then
                    ProgressBar1.Value += 1 'Increment the progress bar.
                    ' Repainting and pumping messages every 10 items keeps the form responsive and
                    ' lets a Cancel click set HasCancelled, without paying that cost on every
                    ' iteration.
                    If ProgressBar1.Value Mod 10 = 0 Then
                        ProgressBar1.Refresh()  'Refresh the progress bar.
                        Application.DoEvents()
                    End If

                    ' Checked after messages are pumped, so a cancel takes effect at the next text
                    ' command; Exit For leaves only this loop.
                    If HasCancelled = True Then
                        MsgBox("User Cancelled.", MsgBoxStyle.ApplicationModal, "User Cancelled")
                        Exit For
                    End If

                    ' Text fields: Input1-2 position, Input3 font size, Input4 box width, Input5
                    ' alignment, Input6 rotation, Input7 justification, Input8-11 font name and
                    ' style flags, Input12-15 scale factors and Input16 the colour code. Any
                    ' conversion failure lands in the catch below, which shows the message and
                    ' moves on to the next command.
                    Try
                        Dim x As Double = CDbl(MyC.Input1) / 12
                        Dim y As Double = CDbl(MyC.Input2) / 12
                        Dim MyFontSize As Double = CDbl(MyC.Input3)
                        Dim TextBoxWidth As Double = CDbl(MyC.Input4) / 12
                        Dim TextAlignment As Integer = CInt(MyC.Input5)
                        Dim Rotation As Double = CDbl(MyC.Input6)
                        Dim Justification As String = MyC.Input7
                        Dim FontName As String = MyC.Input8
                        Dim Bold As String = MyC.Input9
                        Dim Italic As String = MyC.Input10
                        Dim Underline As String = MyC.Input11
                        Dim CellWidthFactor As Double = CDbl(MyC.Input12)
                        Dim CellHeightFactor As Double = CDbl(MyC.Input13)
                        Dim TextBoxWidthFactor As Double = CDbl(MyC.Input14)
                        Dim ViewFactor As Double = CDbl(MyC.Input15)
                        Dim ExcelColorCode As String = MyC.Input16

                        ' The text type id is looked up from size, font name and the three style
                        ' flags before drawing, and is passed to DrawTextOnView.
                        Dim TextTypeID As ElementId = GetOrSetTextTypeID(MyFontSize, FontName, Bold, Italic, Underline, MyDoc)

                        Dim TN As Autodesk.Revit.DB.TextNote = DrawTextOnView(New XYZ(x, y, 0), TextBoxWidth, CStr(TextAlignment), Rotation, Justification, CurrentView, MyDoc, TextTypeID, CellWidthFactor, CellHeightFactor, TextBoxWidthFactor, ViewFactor)
                        ' When no note comes back, no override is applied.
                        If Not TN Is Nothing Then
                            Dim MyOverrides As New Autodesk.Revit.DB.OverrideGraphicSettings

                            If GlobalXLImportOptions.UseExcelColors = True Then
                                Try
                                    ' The colour code packs three bytes: the low byte becomes R,
                                    ' the next G and the third B. For 65535, R0 = 65535 And 255 =
                                    ' 255, G0 = 65280 \ 256 = 255 and B0 = 0 \ 65536 = 0.
                                    Dim lng As Long = CInt(ExcelColorCode)
                                    Dim cMult As Long = 255
                                    Dim cMult2 As Long = 65280
                                    Dim cMult3 As Long = 16711680
                                    Dim bShift As Long = 256
                                    Dim rShift As Integer = 65536
                                    Dim R0 As String = CStr(lng And cMult)
                                    Dim G0 As String = CStr((lng And cMult2) \ bShift)
                                    Dim B0 As String = CStr((lng And cMult3) \ rShift)

                                    Dim myColor As New Autodesk.Revit.DB.Color(Byte.Parse(R0), Byte.Parse(G0), Byte.Parse(B0))


                                    MyOverrides.SetProjectionLineColor(myColor)


                                Catch ex As Exception
                                    ' A code that does not convert leaves the override with no
                                    ' colour set, and that empty override is still applied below.
                                    Dim tmp As String = ""
                                End Try
                            End If

                            ' The override is set in the target view whether or not colouring
                            ' is enabled.
                            CurrentView.SetElementOverrides(TN.Id, MyOverrides)
                        End If

                    Catch ex As Exception
                        Autodesk.Revit.UI.TaskDialog.Show("Text Error", ex.Message)
                    End Try
                End If
            Next

            Dim myCollector As Autodesk.Revit.DB.FilteredElementCollector = New FilteredElementCollector(MyDoc)
            ' Looks up the graphics style named <Invisible lines>; fill boundaries use it so their
            ' edges do not show over the cell borders. If none is found, style is Nothing and the
            ' default boundary style stays.
            Dim styleList As IEnumerable(Of ElementId) = myCollector.WhereElementIsNotElementType().OfType(Of GraphicsStyle)().Select(Function(e) CType(e, Element)).Where(Function(e) e.Name = "<Invisible lines>").Select(Function(e) e.Id)
            Dim style As ElementId = styleList.FirstOrDefault

            ' Second pass: Rectangle and Line commands, drawn after all text notes, with repaint
            ' and message pumping every 20 items.
            For Each MyC As DrawingCommand In MyDrawingCommandsList
                If MyC.TypeName = "Rectangle" Then
                    ProgressBar1.Value += 1 'Increment the progress bar.
                    If ProgressBar1.Value Mod 20 = 0 Then
                        ProgressBar1.Refresh()  'Refresh the progress bar.
                        Application.DoEvents()
                    End If

                    If HasCancelled = True Then
                        MsgBox("User Cancelled.", MsgBoxStyle.ApplicationModal, "User Cancelled")
                        Exit For
                    End If

                    ' Rectangle fields: Input1-2 corner, Input3-4 height and width, Input5 fill
                    ' colour, Input7-10 border flags for top, right, bottom and left, and Input11
                    ' the shading flag; Input6 is not read.
                    Try
                        Dim x As Double = CDbl(MyC.Input1) / 12
                        Dim y As Double = CDbl(MyC.Input2) / 12
                        Dim w As Double = CDbl(MyC.Input3) / 12
                        Dim h As Double = CDbl(MyC.Input4) / 12
                        Dim fillColor As String = MyC.Input5
                        Dim top As Integer = CInt(MyC.Input7)
                        Dim right As Integer = CInt(MyC.Input8)
                        Dim bottom As Integer = CInt(MyC.Input9)
                        Dim left As Integer = CInt(MyC.Input10)
                        DrawCellOnView(x, y, w, h, top, right, bottom, left, CurrentView, MyDoc)
                        If GlobalXLImportOptions.UseExcelShading = True Then
                            ' The comparison is exact and case-sensitive, so only the string True
                            ' adds a fill.
                            If MyC.Input11 = "True" Then
                                Dim tmpCurveLoops As New List(Of CurveLoop)
                                ' pts has five entries, indices 0 to 4, with the last equal to the
                                ' first, so the four bound lines appended below form the closed
                                ' loop FilledRegion.Create needs.
                                Dim pts(4) As XYZ
                                pts(0) = New XYZ(x, y, 0)
                                pts(1) = New XYZ(x + h, y, 0)
                                pts(2) = New XYZ(x + h, y - w, 0)
                                pts(3) = New XYZ(x, y - w, 0)
                                pts(4) = New XYZ(x, y, 0)
                                Dim MyLoop As New CurveLoop
                                For i As Integer = 0 To 3
                                    Dim ln As Line = Line.CreateBound(pts(i), pts(i + 1))
                                    MyLoop.Append(ln)
                                Next
                                tmpCurveLoops.Add(MyLoop)
                                Dim mySect As ElementId = CurrentView.Id
                                ' FillPattern was chosen or created before the loops, and the
                                ' region is placed in the target view.
                                Dim MyFill As FilledRegion = FilledRegion.Create(MyDoc, FillPattern.Id, mySect, tmpCurveLoops)
                                If Not style Is Nothing Then
                                    MyFill.SetLineStyleId(style)
                                End If
                                Dim MyOverrides As New Autodesk.Revit.DB.OverrideGraphicSettings
                                ' With colours on, the fill's foreground pattern takes the cell
                                ' colour, decoded as for text; with colours off, the fill is shown
                                ' half-tone instead.
                                If GlobalXLImportOptions.UseExcelColors = True Then
                                    Try
                                        Dim lng As Long = CInt(fillColor)
                                        Dim cMult As Long = 255
                                        Dim cMult2 As Long = 65280
                                        Dim cMult3 As Long = 16711680
                                        Dim bShift As Long = 256
                                        Dim rShift As Integer = 65536
                                        Dim R0 As String = CStr(lng And cMult)
                                        Dim G0 As String = CStr((lng And cMult2) \ bShift)
                                        Dim B0 As String = CStr((lng And cMult3) \ rShift)

                                        Dim myColor As New Autodesk.Revit.DB.Color(Byte.Parse(R0), Byte.Parse(G0), Byte.Parse(B0))


                                        MyOverrides.SetSurfaceForegroundPatternColor(myColor)


                                    Catch ex As Exception
                                        ' A colour code that cannot be decoded leaves the fill
                                        ' with no colour override.
                                        Dim tmp As String = ""
                                    End Try
                                Else
                                    MyOverrides.SetHalftone(True)
                                End If
                                CurrentView.SetElementOverrides(MyFill.Id, MyOverrides)
                                ' Sending the fill to the back keeps cell borders, lines and text
                                ' in the view drawn on top of it.
                                Autodesk.Revit.DB.DetailElementOrderUtils.SendToBack(MyDoc, CurrentView, MyFill.Id)
                            End If
                        End If
                    Catch ex As Exception
                        ' Geometry Revit rejects as too small only sets GotSmallLineError, so a
                        ' sheet with many such cells raises no dialog for each one; any other
                        ' error is shown and the next command continues.
                        If ex.Message.Contains("too small") Then
                            GotSmallLineError = True
                        Else
                            Autodesk.Revit.UI.TaskDialog.Show("Cell Error", ex.Message)
                        End If
                    End Try
                ElseIf MyC.TypeName = "Line" Then
                    ProgressBar1.Value += 1 'Increment the progress bar.
                    If ProgressBar1.Value Mod 20 = 0 Then
                        ProgressBar1.Refresh()  'Refresh the progress bar.
                        Application.DoEvents()
                    End If
                    If HasCancelled = True Then
                        MsgBox("User Cancelled.", MsgBoxStyle.ApplicationModal, "User Cancelled")
                        Exit For
                    End If
                    Try
                    ' Line fields: Input1-4 are the two end points and Input7 the line type.
                    Dim x1 As Double = CDbl(MyC.Input1) / 12
                    Dim y1 As Double = CDbl(MyC.Input2) / 12
                    Dim x2 As Double = CDbl(MyC.Input3) / 12
                    Dim y2 As Double = CDbl(MyC.Input4) / 12
                    Dim lType As Integer = CInt(MyC.Input7)
                    ' Types 1 to 3 map to the Normal, Medium and Thick styles passed to
                    ' DrawLineOnView; any other value except 4 draws nothing.
                    If lType = 1 Then
                        DrawLineOnView(New XYZ(x1, y1, 0), New XYZ(x2, y2, 0), "Normal", CurrentView, MyDoc)
                    ElseIf lType = 2 Then
                        DrawLineOnView(New XYZ(x1, y1, 0), New XYZ(x2, y2, 0), "Medium", CurrentView, MyDoc)
                    ElseIf lType = 3 Then
                        DrawLineOnView(New XYZ(x1, y1, 0), New XYZ(x2, y2, 0), "Thick", CurrentView, MyDoc)
                    ElseIf lType = 4 Then
                        Dim tmp As Double = 0.001
                        If Not x1 = x2 Then
                            DrawLineOnView(New XYZ(x1, y1 + tmp, 0), New XYZ(x2, y2 + tmp, 0), "Normal", CurrentView, MyDoc)
                            DrawLineOnView(New XYZ(x1, y1 - tmp, 0), New XYZ(x2, y2 - tmp, 0), "Normal", CurrentView, MyDoc)

                        Else
                            DrawLineOnView(New XYZ(x1 + tmp, y1, 0), New XYZ(x2 + tmp, y2, 0), "Normal", CurrentView, MyDoc)

                            DrawLineOnView(New XYZ(x1 - tmp, y1, 0), New XYZ(x2 - tmp, y2, 0), "Normal", CurrentView, MyDoc)

                        End If


                    End If
                    Catch ex As Exception
                        If ex.Message.Contains("too small") Then
                            GotSmallLineError = True
                        Else
                            Autodesk.Revit.UI.TaskDialog.Show("Line Error", ex.Message)
                        End If
                    End Try
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Parses one DrawingCommand per non-blank line of tab-separated fields. A missing file shows a
    ''' dialog and returns Nothing, so callers must check for it; otherwise a list is returned,
    ''' empty if no line parses.
    ''' </summary>
    Private Function GetDrawingCommandsFromTxt(ByVal MyFileName As String) As List(Of DrawingCommand)
        Dim MyErrorList As New List(Of String)
        Dim MyDrawingList As New List(Of DrawingCommand)
        If Not File.Exists(MyFileName) Then
            Autodesk.Revit.UI.TaskDialog.Show("Missing File", "Unable to find file: " & MyFileName)
            Return Nothing
        Else
            Dim MyStringList As New List(Of String)
            Dim ArrStr As Array = File.ReadAllLines(MyFileName)
            Dim List1 As List(Of String) = New List(Of String)(CType(ArrStr, [String]()))
            MyStringList.AddRange(List1)
            Try
                For i As Integer = 0 To MyStringList.Count - 1
                    Try
                        If MyStringList(i).Trim = "" Then Continue For
                        ' Each line needs at least 16 fields, the type name and Input1-15. A
                        ' shorter line throws on the array index and is reported with its 1-based
                        ' line number, blank lines included, then skipped; a 17th field, when
                        ' present, is read as Input16, and further fields are ignored.
                        Dim MyArray As String() = MyStringList(i).Split({"" & ControlChars.Tab}, StringSplitOptions.None)
                        Dim MyD As DrawingCommand
                        MyD.TypeName = MyArray(0)
                        MyD.Input1 = MyArray(1)
                        MyD.Input2 = MyArray(2)
                        MyD.Input3 = MyArray(3)
                        MyD.Input4 = MyArray(4)
                        MyD.Input5 = MyArray(5)
                        MyD.Input6 = MyArray(6)
                        MyD.Input7 = MyArray(7)
                        MyD.Input8 = MyArray(8)
                        MyD.Input9 = MyArray(9)
                        MyD.Input10 = MyArray(10)
                        MyD.Input11 = MyArray(11)
                        MyD.Input12 = MyArray(12)
                        MyD.Input13 = MyArray(13)
                        MyD.Input14 = MyArray(14)
                        MyD.Input15 = MyArray(15)
                        If MyArray.Length > 16 Then MyD.Input16 = MyArray(16)
                        MyDrawingList.Add(MyD)
                    Catch ex As Exception
                        Autodesk.Revit.UI.TaskDialog.Show("Read Error", "Error reading line " & CStr(i + 1) & " of file: " & MyFileName & " .  This line will be skipped." & vbCrLf & vbCrLf & _
                                                      "Contents of entry with error: " & MyStringList(i) & vbCrLf & vbCrLf & _
                                                      ex.Message)
                    End Try
                Next
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.ApplicationModal, "Read Error")
            End Try
            Return MyDrawingList
        End If
    End Function
    ''' <summary>
    ''' Reads the list of linked spreadsheet project files, one tab-separated entry per non-blank
    ''' line. Unlike the command reader, a missing file returns Nothing without any message.
    ''' </summary>
    Private Function GetDraftXLProjectFilesFromTxt(ByVal MyFileName As String) As List(Of DraftXLProjectFile)
        Dim MyDraftXLProjectFilesList As New List(Of DraftXLProjectFile)
        If Not File.Exists(MyFileName) Then
            Return Nothing

        Else
            Dim MyStringList As New List(Of String)
            Dim ArrStr As Array = File.ReadAllLines(MyFileName)
            Dim List1 As List(Of String) = New List(Of String)(CType(ArrStr, [String]()))
            MyStringList.AddRange(List1)
            Try
                For i As Integer = 0 To MyStringList.Count - 1
                    Try
                        If MyStringList(i).Trim = "" Then Continue For
                        ' Fields 1 to 4 are required: a line with fewer throws outside the
                        ' per-field handlers and is reported and skipped. Fields 5 to 18 are
                        ' optional, and each missing one becomes an empty string.
                        Dim MyArray As String() = MyStringList(i).Split({"" & ControlChars.Tab}, StringSplitOptions.None)
                        Dim MyFile As DraftXLProjectFile

                        'Field 1
                        MyFile.Source = MyArray(0)
                        ' Only when the user's domain name is TT in any case, and the source path
                        ' contains data1 in any case, is the path converted by FileRoutines.
                        If System.Environment.UserDomainName.ToUpper = "TT" Then
                            If MyFile.Source.ToLower.Contains("data1") Then
                                MyFile.Source = FileRoutines.ConvertNetworkProjectPathToGarnetraDFSPath(MyFile.Source)
                            End If

                        End If

                        'Field 2
                        MyFile.Range = MyArray(1)

                        'Field 3
                        MyFile.RevitView = MyArray(2)

                        'Field 4
                        MyFile.CADFile = MyArray(3)

                        'Field 5
                        Try
                            ' Each optional field has its own Try, so a short line still keeps
                            ' every field it does have.
                            MyFile.DateUpdated = MyArray(4)
                        Catch ex As Exception
                            MyFile.DateUpdated = ""

                        End Try

                        'Field 6
                        Try
                            MyFile.FontBaseSize = MyArray(5)
                        Catch ex As Exception
                            MyFile.FontBaseSize = ""

                        End Try

                        'Field 7
                        Try
                            MyFile.FontNumerator = MyArray(6)
                        Catch ex As Exception
                            MyFile.FontNumerator = ""

                        End Try

                        'Field 8
                        Try
                            MyFile.FontDenominator = MyArray(7)
                        Catch ex As Exception
                            MyFile.FontDenominator = ""

                        End Try

                        'Field 9
                        Try
                            MyFile.FontUnits = MyArray(8)
                        Catch ex As Exception
                            MyFile.FontUnits = ""

                        End Try

                        'Field 10
                        Try
                            MyFile.CellWidthScale = MyArray(9)
                        Catch ex As Exception
                            MyFile.CellWidthScale = ""

                        End Try

                        'Field 11
                        Try
                            MyFile.CellHeightScale = MyArray(10)
                        Catch ex As Exception
                            MyFile.CellHeightScale = ""

                        End Try

                        'Field 12
                        Try
                            MyFile.TextboxWidthScale = MyArray(11)
                        Catch ex As Exception
                            MyFile.TextboxWidthScale = ""

                        End Try

                        'Field 13
                        Try
                            MyFile.ViewFactorScale = MyArray(12)
                        Catch ex As Exception
                            MyFile.ViewFactorScale = ""

                        End Try

                        'Field 14
                        Try
                            MyFile.LineStyleThin = MyArray(13)
                        Catch ex As Exception
                            MyFile.LineStyleThin = ""

                        End Try

                        'Field 15
                        Try
                            MyFile.LineStyleMedium = MyArray(14)
                        Catch ex As Exception
                            MyFile.LineStyleMedium = ""

                        End Try

                        'Field 16
                        Try
                            MyFile.LineStyleThick = MyArray(15)
                        Catch ex As Exception
                            MyFile.LineStyleThick = ""

                        End Try

                        'Field 17
                        Try
                            MyFile.UseShading = MyArray(16)
                        Catch ex As Exception
                            MyFile.UseShading = ""

                        End Try

                        'Field 18
                        Try
                            MyFile.UseColors = MyArray(17)
                        Catch ex As Exception
                            MyFile.UseColors = ""

                        End Try


                        MyDraftXLProjectFilesList.Add(MyFile)
                    Catch ex As Exception
                        Autodesk.Revit.UI.TaskDialog.Show("Read Error", "Error reading line " & CStr(i + 1) & " of file: " & MyFileName & " .  This line will be skipped." & vbCrLf & vbCrLf & _
                                                      "Contents of entry with error: " & MyStringList(i) & vbCrLf & vbCrLf & _
                                                      ex.Message)
                    End Try
                Next
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.ApplicationModal, "Read Error")
            End Try
            Return MyDraftXLProjectFilesList
        End If
    End Function
End Class
