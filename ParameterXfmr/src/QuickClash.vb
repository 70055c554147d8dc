Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

''' <summary>
''' Display Clashes (the bridge's UpdateQuickClash, toolbox "displayclashes"): opens QuickClashOptions on the active model.
''' PrintClashSheets prints sheets into one PDF for the clash report and JalbeNix.
''' </summary>
<Transaction(TransactionMode.Manual)>
Public Class QuickClash
    Implements IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        ExecuteCustomToolbox(message, revit.Application)
        Return Result.Succeeded
    End Function

    Public Sub ExecuteCustomToolbox(ByVal message As String, ByVal uiapp As UIApplication)
        Using MyForm As New QuickClashOptions(uiapp, message)
            MyForm.ShowDialog()
        End Using
    End Sub

    ''' <summary>Prints the sheets, in color, into the one PDF file PDFFilePath names.</summary>
    Public Sub PrintClashSheets(ByVal SheetIds As List(Of ElementId), ByVal MyDoc As Document, ByVal PDFFilePath As String)
        Dim MyOptions As New PDFExportOptions
        MyOptions.Combine = True
        MyOptions.ColorDepth = ColorDepthType.Color
        MyOptions.FileName = IO.Path.GetFileNameWithoutExtension(PDFFilePath)
        MyDoc.Export(IO.Path.GetDirectoryName(PDFFilePath), SheetIds, MyOptions)
    End Sub
End Class
