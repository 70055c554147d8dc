Option Strict Off
Imports System.IO
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel

Partial Public Class DraftXL
    Inherits System.Windows.Forms.Form

    Public Sub InitializeExcel(strXlsFile As String, visible As Boolean, windowState As Integer, Optional openReadOnly As Boolean = False)

        ' Returns before any Excel work when the path is blank or missing, so the Excel fields
        ' keep whatever they held before and callers must test mExcelApplication before using
        ' them.
        If String.IsNullOrWhiteSpace(strXlsFile) OrElse Not System.IO.File.Exists(strXlsFile) Then
            MsgBox("Could not locate file: " & strXlsFile, MsgBoxStyle.ApplicationModal, "Missing File")
            Return
        End If

        ' Threading / Revit hygiene
        If Not System.Threading.Thread.CurrentThread.GetApartmentState() = System.Threading.ApartmentState.STA Then
            Dim str As String
            str = "Warning: Excel automation is being called from a multi-thread process which could cause instabilities in Revit."
            MsgBox(str, MsgBoxStyle.ApplicationModal, "Multi-Thread Warning")
        End If

        ' Track existing excel processes (best-effort; emergency shutdown uses the ID list)
        Try
            ' The list is rebuilt on every call, so it holds the IDs of Excel processes that
            ' existed just before this call, before any new instance is created below.
            ExcelProcessIDsOnStartup = New List(Of Integer)
            Dim excelProcs = System.Diagnostics.Process.GetProcessesByName("Excel")
            For Each procExcel As System.Diagnostics.Process In excelProcs
                ExcelProcessIDsOnStartup.Add(procExcel.Id)
            Next
        Catch ex As Exception
            Dim tmpStr As String = ex.Message
        End Try

        ' Connection order is: reuse an Excel that already has this exact workbook open, otherwise
        ' start a new instance; only the new-instance path sets weOwnExcel.
        Try
            ' Prefer existing Excel instance that already has the workbook open
            mExcelApplication = FileRoutines.ExcelHelper.GetExcelApplicationForOpenWorkbook(strXlsFile)

            If mExcelApplication Is Nothing Then
                ' Made through its ProgId by CreateObject (Type.GetTypeFromProgID has no COM to ask under Mono).
                mExcelApplication = CreateObject("Excel.Application")
                If mExcelApplication Is Nothing Then
                    ' The thrown code is the same one handled by the class-not-registered case in
                    ' the catch block below, so a missing ProgID reaches the user as the "Excel
                    ' Not Installed" message.
                    Throw New COMException("Excel is not installed or may need to use the Office Online Repair in Control Panel to correct the Windows Registry.", &H80040154)
                End If
                weOwnExcel = True
            End If

            ' These application settings are applied before the workbook is opened so that the
            ' Open call does not stop on alert or link-update prompts; SafeSet is used because the
            ' application is late bound.
            FileRoutines.ExcelHelper.SafeSet(mExcelApplication, "DisplayAlerts", False)
            FileRoutines.ExcelHelper.SafeSet(mExcelApplication, "AskToUpdateLinks", False)
            FileRoutines.ExcelHelper.SafeSet(mExcelApplication, "AutomationSecurity", 3)

            ' If already open, reuse; else open
            mExcelWorkbook = FileRoutines.ExcelHelper.TryFindOpenWorkbook(mExcelApplication, strXlsFile)
            ' Opening happens only when the workbook is not already loaded in this Excel;
            ' openReadOnly is passed as the third positional argument of Workbooks.Open, which
            ' Excel treats as ReadOnly.
            If mExcelWorkbook Is Nothing Then
                Dim workbooks = mExcelApplication.Workbooks
                Try
                    mExcelWorkbook = workbooks.GetType().InvokeMember("Open", System.Reflection.BindingFlags.InvokeMethod, Nothing, workbooks, New Object() {strXlsFile, 1, openReadOnly})
                Finally
                    ' The Workbooks collection reference is released in a Finally so it is freed
                    ' even when Open throws; only the workbook itself is kept in a field.
                    FileRoutines.ExcelHelper.FinalReleaseCom(workbooks)
                End Try
            End If

            ' Visibility, screen updating and window state are set after the workbook is open;
            ' ScreenUpdating stays off until ReleaseExcel or RefreshExcelFile turns it back on.
            FileRoutines.ExcelHelper.SafeSet(mExcelApplication, "Visible", visible)
            FileRoutines.ExcelHelper.SafeSet(mExcelApplication, "ScreenUpdating", False)
            FileRoutines.ExcelHelper.SafeSet(mExcelApplication, "WindowState", windowState)

            'Its up t the caller to Activate Excel & sheet in case visible and sheet is changed.
            Dim worksheets = FileRoutines.ExcelHelper.InvokePropGet(mExcelWorkbook, "Worksheets", Nothing)

            ' Worksheets.Item(1) is the first sheet because Excel collections are 1-based; a
            ' failure here leaves mExcelWorksheet unset but does not abort initialization.
            Try
                ' Caches a good ballpark ActiveSheet
                mExcelWorksheet = FileRoutines.ExcelHelper.InvokePropGet(worksheets, "Item", New Object() {1})
            Catch
            Finally
                FileRoutines.ExcelHelper.FinalReleaseCom(worksheets)
            End Try

        Catch ex As COMException
            ' Each known HRESULT gets its own repair hint, and any other COM error falls through
            ' to the generic message.
            Select Case ex.HResult
                Case &H8002801D
                    MsgBox("Excel type library is not registered on this computer." & vbCrLf & "Try: Office Online Repair in windows control panel to correct the Windows Registry.", MsgBoxStyle.ApplicationModal, "Excel Not Registered")
                Case &H80040154
                    MsgBox("Excel is not correctly installed or registered (class not registered)." & vbCrLf & "Try: Office Online Repair in windows control panel to correct the Windows Registry.", MsgBoxStyle.ApplicationModal, "Excel Not Installed")
                Case &H8002802B
                    MsgBox("Excel automation element not found (32 vs 64 bit version mismatch or corrupted registration)." & vbCrLf & "Try: Office Online Repair in windows control panel to correct the Windows Registry.", MsgBoxStyle.ApplicationModal, "Excel Automation Error")
                Case Else
                    MsgBox("Unable to initialize Microsoft Excel." & vbCrLf & vbCrLf & "Error: " & ex.Message, MsgBoxStyle.ApplicationModal, "Excel Not Communicating")
            End Select
            ' Both failure paths release whatever was created so far, leaving the application,
            ' workbook and worksheet fields set to Nothing for the caller to test.
            ReleaseExcel()
        Catch ex As Exception
            MsgBox("Unable to initialize Microsoft Excel." & vbCrLf & vbCrLf & "Error: " & ex.Message, MsgBoxStyle.ApplicationModal, "Excel Not Communicating")
            ReleaseExcel()
        End Try
    End Sub

    ' ReleaseExcel — deterministic COM release to shut Excel down cleanly
    Public Sub ReleaseExcel(Optional closeWorkbook As Boolean = False)
        ' Release order is sheet, then workbook, then application, so child COM references are
        ' freed before the objects that own them.
        Try
            If Not mExcelApplication Is Nothing Then
                ' ScreenUpdating is turned back on first because InitializeExcel leaves it off,
                ' and an Excel that stays running would otherwise not repaint.
                FileRoutines.ExcelHelper.SafeSet(mExcelApplication, "ScreenUpdating", True)
            End If

            If Not mExcelWorksheet Is Nothing Then
                FileRoutines.ExcelHelper.FinalReleaseCom(mExcelWorksheet)
                mExcelWorksheet = Nothing
            End If

            If Not mExcelWorkbook Is Nothing Then
                Try
                    ' With the default closeWorkbook of False the workbook is left open in Excel
                    ' and only our reference is released; when True, Close is called with False so
                    ' unsaved changes are discarded.
                    If closeWorkbook Then mExcelWorkbook.GetType().InvokeMember("Close", System.Reflection.BindingFlags.InvokeMethod, Nothing, mExcelWorkbook, New Object() {False})
                Finally
                    FileRoutines.ExcelHelper.FinalReleaseCom(mExcelWorkbook)
                    mExcelWorkbook = Nothing
                End Try
            End If

            If Not mExcelApplication Is Nothing Then
                Try
                    If weOwnExcel Then
                    End If
                Finally
                    ' The application reference is released and weOwnExcel cleared whether or not
                    ' this instance was started here, so a following InitializeExcel starts from a
                    ' clean state.
                    FileRoutines.ExcelHelper.FinalReleaseCom(mExcelApplication)
                    mExcelApplication = Nothing
                    weOwnExcel = False
                End Try
            End If
        Finally
            ' Two collect-and-finalize passes run so that COM wrappers still reachable only
            ' through finalizers are released, letting an Excel with no other clients exit.
            System.GC.Collect()
            System.GC.WaitForPendingFinalizers()
            System.GC.Collect()
            System.GC.WaitForPendingFinalizers()
        End Try
    End Sub

    Private Sub SpecifyRangeRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' CheckedChanged fires on both radio buttons when the choice switches, so reacting only to the
    ''' one that became checked rebuilds the list once per switch.
    ''' </summary>
    Private Sub SpecifyRangeRadioButton_CheckedChanged_1(sender As Object, e As System.EventArgs) Handles SpecifyRangeRadioButton.CheckedChanged
        If Not ExcelFileNameTextBox.Text = "" Then 'seems to speed things up a little.
            If SpecifyRangeRadioButton.Checked = True Then
                RefreshRadioVisibilityOptions()
            End If
        End If
    End Sub

    Private Sub NamedRangeRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NamedRangeRadioButton.CheckedChanged
        If Not ExcelFileNameTextBox.Text = "" Then 'seems to speed things up a little.
            If NamedRangeRadioButton.Checked = True Then
                RefreshRadioVisibilityOptions()
            End If
        End If
    End Sub

    Private Sub RefreshExcelFile()
        ' DoneInitializing keeps designer-driven events during form load from launching Excel
        ' before the form is ready.
        If Not DoneInitializing Then
            Exit Sub
        End If
        ' Both lists are cleared before anything else, so a missing file or an Excel failure
        ' leaves empty lists rather than names from the previous workbook.
        ListOfExcelNamedRanges.Clear()
        ListOfExcelSheets.Clear()
        Try
            If System.IO.File.Exists(ExcelFileNameTextBox.Text) Then
                Dim fName As String = ExcelFileNameTextBox.Text
                Dim fi As New FileInfo(fName)
                Dim AlreadyOpen As Boolean = False
                Try
                    ' The lock test is taken before Excel is touched, so a locked file is read as
                    ' already open by someone; if the check throws, the file is treated as not
                    ' open.
                    AlreadyOpen = IsFileLocked(fi)
                Catch ex As Exception
                End Try
                ' Excel is started visible but minimized; the ReadOnly checkbox is forwarded so
                ' the user's choice controls how the workbook is opened.
                InitializeExcel(fName, True, xlMinimized, CheckBoxOpenReadOnly.Checked)
                If Not mExcelApplication Is Nothing Then

                    Try
                        mExcelApplication.WindowState = Microsoft.Office.Interop.Excel.XlWindowState.xlMinimized
                    Catch ex As Exception

                    End Try

                    Dim ExcelName As Object
                    ' Every entry gets a leading bullet, so anything later read from ListBox1
                    ' carries that prefix; hidden names are listed only when
                    ' ShowNonVisRangesCheckBox is ticked.
                    For Each ExcelName In mExcelWorkbook.Names
                        If ShowNonVisRangesCheckBox.Checked = True Then
                            ListOfExcelNamedRanges.Add("●" & ExcelName.Name)
                        Else
                            If ExcelName.Visible = True Then
                                ListOfExcelNamedRanges.Add("●" & ExcelName.Name)
                            End If
                        End If
                    Next
                    Try
                        Marshal.ReleaseComObject(ExcelName)
                    Catch ex As Exception
                    End Try
                    Dim ExcelSheet As Object
                    ' Worksheets are listed for the sheet mode, which
                    ' RefreshRadioVisibilityOptions shows instead of the named ranges.
                    For Each ExcelSheet In mExcelWorkbook.Worksheets
                        ListOfExcelSheets.Add("●" & ExcelSheet.Name)
                    Next
                    Try
                        Marshal.ReleaseComObject(ExcelSheet)
                    Catch ex As Exception
                    End Try
                    mExcelApplication.ScreenUpdating = True

                    Dim ExWindow As Object
                    ' All workbook windows are made visible so that a workbook left open in Excel
                    ' can be seen by the user.
                    For Each ExWindow In mExcelWorkbook.Windows
                        ExWindow.Visible = True
                    Next
                    Try
                        Marshal.ReleaseComObject(ExWindow)
                    Catch ex As Exception
                    End Try
                    ' A workbook that was not open before is closed without saving, while one
                    ' already open elsewhere only has our references released so the user's
                    ' session is kept.
                    If AlreadyOpen = False Then
                        CloseExcelWithoutSave()
                    Else
                        ReleaseExcel()
                    End If
                End If
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.ApplicationModal, "Error")
        End Try
        ' The list box is rebuilt even after an error, so it always reflects the current, possibly
        ' empty, lists.
        RefreshRadioVisibilityOptions()
    End Sub

    Private Sub RefreshRadioVisibilityOptions()
        If Not DoneInitializing Then
            Exit Sub
        End If
        Try
            ' The search box and its label appear only in named-range mode; sheet names are never
            ' filtered.
            TextBoxSearch.Visible = NamedRangeRadioButton.Checked
            LabelSearch.Visible = TextBoxSearch.Visible
            ListBox1.Items.Clear()
            If NamedRangeRadioButton.Checked = True Then
                ' The list box is widened to 270 for named ranges and narrowed to 120 for sheets.
                ListBox1.SetBounds(ListBox1.Location.X, ListBox1.Location.Y, 270, ListBox1.Height)
                ShowNonVisRangesCheckBox.Visible = True
                TopLeftCellTextBox.Visible = False
                TopLeftLabel.Visible = False
                BottomRightCellTextbox.Visible = False
                BottomRightLabel.Visible = False

                Listbox1Label.Text = "Named Ranges (Multi-Select):"
                ListBox1.Items.Clear()
                For Each tempStr As String In ListOfExcelNamedRanges
                    ' An empty search shows every range; otherwise matching is a case-insensitive
                    ' substring test, so "flo" matches "●Floor_1".
                    If TextBoxSearch.Text = "" Or tempStr.ToLower.Contains(TextBoxSearch.Text.ToLower) Then
                        ListBox1.Items.Add(tempStr)
                    End If
                Next
                ' The first entry is preselected so there is always a selection when the list is
                ' not empty.
                If ListBox1.Items.Count > 0 Then ListBox1.SetSelected(0, True)
            Else
                TopLeftCellTextBox.Visible = True
                TopLeftLabel.Visible = True
                BottomRightCellTextbox.Visible = True
                BottomRightLabel.Visible = True
                ShowNonVisRangesCheckBox.Visible = False
                Listbox1Label.Text = "Sheets (Mulit-Select):"
                ListBox1.SetBounds(ListBox1.Location.X, ListBox1.Location.Y, 120, ListBox1.Height)
                For Each tempStr As String In ListOfExcelSheets
                    ListBox1.Items.Add(tempStr)
                Next
                If ListBox1.Items.Count > 0 Then ListBox1.SetSelected(0, True)
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.ApplicationModal, "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Commands are turned into DXF text lines in order between the file header and footer;
    ''' unrecognised TypeName values add nothing to the output.
    ''' </summary>
    Private Sub WriteDXFFromDrawingCommands(ExcelDrawingCommands As List(Of DrawingCommand), fName As String)
        Dim myStrList As New List(Of String)
        myStrList.AddRange(DXF2KFunctions.StartDXF2KFile())
        Dim EntityCounter As Long = 1
        For Each DC As DrawingCommand In ExcelDrawingCommands
            If DC.TypeName = "Rectangle" Then

                Dim xLeft As Double = CDbl(DC.Input1)
                Dim yTop As Double = CDbl(DC.Input2)
                Dim tmpWidth As Double = CDbl(DC.Input3)
                Dim tmpHeight As Double = CDbl(DC.Input4)
                Dim CadColor As String = DC.Input5
                Dim CAD_Line_Weight_String As String = DC.Input6
                Dim bFill As Integer = DC.Input7
                Dim bAddDetailLines As Integer = DC.Input8
                Dim bShowMtext As Integer = DC.Input9
                Dim bIsBlackText As Integer = DC.Input10
                myStrList.AddRange(DXF2KFunctions.DxfCell2K(xLeft, yTop - tmpWidth, tmpWidth, tmpHeight, CadColor, CAD_Line_Weight_String, bFill, bAddDetailLines, bShowMtext, bIsBlackText, EntityCounter))
                EntityCounter = EntityCounter + 4
            ElseIf DC.TypeName = "Line" Then
                Dim p1X = CDbl(DC.Input1)
                Dim p1Y As Double = CDbl(DC.Input2)
                Dim p2X As Double = CDbl(DC.Input3)
                Dim p2Y As Double = CDbl(DC.Input4)
                Dim CADColor As String = DC.Input5
                Dim CADLineLayerName As String = DC.Input6
                Dim bIsMedium As Integer = DC.Input7
                ' Only bIsMedium values 1 and 2 emit a line, and each replaces the color read from
                ' Input5 with the medium or thick line color; any other value writes nothing and
                ' leaves the counter unchanged.
                If bIsMedium = 1 Then
                    CADColor = DXF2KFunctions.CADMediumLineColor
                    EntityCounter = EntityCounter + 1
                    myStrList.AddRange(DXF2KFunctions.DXF2KLine(p1X, p1Y, p2X, p2Y, CADColor, CADLineLayerName, EntityCounter))
                ElseIf bIsMedium = 2 Then
                    CADColor = DXF2KFunctions.CADThickLineColor
                    EntityCounter = EntityCounter + 1
                    myStrList.AddRange(DXF2KFunctions.DXF2KLine(p1X, p1Y, p2X, p2Y, CADColor, CADLineLayerName, EntityCounter))
                End If
            ElseIf DC.TypeName = "MText" Then

                Dim xLeft As Double = CDbl(DC.Input1)
                Dim yTop As Double = CDbl(DC.Input2)
                Dim MTextHeight As Double = CDbl(DC.Input3)

                ' If using mm, convert MText height to inches for DXF 
                If InchesVsMmComboBox.Text = "mm" Then
                    ' For example a 3.175 mm height becomes 0.125; the width and position values
                    ' are passed on without conversion.
                    MTextHeight = MTextHeight / 25.4
                End If

                Dim MTextWidth As Double = CDbl(DC.Input4)
                Dim nLines As Integer = CInt(DC.Input5)
                Dim bMTextW As Double = CDbl(DC.Input6)
                Dim strList As String = DC.Input7
                Dim mTextIsBold As String = DC.Input8
                Dim mTextIsItalic As String = DC.Input9
                Dim mTextHasUnderline As String = DC.Input10
                Dim strMTextFont As String = DC.Input11

                Dim arrResults() As String
                ReDim Preserve arrResults(1)

                Dim rSource As String = strList
                Dim rCount As Integer = 0
