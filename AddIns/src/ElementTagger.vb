Option Explicit On

Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports System.Security.Cryptography
Imports System.Windows
Imports Autodesk.Revit
Imports Autodesk.Revit.Creation
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Events
Imports Autodesk.Revit.DB.ExternalService
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Events
Imports System.Windows.Forms
Imports System.Security.AccessControl


Partial Public Class ElementTagger
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The controls numbered 1 to 4 make up the parameter conditions. Each condition has a
    ''' parameter name box, an operator combo and a value box, declared WithEvents so that Handles
    ''' clauses elsewhere in the partial class can bind to them.
    ''' </summary>
    Friend WithEvents ComboBoxCompareOperator1 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBoxValueToCheck1 As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxValueToCheck2 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBoxCompareOperator2 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBoxParam2 As System.Windows.Forms.TextBox
    Friend WithEvents LabelParam2 As System.Windows.Forms.Label
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBox180degreeLimit As System.Windows.Forms.CheckBox
    Friend WithEvents TextBoxFactorY As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxFactorX As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents CheckBoxParametersAreDistanceType As System.Windows.Forms.CheckBox
    Friend WithEvents LabelNumElementsSelected As System.Windows.Forms.Label
    Friend WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents DeleteTemplateButton As System.Windows.Forms.Button
    Friend WithEvents RenameButton As System.Windows.Forms.Button
    Friend WithEvents DeleteFromSourceButton As System.Windows.Forms.Button
    Friend WithEvents LabelTagWarning As System.Windows.Forms.Label
    Friend WithEvents LabelThisTagNotLoaded As System.Windows.Forms.Label
    Friend WithEvents CheckBoxScale As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxDeleteExistingTags As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxSameSideLimit As System.Windows.Forms.CheckBox
    Friend WithEvents RadioButtonAllElements As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents LabelCustomActive As System.Windows.Forms.Label
    Friend WithEvents TextBoxBaseScale As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButtonOR As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonAND As System.Windows.Forms.RadioButton
    Friend WithEvents CheckBoxIncludeLinks As System.Windows.Forms.CheckBox
    Friend WithEvents TextBoxValueToCheck4 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBoxCompareOperator4 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBoxParam4 As System.Windows.Forms.TextBox
    Friend WithEvents LabelParam4 As System.Windows.Forms.Label
    Friend WithEvents TextBoxValueToCheck3 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBoxCompareOperator3 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBoxParam3 As System.Windows.Forms.TextBox
    Friend WithEvents LabelParam3 As System.Windows.Forms.Label
    Friend WithEvents WatchVideoButton As System.Windows.Forms.Button
    Friend WithEvents NoPresetsLabel As System.Windows.Forms.Label

    ''' <summary>
    ''' This overload takes a UIApplication directly and never assigns revit, unlike the
    ''' ExternalCommandData overload below.
    ''' </summary>
    Sub New(ReceivedApp As UIApplication, messageString As String)
        ' The three lists are created before any check, so they are never Nothing, even when the
        ' constructor returns early.
        ListOfPresetNames = New List(Of String)
        AllTagCreationProperties = New List(Of TagCreationProperty)
        ListOfPurgedElements = New List(Of Element)

        ' This call is required by the designer.

        If Not messageString.Contains("RFProjects") Then
            MsgBox("Unable to initialize form.", MsgBoxStyle.ApplicationModal, "ERROR CODE: ID-10-T")
            Return
        End If

        ' DoneInitializing stays False until RunStartupTasks has returned, so any code that reads
        ' it during startup sees False.
        HasCancelled = False
        DoneInitializing = False
        MyApp = ReceivedApp
        ' MyUIDoc and MyDoc both come from whichever document is active when the window is
        ' created.
        MyUIDoc = MyApp.ActiveUIDocument
        MyDoc = MyApp.ActiveUIDocument.Document

        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        RunStartupTasks()

        ' Set only after RunStartupTasks completes without throwing, so an exception during
        ' startup leaves it False.
        DoneInitializing = True

    End Sub

    ''' <summary>
    ''' Keeps the command data in revit and derives the application and active document from it.
    ''' </summary>
    Public Sub New(RevitData As ExternalCommandData, messageString As String)
        ListOfPresetNames = New List(Of String)
        AllTagCreationProperties = New List(Of TagCreationProperty)
        ListOfPurgedElements = New List(Of Element)

        ' Unlike the other constructor, here the application and documents are assigned before the
        ' gate check, so they are set even when the constructor returns early.
        HasCancelled = False
        DoneInitializing = False
        revit = RevitData
        MyApp = revit.Application
        MyUIDoc = MyApp.ActiveUIDocument
        MyDoc = MyApp.ActiveUIDocument.Document

        ' The messageString check is skipped when the uppercased user domain name contains the
        ' given text or equals "TT". Every other domain must pass it, or the form is left without
        ' its controls.
        If Not (System.Environment.UserDomainName.ToUpper.Contains("GARNETRA") Or System.Environment.UserDomainName.ToUpper = "TT") Then
            If Not messageString.Contains("RFProjects") Then
                MsgBox("Unable to initialize form.", MsgBoxStyle.ApplicationModal, "ERROR CODE: ID-10-T")
                Return
            End If
        End If


        ' This call is required by the designer.
        InitializeComponent()


        ' Add any initialization after the InitializeComponent() call.
        RunStartupTasks()

        ' Reached only when the gate passed and RunStartupTasks returned.
        DoneInitializing = True

    End Sub

End Class
