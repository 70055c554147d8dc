Imports System.ComponentModel
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.IO

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class ReportViewer
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As ComponentResourceManager = New ComponentResourceManager(GetType(ReportViewer))
        Me.WebBrowser1 = New System.Windows.Forms.WebBrowser()
        Me.PrintButton = New System.Windows.Forms.Button()
        Me.PrintPreviewButton = New System.Windows.Forms.Button()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.CheckBoxHideNonIssues = New System.Windows.Forms.CheckBox()
        Me.MechModelComboBox = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'WebBrowser1
        '
        Me.WebBrowser1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.WebBrowser1.Location = New System.Drawing.Point(0, 0)
        Me.WebBrowser1.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowser1.Name = "WebBrowser1"
        Me.WebBrowser1.Size = New System.Drawing.Size(984, 859)
        Me.WebBrowser1.TabIndex = 65
        '
        'PrintButton
        '
        Me.PrintButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.PrintButton.Location = New System.Drawing.Point(475, 876)
        Me.PrintButton.Name = "PrintButton"
        Me.PrintButton.Size = New System.Drawing.Size(75, 23)
        Me.PrintButton.TabIndex = 66
        Me.PrintButton.TabStop = False
        Me.PrintButton.Text = "Print"
        Me.PrintButton.UseVisualStyleBackColor = True
        '
        'PrintPreviewButton
        '
        Me.PrintPreviewButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.PrintPreviewButton.Location = New System.Drawing.Point(330, 876)
        Me.PrintPreviewButton.Name = "PrintPreviewButton"
        Me.PrintPreviewButton.Size = New System.Drawing.Size(114, 23)
        Me.PrintPreviewButton.TabIndex = 67
        Me.PrintPreviewButton.TabStop = False
        Me.PrintPreviewButton.Text = "Print Preview"
        Me.PrintPreviewButton.UseVisualStyleBackColor = True
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProgressBar1.Location = New System.Drawing.Point(22, 39)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(917, 23)
        Me.ProgressBar1.TabIndex = 68
        Me.ProgressBar1.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(19, 21)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(39, 13)
        Me.Label1.TabIndex = 69
        Me.Label1.Text = "Label1"
        Me.Label1.Visible = False
        '
        'CheckBoxHideNonIssues
        '
        Me.CheckBoxHideNonIssues.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CheckBoxHideNonIssues.AutoSize = True
        Me.CheckBoxHideNonIssues.Checked = True
        Me.CheckBoxHideNonIssues.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxHideNonIssues.Location = New System.Drawing.Point(602, 880)
        Me.CheckBoxHideNonIssues.Name = "CheckBoxHideNonIssues"
        Me.CheckBoxHideNonIssues.Size = New System.Drawing.Size(151, 17)
        Me.CheckBoxHideNonIssues.TabIndex = 71
        Me.CheckBoxHideNonIssues.Text = "Hide Items With No Issues"
        Me.CheckBoxHideNonIssues.UseVisualStyleBackColor = True
        '
        'MechModelComboBox
        '
        Me.MechModelComboBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MechModelComboBox.FormattingEnabled = True
        Me.MechModelComboBox.Location = New System.Drawing.Point(801, 878)
        Me.MechModelComboBox.Name = "MechModelComboBox"
        Me.MechModelComboBox.Size = New System.Drawing.Size(171, 21)
        Me.MechModelComboBox.TabIndex = 73
        Me.MechModelComboBox.TabStop = False
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(798, 862)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(97, 13)
        Me.Label2.TabIndex = 74
        Me.Label2.Text = "Mechanical Model:"
        '
        'ReportViewer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(984, 911)
        Me.Controls.Add(Me.MechModelComboBox)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.CheckBoxHideNonIssues)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.PrintPreviewButton)
        Me.Controls.Add(Me.PrintButton)
        Me.Controls.Add(Me.WebBrowser1)
        InitializeClashSheetsButton()
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "ReportViewer"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ReportViewer"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents WebBrowser1 As System.Windows.Forms.WebBrowser
    Friend WithEvents PrintButton As System.Windows.Forms.Button
    Friend WithEvents PrintPreviewButton As System.Windows.Forms.Button
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents CheckBoxHideNonIssues As System.Windows.Forms.CheckBox
    Friend WithEvents MechModelComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label

    Private StringToWrite As String
    ''' <summary>
    ''' False while the constructor fills the combo box and set True only after every linked model
    ''' name has been added.
    ''' </summary>
    Private DoneInitializing As Boolean
    Private ListOfLinkedDocs As New DocumentSet
    Private MyApp As UIApplication
    Private MyUIDoc As UIDocument
    Private ListOFIssueStrings As New List(Of IssueStringPair)
    ''' <summary>
    ''' Needs a UIApplication with an active UI document, since the active document is read straight
    ''' from it. InitializeComponent must run first because the combo box used below is created
    ''' there.
    ''' </summary>
    Public Sub New(ReceivedString As String, ReceivedUIApp As UIApplication)
        DoneInitializing = False
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        MyApp = ReceivedUIApp
        MyUIDoc = MyApp.ActiveUIDocument
        MyDoc = MyApp.ActiveUIDocument.Document

        ' Linked documents are gathered before the combo box is filled, because each one becomes
        ' an entry after "<Current Model>".
        ListOfLinkedDocs = GetLinkedDocuments(MyDoc)

        ' Entry zero is always "<Current Model>"; with two open links "A.rvt" and "B.rvt" the
        ' items become "<Current Model>", "A.rvt", "B.rvt" in DocumentSet order.
        MechModelComboBox.Items.Add("<Current Model>")
        MechModelComboBox.Text = "<Current Model>"
        For Each CurrentLinkedDoc As Document In ListOfLinkedDocs
            Dim MyIndex As Integer = 0
            Dim DocCentralName As String = GetDocCentralName(CurrentLinkedDoc)
            MechModelComboBox.Items.Add(DocCentralName)
        Next
        DoneInitializing = True

        StringToWrite = ReceivedString
    End Sub

    ''' <summary>
    ''' Pairs each link type in the document with open documents by name, with or without its
    ''' extension. A link type named "Mech.rvt" matches an open document titled "Mech". Errors for
    ''' one link type are caught so the remaining link types are still checked.
    ''' </summary>
    Private Function GetLinkedDocuments(MyCurrentDocument As Document) As DocumentSet '24233
        Dim ListOfLinkeDocs = New DocumentSet
        Dim CurrentElement As Element
        Dim MyCollector As New FilteredElementCollector(MyCurrentDocument) '5858
        Dim LinkedRevModels = MyCollector.OfCategory(BuiltInCategory.OST_RvtLinks).OfClass(GetType(RevitLinkType)).ToElements()
        For Each CurrentElement In LinkedRevModels
            Try
                Dim CurrentRevitLinkType As RevitLinkType = TryCast(CurrentElement, RevitLinkType)
                ' Only documents already open in the session are scanned, so a link whose model is
                ' not loaded adds nothing.
                For Each CurrentDoc As Document In MyApp.Application.Documents
                    If CurrentRevitLinkType.Name = CurrentDoc.Title OrElse System.IO.Path.GetFileNameWithoutExtension(CurrentRevitLinkType.Name) = CurrentDoc.Title Then
                        ListOfLinkeDocs.Insert(CurrentDoc)
                    End If
                Next

            Catch ex As Exception
                Dim TestStr As String = ""
            End Try
        Next

        Return ListOfLinkeDocs
    End Function

    ''' <summary>
    ''' Returns only the file name. For a workshared document with a central path, that path is
    ''' used; otherwise the document's own PathName is used, so "C:\Work\Mech.rvt" gives "Mech.rvt".
    ''' </summary>
    Private Function GetDocCentralName(CurrentDoc As Document) As String
        Dim DocPath As String
        If CurrentDoc.IsWorkshared Then
            If CurrentDoc.GetWorksharingCentralModelPath Is Nothing = False Then
                DocPath = ModelPathUtils.ConvertModelPathToUserVisiblePath(CurrentDoc.GetWorksharingCentralModelPath) ''3/30
            End If
        End If
        ' In VB, comparing a String to Nothing with = or <> treats Nothing as an empty string, so
        ' this test covers both unset and empty paths.
        If DocPath = Nothing Then DocPath = CurrentDoc.PathName
        If DocPath <> Nothing Then
            DocPath = Path.GetFileName(DocPath)
        End If
        Return DocPath
    End Function

    ''' <summary>
    ''' Reverses GetDocCentralName: finds the open document whose file name equals DocName, ignoring
    ''' case. A Nothing name or no match falls back to the active document, so "&lt;Current
    ''' Model&gt;" also yields it.
    ''' </summary>
    Private Function GetDocumentFromDocumentName(DocName As String) As Document '1/24/13
        Dim ListofDocs As DocumentSet
        If DocName Is Nothing Then
            Return MyDoc
        End If
        ListofDocs = MyApp.Application.Documents
        For Each CurrentDoc As Document In ListofDocs
            Dim DocPath As String = GetDocCentralName(CurrentDoc)
            If (DocPath.ToLower = DocName.ToLower) Then 'I am talking about CurrentDoc.PathName which can be different for the same project. For example, the Directory settings can dictate a central model path as "X:\111\111cc.rvt" vs "Y:\111\111cc.rvt" and these are all essentially the same file when comparing the last part of the file name and path.
                Return CurrentDoc
            End If
        Next
        Return MyDoc
    End Function

    ''' <summary>
    ''' Hides the browser while it is reset to a blank page and given the HTML, first through
    ''' Document.Write and then through DocumentText, and shows it again afterwards.
    ''' </summary>
    Private Sub WriteHTML(ReceivedString As String)
        WebBrowser1.Hide()
        WebBrowser1.Navigate("about:blank")

        WebBrowser1.Document.OpenNew(True)
        WebBrowser1.Document.Write(ReceivedString)
        WebBrowser1.DocumentText = ReceivedString
        WebBrowser1.Show()

    End Sub

    Private Sub PrintButton_Click(sender As Object, e As EventArgs) Handles PrintButton.Click
        ' Printing and preview use the browser control's own dialogs and act on whatever page is
        ' loaded.
        WebBrowser1.ShowPrintDialog()
    End Sub

    Private Sub PrintPreviewButton_Click(sender As Object, e As EventArgs) Handles PrintPreviewButton.Click
        WebBrowser1.ShowPrintPreviewDialog()
    End Sub

End Class
