Imports System.IO
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

''' <summary>
''' Opens the CAD (DWG import) line weight file that the user's Revit.ini names in ImportLineweightsNameDWG, the
''' setting that SetRevitIniValues writes.
''' </summary>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.NoCommandData)>
Public Class CADLineWeightFile
    Implements IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim RevitIni As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Autodesk\Revit\Autodesk Revit 2027\Revit.ini"
        Dim LineWeightFile As String = Nothing
        If File.Exists(RevitIni) Then LineWeightFile = File.ReadAllLines(RevitIni).Where(Function(l) l.StartsWith("ImportLineweightsNameDWG=")).Select(Function(l) l.Substring(25)).FirstOrDefault()
        If String.IsNullOrEmpty(LineWeightFile) OrElse Not File.Exists(LineWeightFile) Then
            MsgBox("Could not find the CAD line weight file named in Revit.ini: " & LineWeightFile & vbCrLf & "Run Revit Ini Values first.", MsgBoxStyle.ApplicationModal, "CAD Line Weight File")
            Return Result.Failed
        End If
        FileRoutines.OpenPathOrWebLink(LineWeightFile)
        Return Result.Succeeded
    End Function
End Class
