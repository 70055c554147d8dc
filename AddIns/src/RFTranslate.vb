Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.ApplicationServices
Imports System.IO
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.UI.Selection

Public Class RFTranslate
    ''' <summary>
    ''' Handlers for cell entry, cell value changes and language selection exit while this is False.
    ''' It is cleared around every programmatic fill of the grid or combo box, so loaded rows are
    ''' not marked red and no translation file is written. It must be set back to True afterwards,
    ''' or user edits stop being flagged.
    ''' </summary>
    Dim DoneInitializing As Boolean = False

#Region "Form Focus and Funtionality"
    Dim CurrentToolFilterTranslationMaps As New Generic.List(Of FileRoutines.TranslationMap)

    Dim selected As DataGridViewSelectedCellCollection
    ''' <summary>
    ''' Snapshot of the grid selection, taken on mouse down and mouse up; the dirty-state handler
    ''' copies a typed value to every cell in it. It stays Nothing until the first mouse click in
    ''' the grid. Until then the dirty-state handler's outer Try absorbs the failed Count call, so
    ''' only the current cell is edited.
    ''' </summary>
    Dim selectedSheetcells As DataGridViewSelectedCellCollection

    ''' <summary>
    ''' The dialog is modal, so the combo box is rebound only after it closes. Setting DataSource to
    ''' Nothing first forces a real rebind even when ListOfLanguages is the same list object.
    ''' </summary>
    Private Sub AddNewButton_Click(sender As Object, e As EventArgs) Handles AddNewButton.Click

        Dim NewLanguage As New RFTranslateNewLanguage
        NewLanguage.ShowDialog()

        'Add new language from RFTranslateNewLanguage form

        DoneInitializing = False

        PreferredLanguageComboBox.DataSource = Nothing
        PreferredLanguageComboBox.DataSource = ListOfLanguages
        DoneInitializing = True

        ' Assigned after the flag is back on, so a resulting index change runs the selection
        ' handler. Because PreferredLanguage already equals the text, the handler only refills the
        ' grid and does not write the file.
        PreferredLanguageComboBox.Text = FileRoutines.PreferredLanguage
    End Sub

    Sub New(CallingForm As String)
        DoneInitializing = False
        ' This call is required by the designer.
        InitializeComponent()
        ' Load clears the flag again before loading data, so True here matters only for events
        ' raised between construction and Load.
        DoneInitializing = True

        ' Add any initialization after the InitializeComponent() call.
    End Sub

    Private Sub TranslateDataGridView_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles TranslateDataGridView.CellEnter
        If DoneInitializing = False Then
            Exit Sub
        End If
        'Text box options not working correctly until clicked in twice: This should correct that.
        If TranslateDataGridView.SelectedRows.Count = 0 And TranslateDataGridView.SelectedCells.Count = 1 Then
            ' With a single cell selected and no full row, this starts editing straight away and
            ' selects the cell's text. Typing then replaces the text without a second click.
            TranslateDataGridView.BeginEdit(True)
        End If

    End Sub

    Private Sub TranslateDataGridView_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles TranslateDataGridView.CellMouseDown
        selectedSheetcells = TranslateDataGridView.SelectedCells
    End Sub

    Private Sub TranslateDataGridView_CellMouseUp(sender As Object, e As DataGridViewCellMouseEventArgs) Handles TranslateDataGridView.CellMouseUp
        selectedSheetcells = TranslateDataGridView.SelectedCells
    End Sub

    ''' <summary>
    ''' Red fore color is the record of an unsaved edit: SaveChangesRoutine saves only rows with a
    ''' red Translation or improvement cell. The green Save button is what CloseButton_Click reads
    ''' as "unsaved changes exist".
    ''' </summary>
    Private Sub TranslateDataGridView_CellValueChanged(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles TranslateDataGridView.CellValueChanged
        If DoneInitializing Then 'Don't run when loading

            Dim myCell = TranslateDataGridView.Rows(e.RowIndex).Cells(e.ColumnIndex)
            If myCell IsNot Nothing Then
                'Flag cell if value has changed
                myCell.Style.ForeColor = System.Drawing.Color.Red
                Me.DiscardChangesButton.BackColor = System.Drawing.Color.LightPink
                Me.SaveChangesButton.BackColor = System.Drawing.Color.LightGreen
            End If
        End If
    End Sub

    ''' <summary>
    ''' Multi-cell fill: when the user starts typing in one cell while several are selected, the
    ''' typed text is copied into every editable selected cell. For example, select three
    ''' improvement cells and one Text cell, then type "Wall" in one of them. The other two
    ''' improvement cells get "Wall", and the read-only Text cell is skipped.
    ''' </summary>
    Private Sub TranslateDataGridView_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles TranslateDataGridView.CurrentCellDirtyStateChanged
        Try
            'update all selected items
            Dim valueString As String
            ' A single selected cell falls through and is left to the normal edit and
            ' CellValueChanged path.
            If selectedSheetcells.Count > 1 Then
                Dim senderGrid = CType(sender, DataGridView)
                Dim myCell = senderGrid.CurrentCell

                'Test Header
                If myCell.RowIndex < 0 Then
                    Exit Sub
                End If

                ' EditedFormattedValue holds the uncommitted text in the editor, and Value holds
                ' the stored text. A cell that only entered edit mode has equal values, so
                ' valueString stays Nothing and nothing is copied.
                If senderGrid.Rows(myCell.RowIndex).Cells(myCell.ColumnIndex).EditedFormattedValue IsNot Nothing _
                    And senderGrid.Rows(myCell.RowIndex).Cells(myCell.ColumnIndex).EditedFormattedValue <> senderGrid.Rows(myCell.RowIndex).Cells(myCell.ColumnIndex).Value Then
                    valueString = senderGrid.Rows(myCell.RowIndex).Cells(myCell.ColumnIndex).EditedFormattedValue
                End If

                If valueString IsNot Nothing Then
                    For s As Integer = 0 To selectedSheetcells.Count - 1
                        Try
                            ' Only cells in editable columns are written. Normally that is just
                            ' the improvement column, or also Translation when Load unlocks column
                            ' 2.
                            If senderGrid.Rows(selectedSheetcells(s).RowIndex).Cells(selectedSheetcells(s).ColumnIndex).ReadOnly = False Then
                                senderGrid.Rows(selectedSheetcells(s).RowIndex).Cells(selectedSheetcells(s).ColumnIndex).Value = valueString
                                'Flag cell if value has changed
                                senderGrid.Rows(selectedSheetcells(s).RowIndex).Cells(selectedSheetcells(s).ColumnIndex).Style.ForeColor = System.Drawing.Color.Red
                                Me.DiscardChangesButton.BackColor = System.Drawing.Color.LightPink
                                Me.SaveChangesButton.BackColor = System.Drawing.Color.LightGreen
                            End If
                        Catch ex As Exception
                            Dim ErrString As String = ""
                            'Test some additional column do not paste
                        End Try
                    Next
                    ' Committing ends the pending edit on the current cell, so its own value is
                    ' stored and CellValueChanged marks it red as well.
                    TranslateDataGridView.CommitEdit(DataGridViewDataErrorContexts.Commit)
                End If
            End If

        Catch ex As Exception
            Dim ErrString As String = ""
        End Try
    End Sub

    Private Sub TranslateDataGridView_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles TranslateDataGridView.DataError
        ' Formatting or parsing errors from grid cells are swallowed instead of raising the grid's
        ' default error dialog.
        e.ThrowException = False
    End Sub

    Private Sub TranslateDataGridView_RowHeaderMouseClick(sender As Object, e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles TranslateDataGridView.RowHeaderMouseClick
        ' Committing any open edit before the row is selected keeps the typed text from being lost
        ' when the editor closes.
        TranslateDataGridView.EndEdit()
        TranslateDataGridView.Focus()
    End Sub

    ''' <summary>
    ''' DoubleBuffered is a protected property of Control, so it is reached by reflection to cut
    ''' flicker while many rows are redrawn.
    ''' </summary>
    Private Sub SetDataGridViewBuffer(ByVal MyDataGridView As DataGridView)
        Dim dgvType As Type = MyDataGridView.GetType()
        Dim pi As System.Reflection.PropertyInfo = dgvType.GetProperty("DoubleBuffered", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic)

        pi.SetValue(MyDataGridView, True, Nothing)
    End Sub

    ''' <summary>
    ''' Suspends layout and switches off AllCells auto-sizing, so each added row does not re-measure
    ''' every column. It must be paired with SetDataGridViewsBackToDynamic, which resumes layout and
    ''' restores auto-sizing.
    ''' </summary>
    Private Sub SetDataGridViewstoStaticTemprorarily()
        Me.TranslateDataGridView.SuspendLayout()
        Me.TranslateDataGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        SetDataGridViewBuffer(Me.TranslateDataGridView)
    End Sub

    Private Sub SetDataGridViewsBackToDynamic()
        Me.TranslateDataGridView.ResumeLayout()
        Me.TranslateDataGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
    End Sub

    Private Sub RFTranslate_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If Environment.UserName.ToLower = "devadmin" Then 'Allow unlock for specific user
            ' Column 2 is Translation, which the designer makes read-only; this makes it editable
            ' for the matching user name.
            TranslateDataGridView.Columns(2).ReadOnly = False
        End If
        ' The designer creates the search timer enabled, so it is stopped here to keep it from
        ' triggering an extra refill half a second after opening.
        SearchTimer1.Stop()

        DoneInitializing = False

        'Load from text file into memory
        RetrieveTranslations(True)

        ' The order matters: translations and TranslationsFilePath are loaded first, then the
        ' combo box is bound and the grid filled, all while the flag is off, so nothing is flagged
        ' or rewritten.
        PreferredLanguageComboBox.DataSource = ListOfLanguages
        PreferredLanguageComboBox.Text = FileRoutines.PreferredLanguage

        FillGridFromMaps()
        DoneInitializing = True

