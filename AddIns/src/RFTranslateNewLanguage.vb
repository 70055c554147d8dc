Imports System.ComponentModel
Public Class RFTranslateNewLanguage
    ''' <summary>
    ''' Holds the new language's name. It is set only after the duplicate check passes and is
    ''' exposed through NewLanguage, so it stays "" if the dialog is cancelled or the name box is
    ''' left empty.
    ''' </summary>
    Private NewLanguageInput As String = ""

    Private Sub CancelButton_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Copies every map of the language chosen in the combo box into a new map under the new name.
    ''' The copy's Translation is left blank, and MyTranslationImprovement takes the source's
    ''' improvement or, if that is empty, its Translation. For example, a source map with Text
    ''' "Wall", Translation "Mur" and no improvement gives a map with Text "Wall", Translation ""
    ''' and improvement "Mur".
    ''' </summary>
    Private Sub AddLanguageButton_Click(sender As Object, e As EventArgs) Handles AddLanguageButton.Click
        If NewLanguageTextBox.Text <> "" Then
            ' A name already in ListOfLanguages returns before Close, so the dialog stays open for
            ' another name.
            If ListOfLanguages.Contains(NewLanguageTextBox.Text) Then
                MsgBox("Language already exists.  Please enter a unique name.", , "Language Exists")
                Exit Sub
            End If
            NewLanguageInput = NewLanguageTextBox.Text
            ' Copies are gathered in a separate list because adding to GlobalTranslationMaps while
            ' a For Each runs over it would throw.
            Dim tempList As New List(Of TranslationMap)
            For Each map As TranslationMap In GlobalTranslationMaps
                If map.Language = ExistingLanguagesComboBox.Text Then
                    Dim tempMap As New TranslationMap
                    tempMap.Language = NewLanguageInput
                    tempMap.Text = map.Text
                    tempMap.Translation = ""
                    If map.MyTranslationImprovement <> "" Then
                        tempMap.MyTranslationImprovement = map.MyTranslationImprovement
                    Else
                        tempMap.MyTranslationImprovement = map.Translation
                    End If
                    tempList.Add(tempMap)
                End If
            Next

            For Each map As TranslationMap In tempList
                If GlobalTranslationMaps.Contains(map) = False Then
                    GlobalTranslationMaps.Add(map)
                Else
                    Dim temp As String = "Shouldn't get here"
                End If
            Next
            PreferredLanguage = NewLanguageInput

            WriteTextFileFromMaps()
            If ListOfLanguages.Contains(NewLanguageInput) = False Then
                ListOfLanguages.Add(NewLanguageInput)
            End If
            MsgBox("Language Added: " & NewLanguageTextBox.Text, , "Language Added")
        End If

        ' Close runs whether or not a language was added, so an empty name acts like Cancel.
        Me.Close()
    End Sub

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> Public Property NewLanguage As String
        Get
            Return NewLanguageInput
        End Get
        Set(value As String)
            NewLanguageInput = value
        End Set
    End Property

    ''' <summary>
    ''' Each opening rebuilds GlobalTranslationMaps from the translations file, replacing whatever
    ''' maps were in memory, before the combo box is bound and the preferred language preselected.
    ''' </summary>
    Private Sub RFTranslateNewLanguage_Load(sender As Object, e As EventArgs) Handles Me.Load
        GlobalTranslationMaps = New List(Of TranslationMap)
        ReadTranslationMapsFromTextFile(TranslationsFilePath)
        ExistingLanguagesComboBox.DataSource = ListOfLanguages
        ExistingLanguagesComboBox.Text = PreferredLanguage
        ' A translation failure only shows a message, and the dialog still opens.
        Try
            TranslateThisForm(Me, True)
        Catch ex As Exception
            MsgBox("Unable to load Language Translations: " & ex.Message, , "Language Translation Error")
        End Try
    End Sub

    ''' <summary>
    ''' Refuses "English"; any other language loses its maps and its ListOfLanguages entry, and if
    ''' it was preferred, "English" becomes preferred.
    ''' </summary>
    Private Sub DeleteExistingButton_Click(sender As Object, e As EventArgs) Handles DeleteExistingButton.Click
        If ExistingLanguagesComboBox.Text = "English" Then
            MsgBox("Cannot delete original language.", , "Can't Delete")
        Else
            Dim result As DialogResult = MessageBox.Show("Are you sure you want to delete language: " & ExistingLanguagesComboBox.Text & "?", "Delete Language?", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
            If result = DialogResult.Yes Then
                ' Maps to remove are collected first because removing from GlobalTranslationMaps
                ' during its For Each would throw.
                Dim tempList As New List(Of TranslationMap)
                For Each map As TranslationMap In GlobalTranslationMaps
                    If map.Language = ExistingLanguagesComboBox.Text Then
                        Dim tempMap As New TranslationMap
                        tempMap.Language = map.Language
                        tempMap.Text = map.Text
                        tempList.Add(tempMap)
                    End If
                Next

                For Each map As TranslationMap In tempList
                    If GlobalTranslationMaps.Contains(map) Then
                        GlobalTranslationMaps.Remove(map)
                    Else
                        Dim temp As String = "Shouldn't get here"
                    End If
                Next
                If ListOfLanguages.Contains(ExistingLanguagesComboBox.Text) Then
                    ListOfLanguages.Remove(ExistingLanguagesComboBox.Text)
                End If
                If PreferredLanguage = ExistingLanguagesComboBox.Text Then
                    PreferredLanguage = "English"
                End If
                ' Clearing DataSource first forces a rebind; assigning the same list instance
                ' again would leave the old items shown.
                ExistingLanguagesComboBox.DataSource = Nothing
                ExistingLanguagesComboBox.DataSource = ListOfLanguages
                ' Reselects the preferred language, which is "English" when the deleted language
                ' was the preferred one.
                ExistingLanguagesComboBox.Text = PreferredLanguage
                WriteTextFileFromMaps()
                MsgBox("Deleted Language", , "Delete Language")
            End If
        End If
    End Sub
End Class
