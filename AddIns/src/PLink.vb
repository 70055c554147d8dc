Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Events
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Events
Imports Microsoft.VisualBasic.FileIO

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class PLink
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' The class-level fields from here down are declared with Dim and are therefore Private to
    ''' PLink. A DataGridViewSelectedRowCollection is built when SelectedRows is read, so a stored
    ''' one keeps the rows selected at that moment and does not follow later selection changes.
    ''' </summary>
    Dim selected As DataGridViewSelectedRowCollection
    ''' <summary>
    ''' In the Revit API, ExternalCommandData.Application yields a UIApplication,
    ''' UIApplication.ActiveUIDocument yields a UIDocument, and UIDocument.Document yields the
    ''' Document. Any of the next three fields can be derived from the one above it in that order.
    ''' ActiveUIDocument is Nothing when no project is open.
    ''' </summary>
    Dim revit As ExternalCommandData
    Dim MyApp As UIApplication
    Dim MyUIDoc As UIDocument
    Dim MyDoc As Document
    ''' <summary>
    ''' A DocumentSet is a Revit collection of Document objects, enumerated with For Each and
    ''' counted with Size rather than Count.
    ''' </summary>
    Dim GlobalDocsList As DocumentSet
    ''' <summary>
    ''' An ElementSet holds Element objects, and each one belongs to the Document it was read from.
    ''' Elements from different documents can sit in the same set, so code must not assume they
    ''' share MyDoc.
    ''' </summary>
    Dim SelectedElements As ElementSet

    ''' <summary>
    ''' String fields start as Nothing, not as an empty string. String.IsNullOrEmpty covers both
    ''' states, while a plain comparison with an empty string also treats Nothing as equal in Visual
    ''' Basic.
    ''' </summary>
    Dim MyDocsPath As String
    Dim RFToolsFilesPath As String
    Dim MyTemplatesFilePath As String
    Dim LastReadTemplateFile As String

    Dim DoneInitializing As Boolean
    ''' <summary>
    ''' An unassigned DateTime field holds DateTime.MinValue, so any real file timestamp compares as
    ''' later than it.
    ''' </summary>
    Dim DateMapsFileLastModified As DateTime


    ''' <summary>
    ''' StatusCommandVariable starts as Nothing, so code that compares it with a known string must
    ''' handle that unassigned state.
    ''' </summary>
    Dim StatusCommandVariable As String
End Class
