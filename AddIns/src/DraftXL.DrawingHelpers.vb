Imports System.IO
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Plumbing
Imports AD = Autodesk.Revit.DB
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.UI
Imports System.DirectoryServices.AccountManagement
Imports System.Net

Partial Public Class DraftXL
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Keeps the history file as tab-separated records keyed by their first four fields. A record
    ''' with the same four fields is overwritten in place; otherwise the new record is added at the
    ''' end, and the whole file is rewritten as UTF-16.
    ''' </summary>
    Private Sub AddOrReplaceLineInTextFile(MyFileName As String, LineToWrite As String)
        Dim fileReader As String()
        Dim lstAlllines As New List(Of String)()
        If File.Exists(MyFileName) Then
            fileReader = File.ReadAllLines(MyFileName)

            Dim lstFilelst As New List(Of String)(fileReader)
            lstAlllines.AddRange(lstFilelst)

            Try
                Dim i As Integer
                Dim LineWasReplaced As Boolean = False
                For i = 0 To lstAlllines.Count - 1
                    Try
                        ' Blank lines are skipped so they cannot fail on the field indexing below,
                        ' and they are written back unchanged.
                        If lstAlllines.Item(i).Trim = "" Then Continue For
                        Dim LineToWriteArray() As String = lstAlllines.Item(i).Split(ControlChars.Tab)
                        Dim LineToCheckArray() As String = LineToWrite.Split(ControlChars.Tab)
                        ' A line or LineToWrite with fewer than four tab fields makes this
                        ' indexing throw. The Catch then reports that line and moves on, so one
                        ' malformed record does not stop the search.
                        If LineToWriteArray(0) = LineToCheckArray(0) And LineToWriteArray(1) = LineToCheckArray(1) And LineToWriteArray(2) = LineToCheckArray(2) And LineToWriteArray(3) = LineToCheckArray(3) Then
                            lstAlllines.Item(i) = LineToWrite
                            LineWasReplaced = True
                            ' Only the first matching record is replaced; any later duplicates
                            ' stay in the file.
                            Exit For
                        End If
                    Catch ex As Exception
                        TaskDialog.Show("Read Error", "Error reading line " & CStr(i + 1) & " of file: " & MyFileName & " .  This line will be skipped." & vbCrLf & vbCrLf & "Contents of entry with error: " & lstAlllines.Item(i) & vbCrLf & vbCrLf & ex.Message)
                    End Try
                Next

                ' Inserting at Count appends the new record after every existing line.
                If Not LineWasReplaced Then lstAlllines.Insert(lstAlllines.Count, LineToWrite)
                fileReader = lstAlllines.ToArray()

                Try
                    File.WriteAllLines(MyFileName, fileReader, System.Text.Encoding.Unicode)
                Catch ex As Exception
                    Dim BackupFilePath As String
                    Try
                        ' The fallback is the local history path. The equality test stops the
                        ' recursive call from retrying the same path forever when the local file
                        ' is the one that failed.
                        BackupFilePath = GetLocalDraftXLFilePath()
                        If Not (BackupFilePath = MyFileName) Then
                            AddOrReplaceLineInTextFile(BackupFilePath, LineToWrite)
                        End If
                    Catch ex2 As Exception

                    End Try
                    MsgBox("Unable to Write History File for this Project to " & MyFileName & ".  Folder may be read-only." & vbCrLf & vbCrLf & "Making backup history file: " & BackupFilePath, MsgBoxStyle.OkOnly, "Unable to Write History File")
                End Try
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.OkOnly, "Read Error")
            End Try
        Else
            ' With no file yet, the new file holds just this one record.
            lstAlllines.Add(LineToWrite)
            fileReader = lstAlllines.ToArray()

            Try
                File.WriteAllLines(MyFileName, fileReader, System.Text.Encoding.Unicode)
            Catch ex As Exception
                Dim BackupFilePath As String
                Try
                    BackupFilePath = GetLocalDraftXLFilePath()
                    If Not (BackupFilePath = MyFileName) Then
                        AddOrReplaceLineInTextFile(BackupFilePath, LineToWrite)
                    End If
                Catch ex2 As Exception

                End Try
                MsgBox("Unable to Write History File for this Project to " & MyFileName & ".  Folder may be read-only." & vbCrLf & vbCrLf & "Making backup history file: " & BackupFilePath, MsgBoxStyle.OkOnly, "Unable to Write History File")
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Deletes the first record whose first four tab-separated fields match LineToWrite, then
    ''' rewrites the file as UTF-16. If the file does not exist, nothing happens and no file is
    ''' created.
    ''' </summary>
    Private Sub RemoveLineInTextFile(MyFileName As String, LineToWrite As String)
        Dim fileReader As String()
        Dim lstAlllines As New List(Of String)()
        If File.Exists(MyFileName) Then
            fileReader = File.ReadAllLines(MyFileName)
            Dim lstFilelst As New List(Of String)(fileReader)
            lstAlllines.AddRange(lstFilelst)

            Try
                Dim i As Integer
                For i = 0 To lstAlllines.Count - 1
                    Try
                        If lstAlllines.Item(i).Trim = "" Then Continue For
                        Dim LineToWriteArray() As String = lstAlllines.Item(i).Split(ControlChars.Tab)
                        Dim LineToCheckArray() As String = LineToWrite.Split(ControlChars.Tab)
                        ' As in AddOrReplaceLineInTextFile, lines with fewer than four fields
                        ' throw here and are silently skipped.
                        If LineToWriteArray(0) = LineToCheckArray(0) And LineToWriteArray(1) = LineToCheckArray(1) And LineToWriteArray(2) = LineToCheckArray(2) And LineToWriteArray(3) = LineToCheckArray(3) Then
                            lstAlllines.Remove(lstAlllines.Item(i))
                            Exit For
                        End If
                    Catch ex As Exception

                    End Try
                Next

                fileReader = lstAlllines.ToArray()

                ' The file is rewritten even when no record matched, which leaves its content
                ' unchanged.
                File.WriteAllLines(MyFileName, fileReader, System.Text.Encoding.Unicode)
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.OkOnly, "Write Error")
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Returns the id of the text type named exactly "Imported_ArialNarrow" (case-sensitive). If it
    ''' is not found first, it is created by duplicating a type and setting its size, font and
    ''' background. Changing parameters needs an open Revit transaction.
    ''' </summary>
    Private Function GetDefaultTextTypeID(MyDoc As Autodesk.Revit.DB.Document) As Autodesk.Revit.DB.ElementId
        Dim collector As New Autodesk.Revit.DB.FilteredElementCollector(MyDoc)
        Dim texttypes As ICollection(Of ElementId) = collector.OfClass(GetType(Autodesk.Revit.DB.TextNoteType)).ToElementIds()
        For Each id As Autodesk.Revit.DB.ElementId In texttypes
            Dim texttype As Autodesk.Revit.DB.TextNoteType
            texttype = TryCast(MyDoc.GetElement(id), Autodesk.Revit.DB.TextNoteType)
            If texttype.Name = "Imported_ArialNarrow" Then
                Return texttype.Id
            End If
            ' Duplication starts from the first type in the collector that is not the wanted one.
            ' If Duplicate or a parameter Set throws, the error is swallowed and the loop tries
            ' the next type.
            Try

                Dim newtexttype As Element = texttype.Duplicate("Imported_ArialNarrow")
                'Set the parameters and size.
                Dim typ As TextNoteType = TryCast(newtexttype, TextNoteType)
                If Not typ Is Nothing Then
                    'SET SIZE (Type Parameter TEXT_SIZE)
                    typ.get_Parameter(BuiltInParameter.TEXT_SIZE).Set(0.009114583333333334)
                    'SET FONT (Type Parameter TEXT_FONT)
                    typ.get_Parameter(BuiltInParameter.TEXT_FONT).Set("Arial Narrow")
                    'SET Background (Type Parameter "Background")
                    typ.get_Parameter(BuiltInParameter.TEXT_BACKGROUND).Set(1)
                    ' If the loop ends without a match or a successful duplicate, the function
                    ' falls through and returns Nothing.
                    Return typ.Id
                End If
            Catch ex As Exception

            End Try
        Next
    End Function
    ''' <summary>
    ''' Builds a descriptive type name from size, unit, font and style flags, returns an existing
    ''' text type with that name (case-insensitive), and otherwise duplicates one and configures it.
    ''' The style flags are compared with the string "True", so any other text counts as off.
    ''' </summary>
    Private Function GetOrSetTextTypeID(Size As Double, IsBold As String, IsItalic As String, IsUnderline As String, FontName As String, MyDoc As Autodesk.Revit.DB.Document) As Autodesk.Revit.DB.ElementId
        Dim TextSizeText As String = ""
        Dim TypeName As String
        If InchesVsMmComboBox.Text = "mm" Then
            TextSizeText = "mm"
            ' mm example: Size 2.5, FontName "Arial", IsBold "True" gives "Imported_2.5mm
            ' Arial(Bold)".
            TypeName = "Imported_" & Math.Round(Size, 2).ToString & TextSizeText & " " & FontName
        Else
            TextSizeText = ChrW(34)
            ' Inch example: Size 0.125 with GetFraction gives "Imported_1/8" Arial" (the quote
            ' character is part of the name).
            TypeName = "Imported_" & GetFraction(Size) & TextSizeText & " " & FontName
        End If
        If IsBold = "True" Then TypeName = TypeName & "(Bold)"
        If IsItalic = "True" Then TypeName = TypeName & "(Italic)"
        If IsUnderline = "True" Then TypeName = TypeName & "(Underline)"

        ' Revit stores lengths in feet. 2.5 mm becomes 2.5 / 25.4 / 12 ≈ 0.0082 ft, and 0.125 in
        ' becomes 0.125 / 12 ≈ 0.0104 ft. The name above was built before this conversion, so it
        ' keeps the user's unit.
        If InchesVsMmComboBox.Text = "mm" Then
            Size = (Size / 25.4) / 12
        Else
            Size = (Size) / 12
        End If

        Dim collector As New Autodesk.Revit.DB.FilteredElementCollector(MyDoc)
        Dim texttypes As ICollection(Of ElementId) = collector.OfClass(GetType(Autodesk.Revit.DB.TextNoteType)).ToElementIds()
        For Each id As Autodesk.Revit.DB.ElementId In texttypes
            Dim texttype As Autodesk.Revit.DB.TextNoteType
            texttype = TryCast(MyDoc.GetElement(id), Autodesk.Revit.DB.TextNoteType)
            ' The case-insensitive match lets a type the user renamed only in letter case still be
            ' reused instead of duplicated.
            If texttype.Name.ToLower = TypeName.ToLower Then
                Return texttype.Id
            End If
        Next

        ' Only the first type in the collector is ever duplicated. Any exception ends the loop at
        ' once, and the function then returns Nothing.
        For Each id As Autodesk.Revit.DB.ElementId In texttypes
            Dim texttype As Autodesk.Revit.DB.TextNoteType
            texttype = TryCast(MyDoc.GetElement(id), Autodesk.Revit.DB.TextNoteType)
            Try
                Dim newtexttype As Element = texttype.Duplicate(TypeName)
                'Set the parameters and size.
                Dim typ As TextNoteType = TryCast(newtexttype, TextNoteType)
                If Not typ Is Nothing Then
                    'Set width factor
                    typ.get_Parameter(BuiltInParameter.TEXT_WIDTH_SCALE).Set(0)
                    'Set line weight to 1
                    typ.get_Parameter(BuiltInParameter.TEXT_STYLE_LINE_WEIGHT).Set(1.0)
                    'SET LINE SPACE
                    typ.get_Parameter(BuiltInParameter.TEXT_LINE_SPACING).Set(0.00666666666667)
                    'SET FONT (Type Parameter TEXT_FONT)
                    typ.get_Parameter(BuiltInParameter.TEXT_FONT).Set(FontName)
                    'SET SIZE (Type Parameter TEXT_SIZE)
                    typ.get_Parameter(BuiltInParameter.TEXT_SIZE).Set(Size)
                    'SET Background (Type Parameter "Background")
                    typ.get_Parameter(BuiltInParameter.TEXT_BACKGROUND).Set(1)
                    ' Each style flag is written explicitly as 1 or 0 so the new type does not
                    ' inherit bold, italic or underline from the type it was copied from.
                    If IsBold = "True" Then
                        typ.get_Parameter(BuiltInParameter.TEXT_STYLE_BOLD).Set(1)
                    Else
                        typ.get_Parameter(BuiltInParameter.TEXT_STYLE_BOLD).Set(0)
                    End If
                    If IsItalic = "True" Then
                        typ.get_Parameter(BuiltInParameter.TEXT_STYLE_ITALIC).Set(1)
                    Else
                        typ.get_Parameter(BuiltInParameter.TEXT_STYLE_ITALIC).Set(0)
                    End If
                    If IsUnderline = "True" Then
                        typ.get_Parameter(BuiltInParameter.TEXT_STYLE_UNDERLINE).Set(1)
                    Else
                        typ.get_Parameter(BuiltInParameter.TEXT_STYLE_UNDERLINE).Set(0)
                    End If
                    Return typ.Id
                End If
            Catch ex As Exception
                Dim Dropme As String = ""
                Exit For
            End Try
        Next
    End Function
    ''' <summary>
    ''' Turns the decimal part of d into a reduced fraction string using Euclid's greatest common
    ''' divisor. Example: 0.125 gives "125", which becomes 125/1000; the divisor is 125, so the
    ''' result is "1/8".
    ''' </summary>
    Public Function GetFraction(d As Double) As String
        Try
            ' Rounding to 8 places keeps Decimals short enough that 10^length and the numerator
            ' fit in an Integer.
            d = Math.Round(d, 8)
            ' A whole number such as 2 has no "." in its text, so indexing (1) throws and the
            ' Catch returns "2".
            Dim Decimals As String = d.ToString.Split("."c)(1)
            Dim denominator As Integer = CInt(1 * Math.Pow(10, Decimals.Length))
            Dim numerator As Integer = CInt(Decimals)
            Dim intA As Integer = numerator
            Dim intB As Integer = denominator
            Dim intC As Integer = 0
            ' After the loop, intA holds the greatest common divisor of numerator and denominator,
            ' which both are divided by.
            Do While intB <> 0
                intC = intA Mod intB
                intA = intB
                intB = intC
            Loop
            Dim WholeNumberString As String = d.ToString.Split("."c)(0)

            Return If(WholeNumberString = "0", "", WholeNumberString & " ") & CStr(numerator / intA) & "/" & CStr(denominator / intA)
        Catch ex As Exception
            Return Math.Round(d, 3).ToString
        End Try

    End Function
    ''' <summary>
    ''' Creates one straight detail line in CurrentView and gives it a shared line style chosen by
    ''' LineWeight. "Thick" and "Medium" pick those styles, and any other value, such as "Normal"
    ''' from DrawCellOnView, picks the thin style.
    ''' </summary>
    Private Sub DrawLineOnView(StartPoint As XYZ, EndPoint As XYZ, LineWeight As String, CurrentView As View, MyDoc As Document)
        ' Create the line. 
        Try
            Dim Line As Line = Line.CreateBound(StartPoint, EndPoint)
            Dim newCurve As DetailCurve = MyDoc.Create.NewDetailCurve(CurrentView, Line)
            ' Give the line the LineStyle. 
            Dim myCurve As CurveElement = TryCast(newCurve, CurveElement)
            Dim lp As GraphicsStyle
            If LineWeight = "Thick" Then
                lp = GlobalThickLineStyle
            ElseIf LineWeight = "Medium" Then
                lp = GlobalMediumLineStyle
            Else
                lp = GlobalThinLineStyle
            End If
            myCurve.LineStyle = lp
        Catch ex As Exception
            ' Revit rejects curves shorter than its minimum length. Those failures only set
            ' GotSmallLineError instead of showing a dialog for every tiny cell edge; any other
            ' error is shown at once.
            If ex.Message.Contains("too small") Then
                GotSmallLineError = True
            Else
                TaskDialog.Show("Line Error", ex.Message)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Finds or creates the "Imported_ThickLine" subcategory of Lines with projection weight 6.
    ''' GetOrCreateThickLineStyle creates the same name with weight 4, so whichever runs first in a
    ''' project sets the weight, and the other reuses that subcategory.
    ''' </summary>
    Private Function GetOrCreateThickestLineStyle(MyDoc As Document) As GraphicsStyle
        Dim lsCat2 As Category = MyDoc.Settings.Categories.Item(BuiltInCategory.OST_Lines)
        For Each c As Category In lsCat2.SubCategories
            If c.Name = "Imported_ThickLine" Then
                Return c.GetGraphicsStyle(GraphicsStyleType.Projection)
            End If
        Next
        Dim newSubcat As Category = MyDoc.Settings.Categories.NewSubcategory(lsCat2, "Imported_ThickLine")
        newSubcat.SetLineWeight(6, GraphicsStyleType.Projection)
        Return newSubcat.GetGraphicsStyle(GraphicsStyleType.Projection)

    End Function

    ''' <summary>
    ''' Prefers the user's chosen thick style or an existing Imported_ThickLine, whichever comes
    ''' first in subcategory order. Otherwise it creates Imported_ThickLine with projection weight
    ''' 4. Creating a subcategory needs an open transaction.
    ''' </summary>
    Private Function GetOrCreateThickLineStyle(MyDoc As Document) As GraphicsStyle
        Dim lsCat2 As Category = MyDoc.Settings.Categories.Item(BuiltInCategory.OST_Lines)
        For Each c As Category In lsCat2.SubCategories
            If c.Name = GlobalXLImportOptions.ThickLineStyle Or c.Name = "Imported_ThickLine" Then
                Return c.GetGraphicsStyle(GraphicsStyleType.Projection)
            End If
        Next
        Dim newSubcat As Category = MyDoc.Settings.Categories.NewSubcategory(lsCat2, "Imported_ThickLine")
        newSubcat.SetLineWeight(4, GraphicsStyleType.Projection)
        Return newSubcat.GetGraphicsStyle(GraphicsStyleType.Projection)

    End Function
    ''' <summary>
    ''' Same lookup for the medium style: the user's choice or Imported_MediumLine, otherwise a new
    ''' one with weight 3.
    ''' </summary>
    Private Function GetOrCreateNormalLineStyle(MyDoc As Document) As GraphicsStyle
        Dim lsCat2 As Category = MyDoc.Settings.Categories.Item(BuiltInCategory.OST_Lines)
        For Each c As Category In lsCat2.SubCategories
            If c.Name = GlobalXLImportOptions.MediumLineStyle Or c.Name = "Imported_MediumLine" Then
                Return c.GetGraphicsStyle(GraphicsStyleType.Projection)
            End If
        Next
        Dim newSubcat As Category = MyDoc.Settings.Categories.NewSubcategory(lsCat2, "Imported_MediumLine")
        newSubcat.SetLineWeight(3, GraphicsStyleType.Projection)
        Return newSubcat.GetGraphicsStyle(GraphicsStyleType.Projection)

    End Function
    ''' <summary>
    ''' Same lookup for the thin style: the user's choice or Imported_ThinLine, otherwise a new one
    ''' with weight 2.
    ''' </summary>
    Private Function GetOrCreateThinLineStyle(MyDoc As Document) As GraphicsStyle
        Dim lsCat2 As Category = MyDoc.Settings.Categories.Item(BuiltInCategory.OST_Lines)
        For Each c As Category In lsCat2.SubCategories
            If c.Name = GlobalXLImportOptions.ThinLineStyle Or c.Name = "Imported_ThinLine" Then
                Return c.GetGraphicsStyle(GraphicsStyleType.Projection)
            End If
        Next
        Dim newSubcat As Category = MyDoc.Settings.Categories.NewSubcategory(lsCat2, "Imported_ThinLine")
        newSubcat.SetLineWeight(2, GraphicsStyleType.Projection)
        Return newSubcat.GetGraphicsStyle(GraphicsStyleType.Projection)

    End Function

    ''' <summary>
    ''' Draws the borders of one table cell, with (X, Y) at its top-left corner and Y going down by
    ''' Height. Each border code selects a line type: 1 thin, 2 medium, 3 thick, 4 double thin; any
    ''' other value draws nothing on that side.
    ''' </summary>
    Private Sub DrawCellOnView(X As Double, Y As Double, Height As Double, Length As Double, TopBorder As Integer, BottomBorder As Integer, LeftBorder As Integer, RightBorder As Integer, CurrentView As View, MyDoc As Document)
        'Top Left is X, Y
        If TopBorder = 1 Then DrawLineOnView(New XYZ(X, Y, 0), New XYZ(X + Length, Y, 0), "Normal", CurrentView, MyDoc)
        If RightBorder = 1 Then DrawLineOnView(New XYZ(X + Length, Y, 0), New XYZ(X + Length, Y - Height, 0), "Normal", CurrentView, MyDoc)
        If BottomBorder = 1 Then DrawLineOnView(New XYZ(X + Length, Y - Height, 0), New XYZ(X, Y - Height, 0), "Normal", CurrentView, MyDoc)
        If LeftBorder = 1 Then DrawLineOnView(New XYZ(X, Y - Height, 0), New XYZ(X, Y, 0), "Normal", CurrentView, MyDoc)

        If TopBorder = 2 Then DrawLineOnView(New XYZ(X, Y, 0), New XYZ(X + Length, Y, 0), "Medium", CurrentView, MyDoc)
        If RightBorder = 2 Then DrawLineOnView(New XYZ(X + Length, Y, 0), New XYZ(X + Length, Y - Height, 0), "Medium", CurrentView, MyDoc)
        If BottomBorder = 2 Then DrawLineOnView(New XYZ(X + Length, Y - Height, 0), New XYZ(X, Y - Height, 0), "Medium", CurrentView, MyDoc)
        If LeftBorder = 2 Then DrawLineOnView(New XYZ(X, Y - Height, 0), New XYZ(X, Y, 0), "Medium", CurrentView, MyDoc)

        If TopBorder = 3 Then DrawLineOnView(New XYZ(X, Y, 0), New XYZ(X + Length, Y, 0), "Thick", CurrentView, MyDoc)
        If RightBorder = 3 Then DrawLineOnView(New XYZ(X + Length, Y, 0), New XYZ(X + Length, Y - Height, 0), "Thick", CurrentView, MyDoc)
        If BottomBorder = 3 Then DrawLineOnView(New XYZ(X + Length, Y - Height, 0), New XYZ(X, Y - Height, 0), "Thick", CurrentView, MyDoc)
        If LeftBorder = 3 Then DrawLineOnView(New XYZ(X, Y - Height, 0), New XYZ(X, Y, 0), "Thick", CurrentView, MyDoc)

        ' A double border is two thin lines at ±Offset from the edge. For a top border at Y = 0
        ' they fall at y = 0.001 and y = -0.001, which is 0.002 ft apart.
        Dim Offset As Double = 0.001 '"Fudge" Factor to make Double and Triple Lines Work.
        If TopBorder = 4 Then
            DrawLineOnView(New XYZ(X, Y + Offset, 0), New XYZ(X + Length, Y + Offset, 0), "Normal", CurrentView, MyDoc)
            DrawLineOnView(New XYZ(X, Y - Offset, 0), New XYZ(X + Length, Y - Offset, 0), "Normal", CurrentView, MyDoc)
        End If
        If RightBorder = 4 Then
            DrawLineOnView(New XYZ(X + Length + Offset, Y, 0), New XYZ(X + Length + Offset, Y - Height, 0), "Normal", CurrentView, MyDoc)
            DrawLineOnView(New XYZ(X + Length - Offset, Y, 0), New XYZ(X + Length - Offset, Y - Height, 0), "Normal", CurrentView, MyDoc)
        End If
        If BottomBorder = 4 Then
            DrawLineOnView(New XYZ(X + Length, Y - Height + Offset, 0), New XYZ(X, Y - Height + Offset, 0), "Normal", CurrentView, MyDoc)
            DrawLineOnView(New XYZ(X + Length, Y - Height - Offset, 0), New XYZ(X, Y - Height - Offset, 0), "Normal", CurrentView, MyDoc)
        End If
        If LeftBorder = 4 Then
            DrawLineOnView(New XYZ(X + Offset, Y - Height, 0), New XYZ(X + Offset, Y, 0), "Normal", CurrentView, MyDoc)
            DrawLineOnView(New XYZ(X - Offset, Y - Height, 0), New XYZ(X - Offset, Y, 0), "Normal", CurrentView, MyDoc)
        End If
    End Sub

    ''' <summary>
    ''' Builds an arc from its two ends and a third point on it, and adds it as a detail curve. No
    ''' LineStyle is assigned, unlike the lines from DrawLineOnView.
    ''' </summary>
    Private Sub DrawArcOnView(StartPoint As XYZ, EndPoint As XYZ, MidPoint As XYZ, CurrentView As View, MyDoc As Document)
        Dim ArcCurve As Arc = Arc.Create(StartPoint, EndPoint, MidPoint)
        Dim newCurve As DetailCurve = MyDoc.Create.NewDetailCurve(CurrentView, ArcCurve)
    End Sub

    Private Sub DrawCircleOnView(Center As XYZ, Radius As Double, CurrentView As View, MyDoc As Document)
        ' A full 0 to 2π sweep in the view's XY plane makes a closed circle. Radius is in Revit's
        ' internal feet.
        Dim Circle As Arc = Arc.Create(Center, Radius, 0, 2 * Math.PI, XYZ.BasisX, XYZ.BasisY)
        Dim newCurve As DetailCurve = MyDoc.Create.NewDetailCurve(CurrentView, Circle)
    End Sub

End Class