' The loop splits the text at each LF or CR character by restarting the scan on the remainder
' after every break; "A" LF "B" yields {"A","B"}, and a CR LF pair counts as two breaks, giving an
' empty line between.
searchLoop:
                Dim srcLen, charIndex, aRS As Integer
                srcLen = Len(rSource)
                For charIndex = 1 To srcLen
                    If Mid(rSource, charIndex, 1) = Chr(10) Or Mid(rSource, charIndex, 1) = vbCrLf Or Mid(rSource, charIndex, 1) = Chr(13) Then
                        aRS = charIndex
                        strList = Mid(rSource, 1, aRS - 1)
                        ' The array is grown one slot ahead of rCount, so the final remainder
                        ' written after the loop always has room.
                        ReDim Preserve arrResults(rCount + 1)
                        arrResults(rCount) = Mid(rSource, 1, aRS - 1)
                        rCount = rCount + 1
                        rSource = Mid(rSource, aRS + 1, Len(rSource))
                        GoTo searchLoop
                    End If
                Next
                arrResults(rCount) = rSource
                strList = ""
                ' Lines are joined with the MText paragraph code \P, so {"A","B"} becomes "A\PB".
                For lineIndex As Integer = 0 To rCount
                    If lineIndex > 0 Then strList = strList & "\P"
                    strList = strList & arrResults(lineIndex)
                Next

                Dim strIsBold As String
                Dim strIsItalic As String
                If mTextIsBold = "True" Then
                    strIsBold = "b1"
                Else
                    strIsBold = "b0"
                End If

                If mTextIsItalic = "True" Then
                    strIsItalic = "i1"
                Else
                    strIsItalic = "i0"
                End If

                ' With font Arial, bold "True" and italic "False" the prefix is
                ' "{\fArial|b1|i0|c0|p34;"; the flags are compared to the exact string "True", so
                ' other casings count as off.
                Dim strMTextFontSpec As String = "{\f" & strMTextFont & "|" & strIsBold & "|" & strIsItalic & "|c0|p34;"

                Dim strMTextUnderLine As String
                If mTextHasUnderline = "True" Then
                    strMTextUnderLine = "\L"
                Else
                    strMTextUnderLine = ""
                End If

                ' The optional underline code sits inside the braces, so the font and underline
                ' apply to the whole text block.
                strList = strMTextFontSpec & strMTextUnderLine & strList & "}"

                EntityCounter = EntityCounter + 1
                myStrList.AddRange(DXF2KFunctions.DXF2KMText(xLeft, yTop, MTextHeight, MTextWidth, nLines, bMTextW, strList, EntityCounter))
            End If
        Next
        myStrList.AddRange(DXF2KFunctions.EndDXF2KFile())
        Dim outputLines As String() = myStrList.ToArray()
        ' The file is written with Encoding.Unicode, so the output is UTF-16 rather than ANSI
        ' text.
        File.WriteAllLines(fName, outputLines, System.Text.Encoding.Unicode)
    End Sub

    ' Makes all the rows in the DataGridView selected.
    Private Sub SelectAllButton_Click(sender As System.Object, e As System.EventArgs) Handles SelectAllButton.Click
        ' Loop through Rows in DataGridView
        For Each rw As DataGridViewRow In DataGridView1.Rows
            rw.Selected = True
        Next
    End Sub

    ' Deselects all rows in the DataGridView.
    Private Sub SelectNoneButton_Click(sender As System.Object, e As System.EventArgs) Handles SelectNoneButton.Click
        ' Loop through Rows in DataGridView
        For Each rw As DataGridViewRow In DataGridView1.Rows
            rw.Selected = False
        Next
    End Sub

    Private Sub RemoveSelectedButton_Click(sender As System.Object, e As System.EventArgs) Handles RemoveSelectedButton.Click
        Dim sCell As DataGridViewCell
        ' Any row with a selected cell is promoted to a selected row, so a partly selected row is
        ' removed as a whole.
        For Each sCell In DataGridView1.SelectedCells
            DataGridView1.Rows(sCell.RowIndex).Selected = True
        Next
        Dim fName As String = GetDraftXLFilePath()
        Dim sRow As DataGridViewRow
        For Each sRow In DataGridView1.SelectedRows
            Dim efrp As DraftXLProjectFile = GetDraftXLProjectFileFromSelectedDataGridRow(sRow)
            ' The line rebuilt here must match the stored project line exactly, including the
            ' trailing tab, or RemoveLineInTextFile finds nothing to remove.
            Dim lineToRemove As String = efrp.Source & vbTab & efrp.Range & vbTab & efrp.RevitView & vbTab & efrp.CADFile & vbTab & efrp.DateUpdated & vbTab
            RemoveLineInTextFile(fName, lineToRemove)
            ' The view question is asked once per removed row, and the text entry is removed
            ' whatever the answer.
            Dim result = MessageBox.Show("Would you like to remove Revit View: " & efrp.RevitView & " from the Project?", "Remove View from Revit?", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
            If result = DialogResult.Yes Then
                DeleteDraftingView(MyDoc, MyUIDoc, efrp.RevitView)
            End If
        Next
        ' The grid is reloaded from the file once after all rows are handled, so it shows the
        ' entries that remain.
        RefreshDataGridWithProjectFiles(fName)
    End Sub

End Class
