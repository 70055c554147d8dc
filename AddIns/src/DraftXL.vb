Imports System.ComponentModel
Imports System.DirectoryServices
Imports System.Runtime.InteropServices.Marshal
Imports System.Security.Permissions
Imports Autodesk.Internal.InfoCenter
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.Win32
Imports outlook = Microsoft.Office.Interop.Outlook
Imports Excel = Microsoft.Office.Interop.Excel
Imports Autodesk.Revit.DB
Imports System.Threading

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class DraftXL
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Designer container for components that are not controls; disposing the container disposes
    ''' everything that was added to it.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    Friend WithEvents OpenFileButton As Button
    Friend WithEvents UseExcelShadingCheckBox As CheckBox
    Friend WithEvents Label11 As Label
    Friend WithEvents LanguageOptionsButton As Button
    Friend WithEvents Label12 As Label
    Friend WithEvents UseExcelColorsCheckBox As CheckBox
    Friend WithEvents TextBoxSearch As TextBox
    Friend WithEvents SearchTimer1 As System.Windows.Forms.Timer
    Friend WithEvents LabelSearch As Label
    Friend WithEvents CheckBoxUseMultipleThreads As CheckBox
    Friend WithEvents ApplyChangesButton As Button
    Friend WithEvents DiscardButton As Button
    Friend WithEvents Label13 As Label
    Friend WithEvents MediumLineStyleComboBox As ComboBox
    ''' <summary>
    ''' Each row of DataGridView1 is one history entry, and these columns hold that entry's values;
    ''' most of the column names parallel the settings controls declared above, such as the font,
    ''' scale, line-style, shading and color fields.
    ''' </summary>
    Friend WithEvents Status As DataGridViewTextBoxColumn
    Friend WithEvents Source As DataGridViewTextBoxColumn
    Friend WithEvents Range As DataGridViewTextBoxColumn
    Friend WithEvents RevitView As DataGridViewTextBoxColumn
    Friend WithEvents CADFile As DataGridViewTextBoxColumn
    Friend WithEvents DateUpdated As DataGridViewTextBoxColumn
    Friend WithEvents FontBaseSize As DataGridViewTextBoxColumn
    Friend WithEvents FontNumerator As DataGridViewTextBoxColumn
    Friend WithEvents FontDenominator As DataGridViewTextBoxColumn
    Friend WithEvents FontUnits As DataGridViewTextBoxColumn
    Friend WithEvents CellWidthScale As DataGridViewTextBoxColumn
    Friend WithEvents CellHeightScale As DataGridViewTextBoxColumn
    Friend WithEvents TextboxWidthScale As DataGridViewTextBoxColumn
    Friend WithEvents ViewFactorScale As DataGridViewTextBoxColumn
    Friend WithEvents LineStyleThin As DataGridViewTextBoxColumn
    Friend WithEvents LineStyleMedium As DataGridViewTextBoxColumn
    Friend WithEvents LineStyleThick As DataGridViewTextBoxColumn
    Friend WithEvents UseShading As DataGridViewTextBoxColumn
    Friend WithEvents UseColors As DataGridViewTextBoxColumn
    Friend WithEvents WatchVideoButton As Button
    Friend WithEvents ShowNonVisRangesCheckBox As CheckBox
    Friend WithEvents OpenFilesReadOnlyCheckBox As CheckBox
    Friend WithEvents Label15 As Label
    Friend WithEvents Label14 As Label
    Friend WithEvents CheckBoxOpenReadOnly As CheckBox

    Dim revit As ExternalCommandData
    Dim MyDoc As Document
    Dim MyApp As UIApplication
    Dim MyUIDoc As UIDocument
    Dim DoneInitializing As Boolean
    Dim GotSmallLineError As Boolean
    ''' <summary>
    ''' The three Excel fields are typed As Object, so every member call on them binds late at run
    ''' time, and a misspelled member fails with an exception when it runs rather than at compile
    ''' time; the trailing comments give the intended interop type.
    ''' </summary>
    Dim mExcelApplication As Object ' Excel.Application
    Dim mExcelWorkbook As Object ' Excel.Workbook
    Dim mExcelWorksheet As Object ' Excel.Worksheet
    ''' <summary>
    ''' Revit GraphicsStyle objects, one for each of the thin, medium and thick line weights that
    ''' the three line-style combo boxes offer.
    ''' </summary>
    Dim GlobalThinLineStyle As GraphicsStyle
    Dim GlobalMediumLineStyle As GraphicsStyle
    Dim GlobalThickLineStyle As GraphicsStyle
    ''' <summary>
    ''' Integer process IDs kept as a List, which preserves insertion order and accepts duplicates.
    ''' </summary>
    Dim ExcelProcessIDsOnStartup As List(Of Integer)
    Dim GlobalXLImportOptions As XLImportOptions
    ''' <summary>
    ''' A DataGridViewSelectedCellCollection captures the grid's selected cells at the moment it is
    ''' read.
    ''' </summary>
    Dim selectedcells As DataGridViewSelectedCellCollection
    Dim CompletedAllThreads As Boolean
    ''' <summary>
    ''' A compile-time constant, so it cannot be changed from the settings tab at run time.
    ''' </summary>
    Const NumberOfThreadsToUse As Integer = 8
    Dim ProgCurrent As Integer
    Dim _completedCount As Integer

    ''' <summary>
    ''' Window-state values named after Excel's constants and kept as plain Integers, so they can be
    ''' assigned through the late-bound Object fields without referencing the interop enum.
    ''' </summary>
    Const xlNormal As Integer = -4143
    Const xlMaximized As Integer = -4137

    ''' <summary>
    ''' Declares user32's SetForegroundWindow, which tries to bring the window with the given handle
    ''' to the front; a nonzero return means it succeeded, and Windows can refuse the request when
    ''' the calling process is not in the foreground.
    ''' </summary>
    Public Declare Function SetForegroundWindow Lib "user32" (ByVal hwnd As IntPtr) As Long

End Class
