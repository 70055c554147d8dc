Imports System.ComponentModel
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

Public Class CategorySelector
    'This form is for selecting categories the selected project parameter applies to.
    Private SelectedCategoriesList As IList(Of Category) = New List(Of Category)
    Private revit As ExternalCommandData
    Private MyApp As UIApplication
    Private MyUIDoc As UIDocument
    Private MyDoc As Document

    ''' <summary>
    ''' Hidden keeps the designer from serializing this property into InitializeComponent. The
    ''' getter hands out the form's own list, so the caller sees what OK added or Cancel cleared.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property SelectedCategories As IList(Of Category)
        Set(value As IList(Of Category))
        End Set
        Get
            Return SelectedCategoriesList
        End Get
    End Property


    ''' <summary>
    ''' Needs an active UI document, because the categories are read through ActiveUIDocument.
    ''' ParamLabelString replaces the "All Parameters" heading text.
    ''' </summary>
    Public Sub New(ByVal ReceivedApp As UIApplication, ByVal ParamLabelString As String)

        ' This call is required by the designer.
        InitializeComponent()
        MyApp = ReceivedApp
        MyUIDoc = MyApp.ActiveUIDocument
        MyDoc = MyApp.ActiveUIDocument.Document
        CurrentParamLabel.Text = ParamLabelString
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Clears before filling so a reload cannot duplicate entries; the list box is Sorted, so
    ''' entries show alphabetically whatever order GetListofCategoriesAndSubcategories returns them
    ''' in.
    ''' </summary>
    Private Sub CategorySelector_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        CategoryCheckedListBox.Items.Clear()
        Dim CategoryList As List(Of String) = GetListofCategoriesAndSubcategories()
        CategoryCheckedListBox.Items.AddRange(CategoryList.ToArray)
        'Translate this userform into the current locale's language
        Try
            ' A translation failure only shows a message box, and the category list stays filled.
            TranslateThisForm(Me, True) ' run the translation routine
        Catch ex As Exception
            Dim Response As String = "Unable to load Language Translations: " & ex.Message
            MsgBox(Response, MsgBoxStyle.OkOnly, "Language Translation Error")
        End Try
    End Sub

    ''' <summary>
    ''' Turns each checked display string back into a Category through GetCategoryFromString and
    ''' adds the ones found to the list that SelectedCategories returns; strings that match nothing
    ''' are skipped.
    ''' </summary>
    Private Sub OKButton_Click(sender As Object, e As EventArgs) Handles OKButton.Click
        'Gather all checked boxes and add them to the final list
        Dim RevitCategories As Categories = MyDoc.Settings.Categories
        For Each Item As String In CategoryCheckedListBox.CheckedItems
            Dim tempCategory = GetCategoryFromString(Item)
            If tempCategory IsNot Nothing Then
                SelectedCategoriesList.Add(tempCategory)
            End If
        Next

        Me.Close()
    End Sub

    ''' <summary>
    ''' Walks every open document and collects display names: top-level names alone, subcategories
    ''' as "Parent: Sub". Because Contains is checked before each Add, a name shared by two open
    ''' models, such as "Walls", gives one entry. If a parent does not allow bound parameters, it is
    ''' left out, but its subcategories are still tested. An exception while reading a category
    ''' skips the rest of that category.
    ''' </summary>
    Private Function GetListofCategoriesAndSubcategories() As List(Of String)
        Dim CategoryList As New List(Of String)
        For Each CurrentDoc As Document In MyApp.Application.Documents
            For Each RevitCategory As Category In CurrentDoc.Settings.Categories
                Try
                    'Ignore all categories that refer to a DWG import
                    Dim CategoryName As String = RevitCategory.Name
                    ' The match ignores case, so a category named "Plan.DWG" lowercases to
                    ' "plan.dwg" and is skipped together with all its subcategories.
                    If CategoryName.ToLower.Contains(".dwg") Then Continue For
                    'If the top level category is not already assigned add it to the list
                    If Not CategoryList.Contains(CategoryName) Then
                        If RevitCategory.AllowsBoundParameters Then
                            CategoryList.Add(CategoryName)
                        End If
                    End If
                    'now get a list of the subcategories for each top level category
                    For Each RevitSubCategory As Category In RevitCategory.SubCategories
                        If RevitSubCategory.AllowsBoundParameters Then
                            Try
                                If Not CategoryList.Contains(CategoryName & ": " & RevitSubCategory.Name) Then
                                    CategoryList.Add(CategoryName & ": " & RevitSubCategory.Name)
                                End If
                            Catch ex As Exception
                                Dim name As String = ""
                            End Try
                        End If
                    Next
                Catch ex As Exception
                    Dim qname As String = ""
                End Try
            Next
        Next

        Return CategoryList
    End Function

    ''' <summary>
    ''' Rebuilds the same "Parent: Sub" strings the list was built from and returns the first match.
    ''' Documents are searched in enumeration order, and each category's own name is tested before
    ''' its subcategories. So when several open models share a name, the Category comes from the
    ''' first document that has it. Returns Nothing if no document matches.
    ''' </summary>
    Private Function GetCategoryFromString(ByVal CurrentCategory As String) As Category
        'This function is designed to find the matching category, or subcategory for the name found in the category listbox.
        Dim CategoryReply As Category = Nothing
        For Each CurrentDoc As Document In MyApp.Application.Documents
            For Each RevitCategory As Category In CurrentDoc.Settings.Categories
                Try
                    'If the category name matches the string, return the category
                    If RevitCategory.Name = CurrentCategory Then
                        CategoryReply = RevitCategory
                        Return CategoryReply
                    End If
                    'Look for subcategories to match
                    For Each RevitSubCategory As Category In RevitCategory.SubCategories
                        Try
                            ' Uses the same ": " separator as the list builder; if either changes
                            ' alone, no subcategory will ever match.
                            If RevitCategory.Name & ": " & RevitSubCategory.Name = CurrentCategory Then
                                CategoryReply = RevitSubCategory
                                Return CategoryReply
                            End If
                        Catch ex As Exception
                            Dim name As String = ""
                        End Try
                    Next
                Catch ex As Exception
                    Dim qname As String = ""
                End Try
            Next
        Next
        Return CategoryReply
    End Function

    ''' <summary>
    ''' Empties the list so the caller reads no categories after a cancel.
    ''' </summary>
    Private Sub CancelButton_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        SelectedCategoriesList.Clear()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Sets each item by index; the loop does nothing on an empty list because the upper bound is
    ''' -1.
    ''' </summary>
    Private Sub CheckAllButton_Click(sender As Object, e As EventArgs) Handles CheckAllButton.Click
        'Check all boxes in the Category list 
        For i As Integer = 0 To CategoryCheckedListBox.Items.Count - 1
            CategoryCheckedListBox.SetItemChecked(i, True)
        Next i
    End Sub

    ''' <summary>
    ''' Unchecks by index in the same way as CheckAllButton_Click.
    ''' </summary>
    Private Sub CheckNoneButton_Click(sender As Object, e As EventArgs) Handles CheckNoneButton.Click
        'UnCheck all boxes in the Category list 
        For i As Integer = 0 To CategoryCheckedListBox.Items.Count - 1
            CategoryCheckedListBox.SetItemChecked(i, False)
        Next i
    End Sub
End Class
