Imports System.IO

Public Class ManagePresets
    ''' <summary>
    ''' One preset in memory; every field is kept as text, and Save writes them tab-separated in
    ''' this order after the name, with the two flags as the strings "True" or "False".
    ''' </summary>
    Public Structure PTPresetTemplate
        Public TemplateName As String
        Public ListOfCategories As String
        Public IncludeFilter As String
        Public RunFilter As String
        Public FilterParameter As String
        Public FilterComparator As String
        Public FilterValue As String
        Public ParameterScope As String
    End Structure

    ''' <summary>
    ''' Checks the name and category list, builds a preset from the current controls, then writes it
    ''' to RFSettings.ini under the key "ParameterTransformerPreset:" plus the name. Saving under an
    ''' existing name overwrites that entry; a new name adds a new entry and leaves the old one in
    ''' place.
    ''' </summary>
    Private Sub SaveButton_Click(sender As Object, e As EventArgs) Handles SaveButton.Click

        'Validate saved.

        If TemplateNameTextBox.Text = "" Then
            MsgBox("Please enter a template name.", MsgBoxStyle.ApplicationModal, "Missing Template Name")
            Exit Sub
        End If

        ' In this class, CategoriesListBox is filled only when a preset is loaded, so a preset
        ' must be selected before its settings can be saved again.
        If CategoriesListBox.Items.Count < 1 Then
            MsgBox("No categories are selected.   Use the custom filter options in the Parameter Tranformer to create new presets.", MsgBoxStyle.ApplicationModal, "Missing Categories")
            Exit Sub
        End If

        Dim MyPreset As New PTPresetTemplate

        MyPreset.TemplateName = TemplateNameTextBox.Text

        'Get list of categories

        MyPreset.ListOfCategories = ""
        ' Joins the categories with semicolons and no leading separator: Walls then Doors gives
        ' "Walls;Doors". SetFieldsFromPresetName splits on the same character, so a category name
        ' containing ";" comes back as two entries.
        For Each acat As String In CategoriesListBox.Items
            If MyPreset.ListOfCategories = "" Then
                MyPreset.ListOfCategories = acat
            Else
                MyPreset.ListOfCategories = MyPreset.ListOfCategories & ";" & acat
            End If
        Next

        If IncludeParameterFilterCheckBox.Checked = True Then
            MyPreset.IncludeFilter = "True"
        Else
            MyPreset.IncludeFilter = "False"
        End If

        If RunFilterCheckBox.Checked = True Then
            MyPreset.RunFilter = "True"
        Else
            MyPreset.RunFilter = "False"
        End If

        MyPreset.FilterParameter = FilterParameterTextBox.Text
        MyPreset.FilterComparator = FilterByCompareTypeComboBox.Text
        MyPreset.FilterValue = FilterByValueTextBox.Text

        ' Any state other than Type or Instance is saved as "Either", which matches the radio
        ' button checked by default.
        If FilterByTypeRadioButton.Checked = True Then
            MyPreset.ParameterScope = "Type"
        ElseIf FilterByInstanceRadioButton.Checked = True Then
            MyPreset.ParameterScope = "Instance"
        Else
            MyPreset.ParameterScope = "Either"
        End If

        'Save preset in ini.

        Dim documentPath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        ' The same folder and file name are built again in Load, SetFieldsFromPresetName and
        ' Delete, so all of them must change together.
        Dim AppDataFolderPath As String = documentPath & "\RFTools Files\"

        'make paths
        FileIO.FileSystem.CreateDirectory(AppDataFolderPath)


        Dim INIPathToWrite As String = AppDataFolderPath & "RFSettings.ini"

        ' The stored line looks like "[ParameterTransformerPreset:Name]=Name<TAB>cats<TAB>...".
        ' Eight values joined by seven tabs, plus seven trailing tabs, give fifteen tab-separated
        ' fields; the readers use only indexes 0 to 7.
        FileRoutines.WriteorCreateValueAndIni(INIPathToWrite, "ParameterTransformerPreset:" & MyPreset.TemplateName, MyPreset.TemplateName & vbTab & _
                                 MyPreset.ListOfCategories & vbTab & _
                                 MyPreset.IncludeFilter & vbTab & _
                                 MyPreset.RunFilter & vbTab & _
                                 MyPreset.FilterParameter & vbTab & _
                                 MyPreset.FilterComparator & vbTab & _
                                 MyPreset.FilterValue & vbTab & _
                                 MyPreset.ParameterScope & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab)

        ' Rebuilds the list from the file rather than adding the name, so a name that was
        ' overwritten is not listed twice; the sorted list box orders the names alphabetically.
        Dim ListOfPresets As New List(Of String)
        ListOfPresets = GetListOfPTPresetsFromFile(INIPathToWrite)
        RemoveHandler PresetsListBox.SelectedIndexChanged, AddressOf PresetsListBox_SelectedIndexChanged
        PresetsListBox.Items.Clear()
        For Each apreset As String In ListOfPresets
            PresetsListBox.Items.Add(apreset)
        Next
        AddHandler PresetsListBox.SelectedIndexChanged, AddressOf PresetsListBox_SelectedIndexChanged

        'Update UI
        TemplateNameTextBox.BackColor = Nothing

        MsgBox("Template Saved.", MsgBoxStyle.ApplicationModal, "Template Saved")

    End Sub


    ''' <summary>
    ''' Reads the whole file, replaces the first line that contains "[ParameterName]=", or appends
    ''' one if none does, then rewrites the whole file as UTF-16. Both branches return True; any I/O
    ''' failure is raised to the caller, not returned as False.
    ''' </summary>
    Function WriteorCreateValueAndIni(ByVal IniFilePath As String, ByVal ParameterName As String, ByVal ValueToWrite As String) As Boolean

        Dim MyFileArray As Array
        Dim MyList As New List(Of String)

        If File.Exists(IniFilePath) Then

            MyFileArray = File.ReadAllLines(IniFilePath)
            Dim IniFileList As New List(Of String)(CType(MyFileArray, IEnumerable(Of String)))
            MyList.AddRange(IniFileList)
            Array.Clear(MyFileArray, 0, MyFileArray.Length)

            Dim i As Integer
            Dim indexOfLineExist = -1
            Dim iOfLastPresetLine = 0

            For i = 0 To MyList.Count - 1
                ' InStr returns the 1-based position, or 0 when there is no match, so any nonzero
                ' result counts as a match. The key can match anywhere in the line, not only at
                ' its start.
                If InStr(MyList(i), "[" & ParameterName & "]=") Then
                    indexOfLineExist = i
                    Exit For
                End If
            Next

            'if value was not found, add it, otherwise, update value that was found
            If indexOfLineExist = -1 Then
                'line doesn't exist

                MyList.Insert(MyList.Count, "[" & ParameterName & "]=" & ValueToWrite)
            Else
                'line exists already
                MyList(indexOfLineExist) = "[" & ParameterName & "]=" & ValueToWrite
            End If

            ' Lines are written back in their original order, so other settings in the shared file
            ' keep their place.
            MyFileArray = MyList.ToArray
            Dim IniFileLines As IEnumerable(Of String) = TryCast(MyFileArray, IEnumerable(Of String))
            File.WriteAllLines(IniFilePath, IniFileLines, System.Text.Encoding.Unicode)


            Return True
        Else
            'create file

            'if ini doesn't exist, create it and write the value.
            MyList.Add("[" & ParameterName & "]=" & ValueToWrite)
            MyFileArray = MyList.ToArray
            Dim IniFileLines As IEnumerable(Of String) = TryCast(MyFileArray, IEnumerable(Of String))
            File.WriteAllLines(IniFilePath, IniFileLines, System.Text.Encoding.Unicode)

            Return True
        End If


    End Function
    ''' <summary>
    ''' Keeps every line that does not contain "[ParameterName]=", so duplicate entries for the same
    ''' key are all removed. Returns True after rewriting the file; when the file is missing,
    ''' nothing is written and the Function returns its default value, False.
    ''' </summary>
    Function RemoveSettingFromIni(ByVal IniFilePath As String, ByVal ParameterName As String) As Boolean

        Dim MyFileArray As Array
        Dim MyList As New List(Of String)
        Dim MyNewList As New List(Of String)

        If File.Exists(IniFilePath) Then

            MyFileArray = File.ReadAllLines(IniFilePath)
            Dim IniFileList As New List(Of String)(CType(MyFileArray, IEnumerable(Of String)))
            MyList.AddRange(IniFileList)
            Array.Clear(MyFileArray, 0, MyFileArray.Length)

            Dim i As Integer
            For i = 0 To MyList.Count - 1
                If InStr(MyList(i), "[" & ParameterName & "]=") Then
                Else
                    MyNewList.Add(MyList(i))
                End If
            Next

            MyFileArray = MyNewList.ToArray
            Dim IniFileLines As IEnumerable(Of String) = TryCast(MyFileArray, IEnumerable(Of String))
            File.WriteAllLines(IniFilePath, IniFileLines, System.Text.Encoding.Unicode)

            Return True
        Else
            'Did not exist
        End If

    End Function


    ''' <summary>
    ''' Fills the preset list from the settings file and shows where that file lives; the folder is
    ''' created if needed, but the file is not.
    ''' </summary>
    Private Sub ManagePresets_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Set up paths

        Dim documentPath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        Dim AppDataFolderPath As String = documentPath & "\RFTools Files\"

        'make paths
        FileIO.FileSystem.CreateDirectory(AppDataFolderPath)

        Dim INIPathToWrite As String = AppDataFolderPath & "RFSettings.ini"

        Dim ListOfPresets As New List(Of String)
        ListOfPresets = GetListOfPTPresetsFromFile(INIPathToWrite)
        For Each apreset As String In ListOfPresets
            PresetsListBox.Items.Add(apreset)
        Next

        ' The "no templates" notice appears only when the file gives no presets and the name box
        ' is also empty.
        If PresetsListBox.Items.Count < 1 And TemplateNameTextBox.Text = "" Then
            DontExistLabel.Visible = True
        End If


        PathLabel.Text = "Preset settings are saved here: " & INIPathToWrite

    End Sub
    ''' <summary>
    ''' Returns the name part of every preset key in the file, in file order, or an empty list when
    ''' the file does not exist.
    ''' </summary>
    Function GetListOfPTPresetsFromFile(ByVal INIPathToRead As String) As List(Of String)
        Dim MyList As New List(Of String)
        If Dir(INIPathToRead) <> "" Then
            'read ini

            Dim MyDataArray As Array
            Dim MyInilist As New List(Of String)

            MyDataArray = File.ReadAllLines(INIPathToRead)
            Dim sList As New List(Of String)(CType(MyDataArray, IEnumerable(Of String)))
            MyInilist.AddRange(sList)
            Array.Clear(MyDataArray, 0, MyDataArray.Length)
            Dim i As Integer

            For i = 0 To MyInilist.Count - 1
                If InStr(MyInilist(i), "[ParameterTransformerPreset") Then
                    Dim indexofout As Integer = MyInilist(i).IndexOf("]=")
                    ' 28 is the length of "[ParameterTransformerPreset:". For
                    ' "[ParameterTransformerPreset:Walls]=..." the "]=" is at index 33, so
                    ' Substring(28, 5) gives "Walls". An index of 28 or less means an empty name,
                    ' and that line is skipped. IndexOf finds the first "]=", so the name ends
                    ' there.
                    If indexofout > 28 Then
                        MyList.Add(MyInilist(i).Substring(28, indexofout - 28))
                    End If
                End If

            Next

        Else
            'file does not exist.
        End If


        Return MyList
    End Function

    ''' <summary>
    ''' Loads the chosen preset into the detail controls. SetSelected in Delete also triggers this
    ''' handler.
    ''' </summary>
    Private Sub PresetsListBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles PresetsListBox.SelectedIndexChanged
        If Not PresetsListBox.SelectedItem Is Nothing Then
            SetFieldsFromPresetName(PresetsListBox.SelectedItem)
        Else
            MsgBox("Select a valid preset.", MsgBoxStyle.ApplicationModal, "Select Preset")
        End If
    End Sub
    ''' <summary>
    ''' Finds the first line whose key name equals PresetNameToFind, then copies fields 0 to 7 of
    ''' its value into the controls. If the file or the preset is missing, the controls are left as
    ''' they are.
    ''' </summary>
    Private Sub SetFieldsFromPresetName(ByVal PresetNameToFind As String)

        Dim documentPath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        Dim AppDataFolderPath As String = documentPath & "\RFTools Files\"

        'make paths
        FileIO.FileSystem.CreateDirectory(AppDataFolderPath)

        Dim INIPathToRead As String = AppDataFolderPath & "RFSettings.ini"

        If Dir(INIPathToRead) <> "" Then
            'read ini

            Dim MyDataArray As Array
            Dim MyInilist As New List(Of String)

            MyDataArray = File.ReadAllLines(INIPathToRead)
            Dim sList As New List(Of String)(CType(MyDataArray, IEnumerable(Of String)))
            MyInilist.AddRange(sList)
            Array.Clear(MyDataArray, 0, MyDataArray.Length)
            Dim i As Integer

            For i = 0 To MyInilist.Count - 1
                If InStr(MyInilist(i), "[ParameterTransformerPreset") Then
                    Dim indexofout As Integer = MyInilist(i).IndexOf("]=")
                    If indexofout > 28 Then
                        Dim foundPreset As String = MyInilist(i).Substring(28, indexofout - 28)
                        If foundPreset = PresetNameToFind Then

                            ' Everything after the first "]=" is the tab-separated value; for
                            ' example, "Walls\tDoors;Windows\tTrue..." gives "Walls" at index 0.
                            Dim ValueOfPreset As String = MyInilist(i).Substring(MyInilist(i).IndexOf("]=") + 2)

                            'if this is the preset to set, set it.
                            'set fields
                            TemplateNameTextBox.Text = GetSpecificValueFromString(ValueOfPreset, 0)
                            Dim categoriesField As String = GetSpecificValueFromString(ValueOfPreset, 1)
                            ' Empty pieces are dropped below, so an empty category field clears
                            ' the list and adds nothing.
                            Dim categoryNames() As String = categoriesField.Split(";")

                            CategoriesListBox.Items.Clear()
                            For Each acat As String In categoryNames
                                If acat <> "" Then
                                    CategoriesListBox.Items.Add(acat)
                                End If

                            Next

                            Dim includeFilterField As String = GetSpecificValueFromString(ValueOfPreset, 2)
                            Dim runFilterField As String = GetSpecificValueFromString(ValueOfPreset, 3)
                            If includeFilterField = "True" Then
                                IncludeParameterFilterCheckBox.Checked = True
                            Else
                                IncludeParameterFilterCheckBox.Checked = False
                            End If

                            FilterParameterTextBox.Text = GetSpecificValueFromString(ValueOfPreset, 4)
                            FilterByCompareTypeComboBox.Text = GetSpecificValueFromString(ValueOfPreset, 5)
                            FilterByValueTextBox.Text = GetSpecificValueFromString(ValueOfPreset, 6)


                            ' Any scope text other than "Type" or "Instance", including an empty
                            ' field, selects Either.
                            Dim scopeField As String = GetSpecificValueFromString(ValueOfPreset, 7)
                            If scopeField = "Type" Then
                                FilterByTypeRadioButton.Checked = True
                            ElseIf scopeField = "Instance" Then
                                FilterByInstanceRadioButton.Checked = True
                            Else
                                FilterByEitherRadioButton.Checked = True
                            End If

                            If runFilterField = "True" Then
                                RunFilterCheckBox.Checked = True
                            Else
                                RunFilterCheckBox.Checked = False
                            End If

                            Exit For

                        End If

                    End If
                End If

            Next

        Else
            'file does not exist.
        End If

    End Sub
    ''' <summary>
    ''' Splits on tabs and returns the field at MyIndex. The return type is not declared, so the
    ''' result is an Object holding a String. An index past the last field throws
    ''' IndexOutOfRangeException, so a line with fewer than eight fields fails here.
    ''' </summary>
    Public Function GetSpecificValueFromString(ByVal StringToParse As String, ByVal MyIndex As Integer)

        Dim MyParts() As String = StringToParse.Split(ControlChars.Tab)

        Return MyParts(MyIndex)

    End Function

    ''' <summary>
    ''' Removes the selected preset's key from the file, rebuilds the list from the file, and
    ''' selects the first remaining preset.
    ''' </summary>
    Private Sub DeleteButton_Click(sender As Object, e As EventArgs) Handles DeleteButton.Click

        If PresetsListBox.SelectedIndex >= 0 Then
        Else
            MsgBox("Please select a template.", MsgBoxStyle.ApplicationModal, "No Template Selected")
            Exit Sub
        End If

        Dim documentPath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        Dim AppDataFolderPath As String = documentPath & "\RFTools Files\"

        'make paths
        FileIO.FileSystem.CreateDirectory(AppDataFolderPath)


        Dim INIPathToWrite As String = AppDataFolderPath & "RFSettings.ini"

        ' The key is rebuilt the same way Save builds it; because matching is by substring, any
        ' other line containing the same "[key]=" text is removed as well.
        RemoveSettingFromIni(INIPathToWrite, "ParameterTransformerPreset:" & PresetsListBox.SelectedItem)

        Dim ListOfPresets As New List(Of String)
        ListOfPresets = GetListOfPTPresetsFromFile(INIPathToWrite)
        RemoveHandler PresetsListBox.SelectedIndexChanged, AddressOf PresetsListBox_SelectedIndexChanged
        PresetsListBox.Items.Clear()
        For Each apreset As String In ListOfPresets
            PresetsListBox.Items.Add(apreset)
        Next
        AddHandler PresetsListBox.SelectedIndexChanged, AddressOf PresetsListBox_SelectedIndexChanged

        ' Selecting index 0 raises SelectedIndexChanged, which reloads the detail controls from
        ' that preset. If no presets remain, the controls keep the deleted preset's values.
        If PresetsListBox.Items.Count > 0 Then
            PresetsListBox.SetSelected(0, True)
        End If

        MsgBox("Finished delete.", MsgBoxStyle.ApplicationModal, "Finished Delete")

    End Sub

End Class
