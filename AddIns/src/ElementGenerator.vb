Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports System.Windows.Forms

Public Class ElementGenerator
    Dim HasCancelled As Boolean = False

    '==============================================
    ' these 2 public structures are used to hold 
    ' layout information and the element to be generated
    '==============================================
    Public Structure LocationInformation
        Public Property LocationType As String
        Public Property StartPoint As XYZ
        Public Property EndPoint As XYZ
        Public Property CurvePointsString As String
        Public Property SourceVectorDirection As XYZ
    End Structure

    Public Structure ElementToGenerate
        Public Property LocationType As String
        Public Property StartPoint As XYZ
        Public Property EndPoint As XYZ
        Public Property CurvePointsString As String
        Public Property HostingType As String
        Public Property LevelOffset As Double
        Public Property RotationVector As XYZ
        Public Property ParameterToSet As String
        Public Property ParameterValue As String
    End Structure

    ' Data retrieval objects
    Dim revit As ExternalCommandData
    Dim MyDoc As Document
    Dim MyApp As UIApplication
    Dim MyUIDoc As UIDocument
    Dim DoneInitializing As Boolean

    ''' <summary>
    ''' Requires an open active document, because the document is read through ActiveUIDocument
    ''' before any control exists. The category list comes from every open document, but family
    ''' types are later collected only from this active one.
    ''' </summary>
    Public Sub New(ByVal RevitData As ExternalCommandData)
        revit = RevitData

        MyApp = revit.Application
        MyUIDoc = MyApp.ActiveUIDocument
        MyDoc = MyApp.ActiveUIDocument.Document
        ' The flag stays False while the designer builds the controls and becomes True once they
        ' exist.
        DoneInitializing = False
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        DoneInitializing = True

        Dim tList As New List(Of String)
        tList = GetListofCategoriesAndSubcategories()
        CategoriesComboBox.Items.Clear()
        CategoriesComboBox.Items.AddRange(tList.ToArray)
        If CategoriesComboBox.Items.Count > 0 Then
            ' CategoriesComboBox is Sorted, so index 0 is the alphabetically first name. Setting
            ' it raises SelectedIndexChanged, which fills FamilyTypeComboBox before the form is
            ' shown.
            CategoriesComboBox.SelectedIndex = 0 ' this will trigger a filtered list and selection
        End If
    End Sub

    ''' <summary>
    ''' return a list of categories in the project
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>list has been sorted</remarks>
    Private Function GetListofCategoriesAndSubcategories() As List(Of String)
        Dim tList As New List(Of String)
        ' list categories
        For Each Doc In MyApp.Application.Documents
            ' The same category usually appears in each open document, so names are added only if
            ' not yet present. This keeps one entry per name across all documents.
            For Each cat As Category In CType(Doc, Document).Settings.Categories
                Try
                    Dim n As String = cat.Name
                    ' The check ignores case, so a category named "Plan.DWG" is skipped along with
                    ' all its subcategories.
                    If n.ToLower.Contains(".dwg") Then
                        Continue For ' skip CAD stuff
                    End If
                    If Not tList.Contains(n) Then tList.Add(n)
                    ' And get the subcategories too
                    For Each subcat As Category In cat.SubCategories
                        Try
                            ' Subcategories are stored as "Parent: Sub", for example "Doors:
                            ' Frame". GetCategoryFromString rebuilds exactly this format to find
                            ' the Category again.
                            If Not tList.Contains(n & ": " & subcat.Name) Then tList.Add(n & ": " & subcat.Name)
                        Catch ex As Exception
                            Dim msg As String = ""
                        End Try
                    Next
                Catch ex As Exception
                    Dim msg As String = ""
                End Try
            Next
        Next
        Return tList
    End Function

    Private Sub ElementGenerator_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
    End Sub

    Private Sub CategoriesComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CategoriesComboBox.SelectedIndexChanged
        ' filter the family type combo box list
        FilterFamilyTypeList()
    End Sub

    Private Sub FilterFamilyTypeList()
        FamilyTypeComboBox.Items.Clear()
        ' If no category matches the text, ActiveCategory is Nothing. Reading its Id inside the
        ' Try then throws, so the user sees the message box and the type list stays empty.
        Dim ActiveCategory As Category = GetCategoryFromString(CategoriesComboBox.Text)
        Dim res As ICollection(Of Element)
        Dim FamilyTypeNames() As String
        Dim n As Integer = 0
        Try
            Dim initialfilter = New FilteredElementCollector(MyDoc)
            Dim SecondFilter = New ElementCategoryFilter(ActiveCategory.Id)
            ' The class filter keeps type elements only, so placed instances of the category are
            ' left out.
            Dim ThirdFilter = New ElementClassFilter(GetType(ElementType))
            Dim combinedfilter = New LogicalAndFilter(SecondFilter, ThirdFilter)
            res = initialfilter.WherePasses(combinedfilter).ToElements
        Catch ex As Exception
            MsgBox("Unable to filter selected category.")
            Exit Sub
        End Try

        For Each fs As Element In res
            Dim FamSymb As FamilySymbol
            ' Only loadable family types are FamilySymbol. Other types in the category, such as
            ' wall types, are skipped.
            FamSymb = TryCast(fs, FamilySymbol)
            If FamSymb Is Nothing Then
                Continue For ' not a family symbol
            End If
            ' The array grows by one slot for each match and keeps its earlier entries. With no
            ' matches it stays Nothing, which is what the check below tests.
            ReDim Preserve FamilyTypeNames(n)
            ' A family named "Desk" with a type "1500x750" is listed as "[Desk]1500x750".
            FamilyTypeNames(n) = "[" & FamSymb.Family.Name & "]" & FamSymb.Name
            n += 1
        Next
        If FamilyTypeNames Is Nothing Then
            FamilyTypeComboBox.Text = ""
        Else
            FamilyTypeComboBox.Items.AddRange(FamilyTypeNames)
            ' The list is Sorted, so the first entry in alphabetical order is selected.
            FamilyTypeComboBox.SelectedIndex = 0
        End If

    End Sub

    Private Function GetCategoryFromString(ByVal CurrentCategory As String) As Category
        Dim tCat As Category = Nothing
        ' attempt to get a category
        For Each Doc In MyApp.Application.Documents
            ' Documents are searched in collection order and the first match is returned. The
            ' Category object may therefore belong to a document other than the one
            ' FilterFamilyTypeList collects from.
            For Each cat As Category In CType(Doc, Document).Settings.Categories
                Try
                    If cat.Name = CurrentCategory Then
                        tCat = cat
                        Return tCat
                    Else
                        ' let's check if the 'current name' is in fact a subcategory of the parent
                        For Each subcat As Category In cat.SubCategories
                            Try
                                ' A name such as "Doors: Frame" never equals a parent's own name,
                                ' so it is only found here by comparing the rebuilt "Parent: Sub"
                                ' string.
                                If cat.Name & ": " & subcat.Name = CurrentCategory Then
                                    tCat = subcat
                                    Return tCat
                                End If
                            Catch ex As Exception
                                Dim msg As String = ""
                            End Try
                        Next
                    End If
                Catch ex As Exception
                    Dim msg As String = ""
                End Try
            Next
        Next
        ' Reached only when no category or subcategory matched, and then it returns Nothing.
        Return tCat
    End Function


End Class