#Region "Seperate Language Attempt"
        Try
            ' A failure to translate the form's own captions is reported, but the window stays
            ' open and usable.
            FileRoutines.TranslateThisForm(Me, True)
        Catch ex As Exception
            MsgBox("Unable to load Language Translations: " & ex.Message, MsgBoxStyle.ApplicationModal, "Language Translation Error")
        End Try
#End Region
    End Sub

    ''' <summary>
    ''' Rebuilds the grid from GlobalTranslationMaps, discarding any unsaved grid edits; this is how
    ''' Discard works. An entry is shown when the search box is empty, or when its Text, Translation
    ''' or improvement contains the search text ignoring case. It must also belong to the language
    ''' chosen in the combo box. For example, a search for "door" shows an entry whose Text is "Door
    ''' Schedule". Rows are then sorted by the Text column, whatever the list order.
    ''' </summary>
    Private Sub FillGridFromMaps()
        'Get rows
        SetDataGridViewstoStaticTemprorarily()
        TranslateDataGridView.Rows.Clear()
        For Each thisMap As FileRoutines.TranslationMap In GlobalTranslationMaps
            If SearchTextBox.Text = "" Or _
                thisMap.Text.ToLower.Contains(SearchTextBox.Text.ToLower) Or _
                thisMap.Translation.ToLower.Contains(SearchTextBox.Text.ToLower) Or _
                thisMap.MyTranslationImprovement.ToLower.Contains(SearchTextBox.Text.ToLower) Then
                'String qualifies by search
                If thisMap.Language = PreferredLanguageComboBox.Text Then
                    TranslateDataGridView.Rows.Add(thisMap.Language, thisMap.Text, thisMap.Translation, thisMap.MyTranslationImprovement)
                End If
            End If
        Next
        'Return to original order
        TranslateDataGridView.Sort(TranslateDataGridView.Columns(1), System.ComponentModel.ListSortDirection.Ascending)
        SetDataGridViewsBackToDynamic()
    End Sub


    ''' <summary>
    ''' Debounce: each keystroke restarts the 500 ms timer, so the grid is rebuilt only after typing
    ''' pauses for half a second.
    ''' </summary>
    Private Sub SearchTextBox_TextChanged(sender As Object, e As EventArgs) Handles SearchTextBox.TextChanged
        'Short time delay after typing until search
        SearchTimer1.Stop()
        'Restart delay after typing until run
        SearchTimer1.Start()
    End Sub

    Private Sub SearchTimer1_Tick(sender As Object, e As EventArgs) Handles SearchTimer1.Tick
        ' Stopping the timer first makes each debounce fire only once.
        SearchTimer1.Stop()

        'Assign filter list
        FillGridFromMaps()

        ' The refill may take focus away from the box, so the caret is put back at the end of the
        ' text for further typing.
        SearchTextBox.Focus()
        Try
            SearchTextBox.Select(SearchTextBox.Text.Length, 0)
        Catch ex As Exception
            Dim ErrString As String = ""
        End Try

        'show something happened
        If SearchTextBox.Text <> "" Then
            SearchTextBox.BackColor = System.Drawing.Color.LightGoldenrodYellow
        Else
            SearchTextBox.BackColor = System.Drawing.Color.Empty
        End If

    End Sub

    Private Sub CloseButton_Click(sender As Object, e As EventArgs) Handles CloseButton.Click

        'Test if unsaved changes using back color
        If SaveChangesButton.BackColor = System.Drawing.Color.LightGreen Then
            Dim Response As DialogResult = MessageBox.Show(TranslateThisText("Do you want to save your changes before exiting?"), TranslateThisText("Save Changes?"), MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
            If Response = DialogResult.Yes Then
                SaveChangesRoutine()
                Me.Close()
            ElseIf Response = DialogResult.Cancel Then
                'do nothing
            Else
                Me.Close()
            End If
        Else
            Me.Close()
        End If
    End Sub

    Private Sub DiscardChangesButton_Click(sender As Object, e As EventArgs) Handles DiscardChangesButton.Click
        ' Rebuilding from the in-memory maps throws away grid edits that were never saved, and
        ' resetting the button colors clears the unsaved state.
        FillGridFromMaps()
        'Update back color
        Me.DiscardChangesButton.BackColor = System.Drawing.Color.Empty
        Me.SaveChangesButton.BackColor = System.Drawing.Color.Empty

    End Sub

    Private Sub SaveChangesButton_Click(sender As Object, e As EventArgs) Handles SaveChangesButton.Click
        SaveChangesRoutine()
        MsgBox(TranslateThisText("Changes have been saved."), MsgBoxStyle.ApplicationModal, TranslateThisText("Finished Saving"))
    End Sub

    ''' <summary>
    ''' Every row with a red Translation or improvement cell is turned into a new TranslationMap
    ''' built from its four columns. Columns 0 to 3 are Language, Text, Translation and improvement.
    ''' EditedFormattedValue is read so that text still in an open editor is also saved. The file is
    ''' written only when at least one such row exists, but the button colors are reset either way.
    ''' </summary>
    Private Sub SaveChangesRoutine()
        'Add translations to dictionary
        'Test each line
        Dim FoundAtLeastOneNewLine As Boolean = False
        For Each myRow As DataGridViewRow In TranslateDataGridView.Rows
            If myRow.Cells(3).Style.ForeColor = System.Drawing.Color.Red _
                Or myRow.Cells(2).Style.ForeColor = System.Drawing.Color.Red Then
                FoundAtLeastOneNewLine = True
                ' Remove drops whatever list entry counts as equal to the new map, and Add appends
                ' the new one. Which entry is replaced therefore depends on TranslationMap
                ' equality, and the edited entry moves to the end of the list.
                Dim myTranslationMap As New FileRoutines.TranslationMap
                myTranslationMap.Language = myRow.Cells(0).EditedFormattedValue
                myTranslationMap.Text = myRow.Cells(1).EditedFormattedValue
                myTranslationMap.Translation = myRow.Cells(2).EditedFormattedValue
                myTranslationMap.MyTranslationImprovement = myRow.Cells(3).EditedFormattedValue
                'remove update existing
                GlobalTranslationMaps.Remove(myTranslationMap)
                'Add new or existing
                GlobalTranslationMaps.Add(myTranslationMap)
                'Update backcolor to remove
                myRow.Cells(2).Style.ForeColor = System.Drawing.Color.Empty
                ' Clearing the red marks stops a later save from collecting the same rows again.
                myRow.Cells(3).Style.ForeColor = System.Drawing.Color.Empty
            End If
        Next

        'Fill and Write output file if there are new translations
        If FoundAtLeastOneNewLine Then WriteTextFileFromMaps()

        'Update back color
        Me.DiscardChangesButton.BackColor = System.Drawing.Color.Empty
        Me.SaveChangesButton.BackColor = System.Drawing.Color.Empty

    End Sub

    Private Sub PreferredLanguageComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles PreferredLanguageComboBox.SelectedIndexChanged
        If DoneInitializing = False Then
            Exit Sub
        End If
        ' An empty selection is ignored. The preference is written to the file only when it
        ' actually changes, but the grid is refilled for every selection.
        If PreferredLanguageComboBox.Text <> "" Then
            If PreferredLanguage <> PreferredLanguageComboBox.Text And PreferredLanguageComboBox.Text <> "" Then
                PreferredLanguage = PreferredLanguageComboBox.Text
                'Update ini file
                WriteTextFileFromMaps()
            End If
            FillGridFromMaps()
        End If
    End Sub

#End Region

#Region "Translation Vault"
    Private Sub DownloadTranslationsButton_Click(sender As Object, e As EventArgs) Handles DownloadTranslationsButton.Click
        ' A non-silent run, unlike the one at Load, so the user sees success or failure messages.
        RetrieveTranslations(False)
    End Sub

    Private WithEvents MyFileDownload As WebFileDownloader

    Private WithEvents BackgroundWorker As System.ComponentModel.BackgroundWorker = New System.ComponentModel.BackgroundWorker()

    ''' <summary>
    ''' Rebuilds GlobalTranslationMaps from scratch. The local file is Documents\RFTools
    ''' Files\RFTranslations.txt, and the download goes to the Updates subfolder; CreateDirectory
    ''' does nothing if a folder already exists. On a successful download, local entries are merged
    ''' into the downloaded set and the result is written back to the local file. On failure, only
    ''' the local file is read. In non-silent mode a download exception gives two messages: the
    ''' error itself, then "Download Failed".
    ''' </summary>
    Private Sub RetrieveTranslations(ByVal IsSilent As Boolean)
        Dim UserRoamingPath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)

        'Get prior translations (Put them in one save list
        GlobalTranslationMaps = New System.Collections.Generic.List(Of FileRoutines.TranslationMap)


        'Create file local directory exists
        Dim RFToolsRoamingFolder As String = UserRoamingPath & "\RFTools Files\"
        FileIO.FileSystem.CreateDirectory(RFToolsRoamingFolder)
        Dim LocalTranslationFilePath As String = RFToolsRoamingFolder & "RFTranslations.txt"
        TranslationsFilePath = LocalTranslationFilePath

        'Display Location on File
        TranslationPathLabel.Text = TranslateThisText("Translations are saved to: ") & TranslationsFilePath

        'Test for internet Access and download
        MyFileDownload = New WebFileDownloader
        Dim DownloadSuccess As Boolean = False
        Dim DownloadDirectory As String = UserRoamingPath & "\RFTools Files\Updates\"
        FileIO.FileSystem.CreateDirectory(DownloadDirectory)
        Dim DownloadToFilePath As String = DownloadDirectory & "RetrievedRFTranslations.txt"
        Try
            DownloadSuccess = MyFileDownload.DownloadFile("https://www.toolsvendor.example/files/RFTranslations.txt", DownloadToFilePath)
        Catch ex As Exception
            If Not IsSilent Then MsgBox(TranslateThisText("Error loading translations: ") & ex.Message, MsgBoxStyle.ApplicationModal, TranslateThisText("Unable To Load Translations"))
        End Try

        If DownloadSuccess Then
            'read into set of local translations
            ReadTranslationMapsFromTextFile(TranslationsFilePath)
            ' Local entries are copied out because the merge loop below treats
            ' GlobalTranslationMaps as the downloaded set.
            Dim Local_Translations As IList = New List(Of TranslationMap)
            For Each thisMap As TranslationMap In GlobalTranslationMaps
                Local_Translations.Add(thisMap)
            Next
            'Store current language and language from file
            Dim LocalPreferredLanguage As String = PreferredLanguage

            'read into new set
            ReadTranslationMapsFromTextFile(DownloadToFilePath)
            Dim FoundNewStuff As Boolean = False
            ' The preference read from the local file always wins over any preference set by
            ' reading the downloaded file.
            If PreferredLanguage <> LocalPreferredLanguage Then PreferredLanguage = LocalPreferredLanguage : FoundNewStuff = True
            'Test for equalness and add local translations
            For Each thisLocalTranslationMap As TranslationMap In Local_Translations
                Dim IsNewTranslation As Boolean = False
                Dim ThisFileTranslationMap As TranslationMap = Nothing
                Dim IndexOfGlobalMap As Integer = GlobalTranslationMaps.IndexOf(thisLocalTranslationMap)
                If IndexOfGlobalMap >= 0 Then
                    ThisFileTranslationMap = GlobalTranslationMaps(IndexOfGlobalMap)
                Else
                    IsNewTranslation = True
                End If

                'test for existing or new
                If IsNewTranslation Then
                    'No key in Dictionary.  Add translation from file into dictionary
                    GlobalTranslationMaps.Add(thisLocalTranslationMap)
                    FoundNewStuff = True 'Flag to save Translation File when finished
                ElseIf thisLocalTranslationMap.MyTranslationImprovement <> "" Then 'Add translation if translation in file
                    If ThisFileTranslationMap IsNot Nothing Then
                        If thisLocalTranslationMap.MyTranslationImprovement <> ThisFileTranslationMap.Translation Then
                            'Replace translation with a translation that is not equal
                            ThisFileTranslationMap.MyTranslationImprovement = thisLocalTranslationMap.MyTranslationImprovement
                            FoundNewStuff = True 'Flag to save Translation File when finished
                        End If
                    End If
                End If
            Next

            'Write file
            WriteTextFileFromMaps()

            'Update Preferred Language combo box
            DoneInitializing = False
            ' The list is rebound with the flag off, so the selection handler does not write the
            ' file or refill the grid mid-merge. The flag is turned on before the preferred
            ' language is reselected.
            PreferredLanguageComboBox.DataSource = Nothing
            PreferredLanguageComboBox.DataSource = ListOfLanguages

            DoneInitializing = True
            PreferredLanguageComboBox.Text = PreferredLanguage

            If Not IsSilent Then MsgBox(TranslateThisText("Finished downloading translations."), MsgBoxStyle.ApplicationModal, TranslateThisText("Download Complete"))

        Else
            'just read the local files and continue
            ReadTranslationMapsFromTextFile(TranslationsFilePath)

            If Not IsSilent Then MsgBox(TranslateThisText("Unable to download translations."), MsgBoxStyle.ApplicationModal, TranslateThisText("Download Failed"))
        End If
    End Sub
#End Region


    Private Sub ShareMyTranslationsButton_Click(sender As Object, e As EventArgs) Handles ShareMyTranslationsButton.Click
        ' The remote name is made of the user name, the preferred language and a timestamp. The
        ' format string starts with its own underscore, so the name has a double underscore before
        ' the date. The Boolean result of the upload is ignored, and the folder and email steps
        ' run whether or not the upload worked.
        UploadFile("TranslationImprovements_" & Environment.UserName & "_" & FileRoutines.PreferredLanguage & "_" & Date.Now.ToString("_MMddyyyy_HHmmss") & ".txtUnicode", TranslationsFilePath)
        Try
            'Start Email and open folder
            Dim FolderName As String = FolderFromFileName(TranslationsFilePath)
            ' Opens the folder holding the translation file in Explorer, so the user can attach
            ' the file to the email.
            Shell("C:\WINDOWS\explorer.exe """ & FolderName & "", vbNormalFocus) 'MUST Add quotes to open folders (with spaces)
            'Open Email
            If System.Environment.UserDomainName.ToUpper.Contains("PARTNERCO") Or System.Environment.UserDomainName.ToUpper = "TT" Then
                Dim sndMessage As String = "mailto:translations@partnerco.example?subject=Tools for Revit Translation Improvements: " & FileRoutines.PreferredLanguage & "&body=Please attach the file: '" & TranslationsFilePath & "' before sending."
                FileRoutines.OpenPathOrWebLink(sndMessage)
            Else

                Dim sndMessage As String = "mailto:support@toolsvendor.example?subject=ToolVendor Tools for Revit Translation Improvements: " & FileRoutines.PreferredLanguage & "&body=Please attach the file: '" & TranslationsFilePath & "' before sending."
                FileRoutines.OpenPathOrWebLink(sndMessage)
                MsgBox(TranslateThisText("Please send translation text file: '") & TranslationsFilePath & "' to support@toolsvendor.example", MsgBoxStyle.ApplicationModal, TranslateThisText("Email Translations"))
            End If
        Catch ex As Exception
            MsgBox(TranslateThisText("Unable to start email.  Please send translation text file: '") & TranslationsFilePath & "' to support@toolsvendor.example", MsgBoxStyle.ApplicationModal, TranslateThisText("Email error"))

        End Try

    End Sub

    ''' <summary>
    ''' Uploads the file at Location over FTP with a STOR command, using the RemoteFileName argument as the
    ''' remote file name. Any exception, including a missing file or a refused connection, is turned
    ''' into a False result.
    ''' </summary>
    Function UploadFile(ByVal RemoteFileName As String, ByVal Location As String) As Boolean

        Dim MyClient As New System.Net.WebClient
        'Prepare the file to be uploaded
        Try
            'Credentials are for Upload Only
            MyClient.Proxy = Net.WebRequest.DefaultWebProxy
            MyClient.Proxy.Credentials = Net.CredentialCache.DefaultCredentials
            MyClient.Credentials = New System.Net.NetworkCredential("YOUR_FTP_USER", "YOUR_FTP_PASSWORD")
            MyClient.Encoding = System.Text.Encoding.Unicode
            MyClient.UploadFile("ftp://upload.toolsvendor.example/" & RemoteFileName, "STOR", Location)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    '''<summary>
    ''' Helper function to retrieve folder from file location
    '''</summary>
    '''<param name="FileFullPath"></param>
    '''<returns></returns>
    Public Shared Function FolderFromFileName(ByVal FileFullPath As String) As String

        'Destination Folder
        Dim FileNameIndex As Integer = FileFullPath.LastIndexOfAny("\")
        ' Keeps everything up to and including the last backslash. For example, "C:\Docs\RFTools
        ' Files\RFTranslations.txt" gives "C:\Docs\RFTools Files\". A path with no backslash gives
        ' index -1 + 1 = 0, so the result is an empty string.
        FileNameIndex = FileNameIndex + 1 'Place just after last "\"
        Dim DestFolder As String = FileFullPath.Substring(0, FileNameIndex)
        Return DestFolder
    End Function


End Class
