Imports System.DirectoryServices.AccountManagement
Imports Autodesk.Revit.DB
Imports System.IO
Imports System.ComponentModel
Imports System.Threading

#Region "Main Code"
Partial Public Class DraftXL
    Inherits System.Windows.Forms.Form

#Region "Data Stream Types"

    ''' <summary>
    ''' One drawing instruction as a flat record: every field is a String, so code that reads it
    ''' must parse numeric or flag values itself. Because it is a Structure, it is copied on
    ''' assignment, and an element taken from a list must be changed and then stored back.
    ''' </summary>
    Public Structure DrawingCommand
        Public Property TypeName() As String
        Public Property Name() As String
        ''' <summary>
        ''' Sixteen positional inputs with no names, so each instruction kind depends on its own
        ''' slot order.
        ''' </summary>
        Public Property Input1() As String
        Public Property Input2() As String
        Public Property Input3() As String
        Public Property Input4() As String
        Public Property Input5() As String
        Public Property Input6() As String
        Public Property Input7() As String
        Public Property Input8() As String
        Public Property Input9() As String
        Public Property Input10() As String
        Public Property Input11() As String
        Public Property Input12() As String
        Public Property Input13() As String
        Public Property Input14() As String
        Public Property Input15() As String
        Public Property Input16() As String
    End Structure
    ''' <summary>
    ''' Saved project settings, held entirely as text, including the date and the shading and colour
    ''' switches.
    ''' </summary>
    Public Structure DraftXLProjectFile
        Public Property Source() As String
        Public Property Range() As String
        Public Property RevitView() As String
        Public Property CADFile() As String
        Public Property DateUpdated() As String
        Public Property FontBaseSize() As String
        Public Property FontNumerator() As String
        Public Property FontDenominator() As String
        Public Property FontUnits() As String
        Public Property CellWidthScale() As String
        Public Property CellHeightScale() As String
        Public Property TextboxWidthScale() As String
        Public Property ViewFactorScale() As String
        Public Property LineStyleThin() As String
        Public Property LineStyleMedium() As String
        Public Property LineStyleThick() As String
        ''' <summary>
        ''' This is text here but a Boolean in XLImportOptions, so moving settings between the two
        ''' needs a conversion.
        ''' </summary>
        Public Property UseShading() As String
        Public Property UseColors() As String
    End Structure

#End Region

#Region "Background Worker Handlers"

    Private Async Sub ReadRangeDataBackgroundWorker_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles ReadRangeDataBackgroundWorker.RunWorkerCompleted
        ' The handler returns to its caller at this Await, so CompletedAllThreads becomes True
        ' later, not when the worker's completion event ends. WhenAll only covers the tasks
        ' already in MyTasks when it is called.
        Await System.Threading.Tasks.Task.WhenAll(MyTasks)
        CompletedAllThreads = True
    End Sub

#End Region

    ''' <summary>
    ''' Field order and names differ from DraftXLProjectFile: MediumLineStyle comes last here.
    ''' </summary>
    Public Structure XLImportOptions
        Public FontSize As String
        Public FontSizeNumerator As String
        Public FontDenominator As String
        Public InchesVsMm As String
        Public CellWidthScale As String
        Public CellHeight As String
        Public TextBoxWidth As String
        Public ViewScaleFactor As String
        Public ThinLineStyle As String
        Public ThickLineStyle As String
        Public UseExcelShading As Boolean
        Public UseExcelColors As Boolean
        Public MediumLineStyle As String
    End Structure

    ''' <summary>
    ''' The range is passed as Object, so its members are resolved late, at run time.
    ''' </summary>
    Public Delegate Function GetDrawingCommandsFromExcelRangeMultiThreadDelegate(ByVal XLRange As Object, ByVal IsMultiThread As Boolean, ByVal CurrentXLImportOptions As XLImportOptions) As List(Of DrawingCommand)


End Class
#End Region
