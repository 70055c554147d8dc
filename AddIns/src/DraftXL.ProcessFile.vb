Imports System.IO
Imports Autodesk.Revit.DB

Partial Public Class DraftXL
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The steps run in a fixed order. The history grid loads first. Then the domain presets and
    ''' hard-coded line style names are set, and the saved .ini values overwrite them. The final
    ''' copy into GlobalXLImportOptions must come last so the options match what the boxes end up
    ''' showing.
    ''' </summary>
    Private Sub RunStartupTasks()

        '------------------------------------------------------------------------------------
        'Read DraftXLFile.txt file to get table that shows previously imported 
        '   Excel Files as DataGrid table
        '------------------------------------------------------------------------------------

        Dim DraftXLFilePath As String = GetDraftXLFilePath()
        ' The grid is filled from the per-project history file, so earlier conversions can be
        ' reviewed and rerun.
        RefreshDataGridWithProjectFiles(DraftXLFilePath)

        ' For matching user domains, the numerator and denominator are preset to 7 and 64. A saved
        ' settings line loaded below replaces both.
        If (Environment.UserDomainName.ToUpper).Contains("GARNETRA") = True _
                    Or Environment.UserDomainName.ToUpper = "TT" Then
            FontSizeNumeratorBox.Text = 7
            FontDenominatorTextBox.Text = 64
        End If

        ' Each subcategory of the Lines category is a line style. All three combo boxes get the
        ' same full list.
        Dim LineStyleCategory As Category = MyDoc.Settings.Categories.Item(BuiltInCategory.OST_Lines)
        For Each _subcat As Category In LineStyleCategory.SubCategories
            ThickLineStyleComboBox.Items.Add(_subcat.Name)
            MediumLineStyleComboBox.Items.Add(_subcat.Name)
            ThinLineStyleComboBox.Items.Add(_subcat.Name)
        Next
        ' These are the starting choices, used unless the saved settings give fields 8, 9 or 12.
        ThickLineStyleComboBox.Text = "Wide Lines"
        MediumLineStyleComboBox.Text = "Medium Lines"
        ThinLineStyleComboBox.Text = "Thin Lines"

        Dim MyDocuments As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        Dim FilePath As String = MyDocuments & "\RFTools Files\"
        ' The settings file sits in a fixed subfolder of the user's Documents folder. If the file
        ' is missing, the boxes keep their designer and preset values.
        Dim RFSettingsPath As String = FilePath & "RFSettings.ini"

        If File.Exists(RFSettingsPath) = True Then
            Try
                Dim DraftXLSettings As String = ReadValueFromIni("DraftXLSettings", RFSettingsPath)
                ' An empty value is treated the same as no saved settings.
                If DraftXLSettings <> "" Then
                    ' Fields are read by fixed position, and StringSplitOptions.None keeps empty
                    ' fields so the positions never shift. The order is: 0 base font size, 1
                    ' numerator, 2 denominator, 3 units, 4 width scale, 5 height, 6 textbox width,
                    ' 7 view scale, 8 thin, 9 thick, 10 shading, 11 colors, 12 medium, 13
                    ' read-only.
                    Dim DraftXLSettingsArray() As String = DraftXLSettings.Split({vbTab}, StringSplitOptions.None)
                    ' Fields 0 to 10 must be present. With fewer, the out-of-range index goes to
                    ' the outer Catch, the error box appears, and any boxes already set keep their
                    ' new values.
                    ExcelFontSizeTextBox.Text = DraftXLSettingsArray(0)
                    FontSizeNumeratorBox.Text = DraftXLSettingsArray(1)
                    FontDenominatorTextBox.Text = DraftXLSettingsArray(2)
                    InchesVsMmComboBox.Text = DraftXLSettingsArray(3)
                    CellWidthScaleTextBox.Text = DraftXLSettingsArray(4)
                    CellHeightTextBox.Text = DraftXLSettingsArray(5)
                    TextBoxWidthTextBox.Text = DraftXLSettingsArray(6)
                    ViewScaleFactorTextBox.Text = DraftXLSettingsArray(7)
                    ThinLineStyleComboBox.Text = DraftXLSettingsArray(8)
                    ThickLineStyleComboBox.Text = DraftXLSettingsArray(9)
                    ' The text is converted to Boolean, so it must read "True" or "False".
                    ' Anything else fails and goes to the outer Catch.
                    UseExcelShadingCheckBox.Checked = DraftXLSettingsArray(10)
                    Try
                        ' Fields 11 to 13 each have their own Try, so a shorter settings line
                        ' still loads. A missing colors or read-only flag becomes False.
                        UseExcelColorsCheckBox.Checked = DraftXLSettingsArray(11)
                    Catch ex As Exception
                        UseExcelColorsCheckBox.Checked = False
                    End Try
                    Try
                        ' A blank or missing medium style leaves the "Medium Lines" default in
                        ' place.
                        If DraftXLSettingsArray(12) <> "" Then
                            MediumLineStyleComboBox.Text = DraftXLSettingsArray(12)
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        OpenFilesReadOnlyCheckBox.Checked = DraftXLSettingsArray(13)
                    Catch ex As Exception
                        OpenFilesReadOnlyCheckBox.Checked = False
                    End Try

                End If
            Catch ex As Exception
                MsgBox("Error reading default values from .ini", vbApplicationModal, "Error reading file")
            End Try
        End If


        ' This aligns the shared options with the boxes after every override above has been
        ' applied.
        SetGlobalXLImportOptionsFromBoxes()

    End Sub

    ''' <summary>
    ''' Box text is assigned straight to each option, so any conversion happens on assignment.
    ''' OpenFilesReadOnlyCheckBox is not copied here.
    ''' </summary>
    Private Sub SetGlobalXLImportOptionsFromBoxes()

        '----------------------------------------------------------
        '   This subroutine copies import settings from the various
        '   import settings boxes into the global import options
        '----------------------------------------------------------

        GlobalXLImportOptions.FontSize = ExcelFontSizeTextBox.Text
        GlobalXLImportOptions.FontSizeNumerator = FontSizeNumeratorBox.Text
        GlobalXLImportOptions.FontDenominator = FontDenominatorTextBox.Text
        GlobalXLImportOptions.InchesVsMm = InchesVsMmComboBox.Text
        GlobalXLImportOptions.CellWidthScale = CellWidthScaleTextBox.Text
        GlobalXLImportOptions.CellHeight = CellHeightTextBox.Text
        GlobalXLImportOptions.TextBoxWidth = TextBoxWidthTextBox.Text
        GlobalXLImportOptions.ViewScaleFactor = ViewScaleFactorTextBox.Text
        GlobalXLImportOptions.ThinLineStyle = ThinLineStyleComboBox.Text
        GlobalXLImportOptions.ThickLineStyle = ThickLineStyleComboBox.Text
        GlobalXLImportOptions.UseExcelShading = UseExcelShadingCheckBox.Checked
        GlobalXLImportOptions.UseExcelColors = UseExcelColorsCheckBox.Checked
        GlobalXLImportOptions.MediumLineStyle = MediumLineStyleComboBox.Text

    End Sub

    ''' <summary>
    ''' Each setting comes from the history record when that field is non-empty, and from the
    ''' matching form box otherwise. For example, a record with FontBaseSize "" and a font box
    ''' showing "10" gives FontSize "10", while a record holding "8" gives "8" whatever the box
    ''' shows.
    ''' </summary>
    Private Sub SetGlobalXLImportOptionsFromDXLFile(ByVal CurrentDraftXLProjectFile As DraftXLProjectFile)

        '----------------------------------------------------------
        '   This subroutine gets import settings from the
        '   current DraftXLProjectFile (if any)
        '----------------------------------------------------------

        If CurrentDraftXLProjectFile.FontBaseSize <> "" Then
            GlobalXLImportOptions.FontSize = CurrentDraftXLProjectFile.FontBaseSize
        Else
            GlobalXLImportOptions.FontSize = ExcelFontSizeTextBox.Text
        End If

        If CurrentDraftXLProjectFile.FontNumerator <> "" Then
            GlobalXLImportOptions.FontSizeNumerator = CurrentDraftXLProjectFile.FontNumerator
        Else
            GlobalXLImportOptions.FontSizeNumerator = FontSizeNumeratorBox.Text
        End If

        If CurrentDraftXLProjectFile.FontDenominator <> "" Then
            GlobalXLImportOptions.FontDenominator = CurrentDraftXLProjectFile.FontDenominator
        Else
            GlobalXLImportOptions.FontDenominator = FontDenominatorTextBox.Text
        End If

        If CurrentDraftXLProjectFile.FontUnits <> "" Then
            GlobalXLImportOptions.InchesVsMm = CurrentDraftXLProjectFile.FontUnits
        Else
            GlobalXLImportOptions.InchesVsMm = InchesVsMmComboBox.Text
        End If

        If CurrentDraftXLProjectFile.CellWidthScale <> "" Then
            GlobalXLImportOptions.CellWidthScale = CurrentDraftXLProjectFile.CellWidthScale
        Else
            GlobalXLImportOptions.CellWidthScale = CellWidthScaleTextBox.Text
        End If

        If CurrentDraftXLProjectFile.CellHeightScale <> "" Then
            GlobalXLImportOptions.CellHeight = CurrentDraftXLProjectFile.CellHeightScale
        Else
            GlobalXLImportOptions.CellHeight = CellHeightTextBox.Text
        End If

        If CurrentDraftXLProjectFile.TextboxWidthScale <> "" Then
            GlobalXLImportOptions.TextBoxWidth = CurrentDraftXLProjectFile.TextboxWidthScale
        Else
            GlobalXLImportOptions.TextBoxWidth = TextBoxWidthTextBox.Text
        End If

        If CurrentDraftXLProjectFile.ViewFactorScale <> "" Then
            GlobalXLImportOptions.ViewScaleFactor = CurrentDraftXLProjectFile.ViewFactorScale
        Else
            GlobalXLImportOptions.ViewScaleFactor = ViewScaleFactorTextBox.Text
        End If

        If CurrentDraftXLProjectFile.LineStyleThin <> "" Then
            GlobalXLImportOptions.ThinLineStyle = CurrentDraftXLProjectFile.LineStyleThin
        Else
            GlobalXLImportOptions.ThinLineStyle = ThinLineStyleComboBox.Text
        End If

        If CurrentDraftXLProjectFile.LineStyleThick <> "" Then
            GlobalXLImportOptions.ThickLineStyle = CurrentDraftXLProjectFile.LineStyleThick
        Else
            GlobalXLImportOptions.ThickLineStyle = ThickLineStyleComboBox.Text
        End If

        If CurrentDraftXLProjectFile.UseShading <> "" Then
            GlobalXLImportOptions.UseExcelShading = CurrentDraftXLProjectFile.UseShading
        Else
            GlobalXLImportOptions.UseExcelShading = UseExcelShadingCheckBox.Checked
        End If

        If CurrentDraftXLProjectFile.UseColors <> "" Then
            GlobalXLImportOptions.UseExcelColors = CurrentDraftXLProjectFile.UseColors
        Else
            GlobalXLImportOptions.UseExcelColors = UseExcelColorsCheckBox.Checked
        End If

        If CurrentDraftXLProjectFile.LineStyleMedium <> "" Then
            GlobalXLImportOptions.MediumLineStyle = CurrentDraftXLProjectFile.LineStyleMedium
        Else
            GlobalXLImportOptions.MediumLineStyle = MediumLineStyleComboBox.Text
        End If

    End Sub


    ''' <summary>
    ''' This handler checks that a file and at least one range are chosen, then finds the history
    ''' file's folder. For each selected range it builds a record, runs the drawing, and when a
    ''' folder exists it writes the record to history and reloads the grid. It ends with a closing
    ''' message.
    ''' </summary>
    Private Sub ProcessFileButton_Click(sender As Object, e As EventArgs) Handles ProcessFileButton.Click

        If ExcelFileNameTextBox.Text = "" Then
            MsgBox("Please select a file.", vbApplicationModal, "Select File")
            Exit Sub
        End If

        If ListBox1.SelectedItems.Count < 1 Then
            MsgBox("Please select a Range.", vbApplicationModal, "Select Range")
            Exit Sub
        End If

        ' The button is enabled only while the loop runs and is disabled again after it.
        CancelButton.Enabled = True

        '-----------------------------------------------------------
        '   Get path for central model
        '   If no central model, then path is empty and user is asked
        '   for location of CAD file
        '-----------------------------------------------------------

        Dim CentralModelPath As String
        ' CentralModelPath gets a value only for a workshared model that has a central path. It
        ' becomes the starting folder of the DXF save dialog.
        If MyDoc.IsWorkshared = True Then
            If Not (MyDoc.GetWorksharingCentralModelPath() Is Nothing) Then
                CentralModelPath = ModelPathUtils.ConvertModelPathToUserVisiblePath(MyDoc.GetWorksharingCentralModelPath())
            End If
        End If

        '--------------------------------------------------------------------------------
        '   Get the path of the DraftXLFilePath.txt file.  Used to look for the last
        '   back slash, which gives the folder of the file that records the 
        '   Process File Output Summary 
        '--------------------------------------------------------------------------------

        Dim DraftXLFilePath As String = GetDraftXLFilePath()

        ' This scans the path with 1-based Mid and keeps the position of the last "\" or "/".
        Dim LastPositionofBackslash As Integer
        Dim i As Integer
        For i = 1 To Len(DraftXLFilePath)
            If Mid(DraftXLFilePath, i, 1) = "\" Or Mid(DraftXLFilePath, i, 1) = "/" Then
                LastPositionofBackslash = i
            End If
        Next

        Dim DraftXLFolder As String = ""
        ' For example, "C:\Proj\DraftXL.txt" has its last backslash at position 8, giving the
        ' folder "C:\Proj\". A path with no slash, including an empty one, leaves the folder "",
        ' which turns off history saving below.
        If LastPositionofBackslash > 0 Then
            DraftXLFolder = Mid(DraftXLFilePath, 1, LastPositionofBackslash)
        End If

        ' Each selected list entry is handled on its own. Everything except the first character of
        ' an entry is used as the range text, so an entry "xTotals" gives "Totals".
        For Each item As String In ListBox1.SelectedItems

            Dim CurrentDraftXLProjectFile As DraftXLProjectFile
            CurrentDraftXLProjectFile = New DraftXLProjectFile

            '-----------------------------------------------------------
            '   Set Source
            '-----------------------------------------------------------
            CurrentDraftXLProjectFile.Source = ExcelFileNameTextBox.Text

            '-----------------------------------------------------------
            '   Set Range
            '-----------------------------------------------------------
            If NamedRangeRadioButton.Checked = True Then
                ' For a named range, the stored range is just the entry text without its first
                ' character.
                CurrentDraftXLProjectFile.Range = Strings.Right(item, Len(item) - 1)
            Else
                ' This check runs inside the loop. If it fails, Exit Sub stops at this range, and
                ' any ranges already handled keep their output and history lines.
                If TopLeftCellTextBox.Text = "" Or BottomRightCellTextbox.Text = "" Then
                    MsgBox("Please input a valid Range", vbApplicationModal, "Invalid Range")
                    Exit Sub
                End If
                ' For example, entry "xSheet1" with cells A1 and D20 gives the range
                ' "Sheet1_[A1:D20]".
                CurrentDraftXLProjectFile.Range = Strings.Right(item, Len(item) - 1) & "_[" & TopLeftCellTextBox.Text & ":" & BottomRightCellTextbox.Text & "]"
            End If

            '-----------------------------------------------------------
            '   Set RevitView.  Value is either the name typed by the
            '   user, which is applied to all ranges, or the default
            '   name of <file name>_<selected range>, so that if you
            '   choose multiple ranges, different views will be made
            '   for each selected range
            '-----------------------------------------------------------

            CurrentDraftXLProjectFile.RevitView = ""
            ' With view output on, there are three cases. The marker text gives each range its own
            ' "filename_range" name. Any other typed name is reused for every range. A blank box
            ' also gives "filename_range". With view output off, RevitView stays "".
            If SaveAsRevitViewCheckBox.Checked = True Then
                '-----------------------------------------------------------
                ' Output Excel Spreadsheet as Revit View is Checked
                '-----------------------------------------------------------
                If RevitViewNameTextBox.Text <> "" Then
                    '-----------------------------------------------------------
                    ' User has input a desired view name
                    '-----------------------------------------------------------
                    If RevitViewNameTextBox.Text = "<Default_Multiple_Ranges>" Then
                        '-----------------------------------------------------------
                        ' User has selected multiple ranges.  Each view gets the
                        ' default name (filename_range)
                        '-----------------------------------------------------------
                        Dim ExcelFileName_FileInfo As FileInfo = New FileInfo(ExcelFileNameTextBox.Text)
                        Dim ExcelFileName As String = ExcelFileName_FileInfo.Name
                        Dim StartingCharacterofExtension As Integer = ExcelFileName.LastIndexOfAny(".")
                        Dim MyExcelFileName As String = ExcelFileName.Substring(0, StartingCharacterofExtension)

                        If item IsNot Nothing Then
                            ' For example, "Budget.xlsx" with entry "xSheet1" gives the view name
                            ' "Budget_Sheet1".
                            CurrentDraftXLProjectFile.RevitView = MyExcelFileName & "_" & Strings.Right(item, Len(item) - 1)
                        Else
                        End If
                    Else
                        ' The typed name is applied unchanged to every selected range.
                        CurrentDraftXLProjectFile.RevitView = RevitViewNameTextBox.Text
                    End If
                Else
                    '----------------------------------------------------------------
                    '   Revit view name is blank, so user wants default filename to
                    '   be generated by DraftXL
                    '----------------------------------------------------------------
                    Dim ExcelFileName_FileInfo As FileInfo = New FileInfo(CurrentDraftXLProjectFile.Source)
                    Dim ExcelFileName As String = ExcelFileName_FileInfo.Name
                    Dim StartingCharacterofExtension As Integer = ExcelFileName.LastIndexOfAny(".")
                    Dim MyExcelFileName As String = ExcelFileName.Substring(0, StartingCharacterofExtension)
                    CurrentDraftXLProjectFile.RevitView = MyExcelFileName & "_" & Strings.Right(item, Len(item) - 1)

                End If
            End If

            '-----------------------------------------------------------
            '   Set CADFile
            '-----------------------------------------------------------
            CurrentDraftXLProjectFile.CADFile = ""
            ' With DXF output on and no typed path, a save dialog opens for each range, suggesting
            ' "<range>.dxf" and starting in the central model folder. Cancelling leaves CADFile
            ' "". A typed path is used for every selected range.
            If SaveAsDXFCheckBox.Checked = True Then
                If DXFFilePathTextBox.Text = "" Then
                    Dim FileLocation As SaveFileDialog = New SaveFileDialog
                    FileLocation.InitialDirectory = Path.GetDirectoryName(CentralModelPath)
                    If item IsNot Nothing Then
                        FileLocation.FileName = Strings.Right(item, Len(item) - 1) & ".dxf"
                    Else

                    End If
                    FileLocation.Title = "Select Location for CAD Output File ..."
                    FileLocation.Filter = "CAD DXF Files|*.dxf"
                    ' With the overwrite prompt off, choosing an existing file raises no question.
                    FileLocation.OverwritePrompt = False
                    Dim FileLocationDialouge As DialogResult = FileLocation.ShowDialog()
                    If FileLocationDialouge = DialogResult.OK Then
                        CurrentDraftXLProjectFile.CADFile = FileLocation.FileName
                    End If
                Else
                    CurrentDraftXLProjectFile.CADFile = DXFFilePathTextBox.Text
                End If
            End If

            '-----------------------------------------------------------
            '   Set Default Import Options from the Global Drop Boxes
            '   on the Form
            '-----------------------------------------------------------

            CurrentDraftXLProjectFile.FontBaseSize = ExcelFontSizeTextBox.Text
            CurrentDraftXLProjectFile.FontNumerator = FontSizeNumeratorBox.Text
            CurrentDraftXLProjectFile.FontDenominator = FontDenominatorTextBox.Text
            CurrentDraftXLProjectFile.FontUnits = InchesVsMmComboBox.Text
            CurrentDraftXLProjectFile.CellWidthScale = CellWidthScaleTextBox.Text
            CurrentDraftXLProjectFile.CellHeightScale = CellHeightTextBox.Text
            CurrentDraftXLProjectFile.TextboxWidthScale = TextBoxWidthTextBox.Text
            CurrentDraftXLProjectFile.ViewFactorScale = ViewScaleFactorTextBox.Text
            CurrentDraftXLProjectFile.LineStyleThin = ThinLineStyleComboBox.Text
            CurrentDraftXLProjectFile.LineStyleMedium = MediumLineStyleComboBox.Text
            CurrentDraftXLProjectFile.LineStyleThick = ThickLineStyleComboBox.Text
            CurrentDraftXLProjectFile.UseShading = UseExcelShadingCheckBox.Checked
            CurrentDraftXLProjectFile.UseColors = UseExcelColorsCheckBox.Checked

            ' The drawing runs before any history is written, so output is made even when no
            ' history folder is known.
            Call RunDrawingCommandsFromDXLFile(CurrentDraftXLProjectFile)

            If DraftXLFolder = "" Then
            Else
                ' The record is timestamped only when it is about to be saved.
                CurrentDraftXLProjectFile.DateUpdated = ConvertDateToConcatenatedString(Date.Now)

                '----------------------------------------------------------
                '   Eliminate User Profile Name By Substituting %UserProfile%
                '   if applicable
                '----------------------------------------------------------
                Dim UserProfile As String = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile)
                ' The profile prefix is swapped for a placeholder. For example,
                ' "C:\Users\name\Docs\x.xlsx" becomes "%UserProfile%\Docs\x.xlsx", so the stored
                ' path is not tied to one profile folder.
                If CurrentDraftXLProjectFile.Source.StartsWith(UserProfile) Then
                    CurrentDraftXLProjectFile.Source = CurrentDraftXLProjectFile.Source.Replace(UserProfile, "%UserProfile%")
                End If

                ' The 18 record fields are joined with tabs in grid-column order. Four empty
                ' fields and a final tab follow, so every line has the same field positions.
                Dim InputString As String = CurrentDraftXLProjectFile.Source & vbTab &
                              CurrentDraftXLProjectFile.Range & vbTab &
                              CurrentDraftXLProjectFile.RevitView & vbTab &
                              CurrentDraftXLProjectFile.CADFile & vbTab &
                              CurrentDraftXLProjectFile.DateUpdated & vbTab &
                              CurrentDraftXLProjectFile.FontBaseSize & vbTab &
                              CurrentDraftXLProjectFile.FontNumerator & vbTab &
                              CurrentDraftXLProjectFile.FontDenominator & vbTab &
                              CurrentDraftXLProjectFile.FontUnits & vbTab &
                              CurrentDraftXLProjectFile.CellWidthScale & vbTab &
                              CurrentDraftXLProjectFile.CellHeightScale & vbTab &
                              CurrentDraftXLProjectFile.TextboxWidthScale & vbTab &
                              CurrentDraftXLProjectFile.ViewFactorScale & vbTab &
                              CurrentDraftXLProjectFile.LineStyleThin & vbTab &
                              CurrentDraftXLProjectFile.LineStyleMedium & vbTab &
                              CurrentDraftXLProjectFile.LineStyleThick & vbTab &
                              CurrentDraftXLProjectFile.UseShading & vbTab &
                              CurrentDraftXLProjectFile.UseColors & vbTab &
                              "" & vbTab &
                              "" & vbTab &
                              "" & vbTab &
                              "" & vbTab

                ' The line is passed to AddOrReplaceLineInTextFile. The grid is then reloaded from
                ' the file, so the new entry appears at once.
                AddOrReplaceLineInTextFile(DraftXLFilePath, InputString)

                RefreshDataGridWithProjectFiles(DraftXLFilePath)
            End If

        Next item

        CancelButton.Enabled = False

        ' The closing text depends on whether history could be saved, which is known from the
        ' empty folder found earlier.
        If DraftXLFolder = "" Then
            ' The message is shown with Show rather than as a dialog, so the form stays usable
            ' while the message is open.
            Dim UpdateForNoFileMsg As New ModelessMessage("Finished." & vbCrLf & vbCrLf & "Note: History of converted files for this project cannot be saved until the project is saved." & vbCrLf & vbCrLf & "Note: This message can be ignored and will automatically close.", "Process Complete", 0.75, 3)
            UpdateForNoFileMsg.StartPosition = FormStartPosition.Manual
            Try
                ' The message is placed at the bottom-right corner of the working area of its
                ' screen. If that fails, the error is caught and the message keeps the location it
                ' already had.
                Dim WorkingArea As System.Drawing.Rectangle = Screen.GetWorkingArea(UpdateForNoFileMsg)
                UpdateForNoFileMsg.Location = New System.Drawing.Point(WorkingArea.Right - UpdateForNoFileMsg.Size.Width, WorkingArea.Bottom - UpdateForNoFileMsg.Size.Height)
            Catch ex As Exception
                Dim Dummy As String = ex.Message
            End Try
            UpdateForNoFileMsg.Show()
        Else
            ' Same placement and display as above, without the note about unsaved history.
            Dim UpdateMsg As New ModelessMessage("Finished." & vbCrLf & vbCrLf & "Note: This message can be ignored and will automatically close.", "Process Complete", 0.75, 3)
            UpdateMsg.StartPosition = FormStartPosition.Manual
            Try
                Dim WorkingArea As System.Drawing.Rectangle = Screen.GetWorkingArea(UpdateMsg)
                UpdateMsg.Location = New System.Drawing.Point(WorkingArea.Right - UpdateMsg.Size.Width, WorkingArea.Bottom - UpdateMsg.Size.Height)
            Catch ex As Exception
                Dim Dummy As String = ex.Message
            End Try
            UpdateMsg.Show()
        End If

    End Sub

    ''' <summary>
    ''' This joins the date parts with underscores and no zero padding. Month 3, minute 5 and second
    ''' 9 appear as "3", "5" and "9", so the string length varies.
    ''' </summary>
    Private Function ConvertDateToConcatenatedString(ByVal MyFileDate As Date) As String

        ' Each Integer part is converted to its plain decimal text on assignment.
        Dim YearString As String = MyFileDate.Year
        Dim MonthString As String = MyFileDate.Month
        Dim DayString As String = MyFileDate.Day
        Dim HourString As String = MyFileDate.Hour
        Dim MinuteString As String = MyFileDate.Minute
        Dim SecondString As String = MyFileDate.Second

        ConvertDateToConcatenatedString = YearString & "_" & MonthString & "_" & DayString & "_" & HourString & "_" & MinuteString & "_" & SecondString

    End Function

End Class
