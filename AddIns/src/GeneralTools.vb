''' <summary>
''' Element, parameter and file helpers that the tools of this library share.
''' </summary>
Public Class GeneralTools
    ''' <summary>The categories of every open model that take project parameters, subcategories as "Parent: Sub".</summary>
    Public Function GetListofCategoriesAndSubcategories(MyApp As Autodesk.Revit.UI.UIApplication) As List(Of String)
        Dim CategoryList As New List(Of String)
        For Each CurrentDoc As Autodesk.Revit.DB.Document In MyApp.Application.Documents
            For Each RevitCategory As Autodesk.Revit.DB.Category In CurrentDoc.Settings.Categories
                If RevitCategory.Name.ToLower.Contains(".dwg") Then Continue For
                If RevitCategory.AllowsBoundParameters AndAlso Not CategoryList.Contains(RevitCategory.Name) Then CategoryList.Add(RevitCategory.Name)
                For Each RevitSubCategory As Autodesk.Revit.DB.Category In RevitCategory.SubCategories
                    If RevitSubCategory.AllowsBoundParameters AndAlso Not CategoryList.Contains(RevitCategory.Name & ": " & RevitSubCategory.Name) Then CategoryList.Add(RevitCategory.Name & ": " & RevitSubCategory.Name)
                Next
            Next
        Next
        Return CategoryList
    End Function

    ''' <summary>The category (or "Parent: Sub" subcategory) of that name in the first open model that has it, else Nothing.</summary>
    Public Function GetCategoryFromString(CurrentCategory As String, MyApp As Autodesk.Revit.UI.UIApplication) As Autodesk.Revit.DB.Category
        For Each CurrentDoc As Autodesk.Revit.DB.Document In MyApp.Application.Documents
            For Each RevitCategory As Autodesk.Revit.DB.Category In CurrentDoc.Settings.Categories
                If RevitCategory.Name = CurrentCategory Then Return RevitCategory
                For Each RevitSubCategory As Autodesk.Revit.DB.Category In RevitCategory.SubCategories
                    If RevitCategory.Name & ": " & RevitSubCategory.Name = CurrentCategory Then Return RevitSubCategory
                Next
            Next
        Next
        Return Nothing
    End Function

    ''' <summary>The operating unit (first OU of the user's directory entry) that picks the shared templates.</summary>
    Public Function GetOperatingUnit() As String
        Dim Ou = System.DirectoryServices.AccountManagement.UserPrincipal.Current.DistinguishedName.Split(","c).FirstOrDefault(Function(p) p.StartsWith("OU="))
        Return If(Ou Is Nothing, "", Ou.Substring(3))
    End Function

    Public Function GetMainCategoryString(Elem As Autodesk.Revit.DB.Element, Doc As Autodesk.Revit.DB.Document) As String
        Return If(Elem.Category Is Nothing, "", Elem.Category.Name)
    End Function

    ''' <summary>Family name of an instance or type, else the element's class name.</summary>
    Public Function GetFamilyStringFromElement(Elem As Autodesk.Revit.DB.Element, Doc As Autodesk.Revit.DB.Document) As String
        Dim ElemType = TryCast(If(TypeOf Elem Is Autodesk.Revit.DB.ElementType, Elem, Elem.Document.GetElement(Elem.GetTypeId())), Autodesk.Revit.DB.ElementType)
        Return If(ElemType IsNot Nothing AndAlso ElemType.FamilyName <> "", ElemType.FamilyName, Elem.GetType().Name)
    End Function

    Public Function GetTypeStringFromElement(Elem As Autodesk.Revit.DB.Element, Doc As Autodesk.Revit.DB.Document) As String
        Dim ElemType = Elem.Document.GetElement(Elem.GetTypeId())
        Return If(ElemType Is Nothing, Elem.Name, ElemType.Name)
    End Function

    ''' <summary>The "[Category]->Family-Type" text the linker shows and sorts by.</summary>
    Public Function GetFamilyNameAndTypeString(Elem As Autodesk.Revit.DB.Element, Doc As Autodesk.Revit.DB.Document) As String
        Return "[" & GetMainCategoryString(Elem, Doc) & "]->" & GetFamilyStringFromElement(Elem, Doc) & "-" & GetTypeStringFromElement(Elem, Doc)
    End Function

    ''' <summary>The parameters of the element's type (a family instance's symbol), or Nothing.</summary>
    Public Function GetTypeParameterSetIterator(Elem As Autodesk.Revit.DB.Element, Doc As Autodesk.Revit.DB.Document) As Autodesk.Revit.DB.ParameterSetIterator
        Dim ElemType = Elem.Document.GetElement(Elem.GetTypeId())
        Return If(ElemType Is Nothing, Nothing, ElemType.Parameters.GetEnumerator())
    End Function

    ''' <summary>
    ''' The value of a parameter (of the instance, the type or "Either", instance first), of a room or space
    ''' parameter ("Room: Name") or of a property ("Location.X", "[Category]->Family-Type"...) as text; "" when none.
    ''' </summary>
    Public Function GetParameterOrPropertyValue(Elem As Autodesk.Revit.DB.Element, Name As String, Doc As Autodesk.Revit.DB.Document, TypeInstanceOrEither As String, ActiveDoc As Autodesk.Revit.DB.Document) As String
        If Elem Is Nothing OrElse String.IsNullOrEmpty(Name) Then Return ""
        Dim Pt As Autodesk.Revit.DB.XYZ = Nothing, EndPt As Autodesk.Revit.DB.XYZ = Nothing
        If TypeOf Elem.Location Is Autodesk.Revit.DB.LocationPoint Then Pt = CType(Elem.Location, Autodesk.Revit.DB.LocationPoint).Point
        If TypeOf Elem.Location Is Autodesk.Revit.DB.LocationCurve Then
            Pt = CType(Elem.Location, Autodesk.Revit.DB.LocationCurve).Curve.GetEndPoint(0)
            EndPt = CType(Elem.Location, Autodesk.Revit.DB.LocationCurve).Curve.GetEndPoint(1)
        End If
        Select Case Name
            Case "Category" : Return GetMainCategoryString(Elem, Doc)
            Case "Family" : Return GetFamilyStringFromElement(Elem, Doc)
            Case "Type" : Return GetTypeStringFromElement(Elem, Doc)
            Case "Family and Type" : Return GetFamilyStringFromElement(Elem, Doc) & ": " & GetTypeStringFromElement(Elem, Doc)
            Case "[Category]->Family-Type" : Return GetFamilyNameAndTypeString(Elem, Doc)
            Case "ElementID" : Return Elem.Id.ToString()
            Case "GUID" : Return Elem.UniqueId
            Case "Element.Pinned" : Return Elem.Pinned.ToString()
            Case "Project.FilePath" : Return Doc.PathName
            Case "Location.X", "Location.Y", "Location.Z", "Location.EndPointX", "Location.EndPointY", "Location.EndPointZ"
                Dim P = If(Name.Contains("EndPoint"), EndPt, Pt)
                If P Is Nothing Then Return ""
                Return CStr(Math.Round(If(Name.EndsWith("X"), P.X, If(Name.EndsWith("Y"), P.Y, P.Z)), 6))
        End Select
        Dim Source As Autodesk.Revit.DB.Element = Elem
        If Name.StartsWith("Room: ") Or Name.StartsWith("Space: ") Then
            Dim Cat = If(Name.StartsWith("Room: "), Autodesk.Revit.DB.BuiltInCategory.OST_Rooms, Autodesk.Revit.DB.BuiltInCategory.OST_MEPSpaces)
            Name = Name.Substring(Name.IndexOf(": ") + 2)
            Source = If(Pt Is Nothing, Nothing, New Autodesk.Revit.DB.FilteredElementCollector(Doc).OfCategory(Cat).FirstOrDefault(Function(R) R.get_BoundingBox(Nothing) IsNot Nothing AndAlso
                R.get_BoundingBox(Nothing).Min.X <= Pt.X AndAlso Pt.X <= R.get_BoundingBox(Nothing).Max.X AndAlso R.get_BoundingBox(Nothing).Min.Y <= Pt.Y AndAlso Pt.Y <= R.get_BoundingBox(Nothing).Max.Y))
            If Source Is Nothing Then Return ""
        End If
        Dim Param As Autodesk.Revit.DB.Parameter = Nothing
        If TypeInstanceOrEither <> "Type" Then Param = Source.LookupParameter(Name)
        Dim SourceType = Source.Document.GetElement(Source.GetTypeId())
        If Param Is Nothing And TypeInstanceOrEither <> "Instance" AndAlso SourceType IsNot Nothing Then Param = SourceType.LookupParameter(Name)
        If Param Is Nothing OrElse Not Param.HasValue Then Return ""
        Select Case Param.StorageType
            Case Autodesk.Revit.DB.StorageType.String : Return Param.AsString()
            Case Autodesk.Revit.DB.StorageType.ElementId
                Dim Target = Source.Document.GetElement(Param.AsElementId())
                Return If(Target Is Nothing, Param.AsElementId().ToString(), Target.Name)
            Case Else : Return Param.AsValueString()
        End Select
    End Function

    ''' <summary>A parameter's value (of the instance, the type or "Either") as text, as GetParameterOrPropertyValue reads it.</summary>
    Public Function GetParameterValuebyName(Elem As Autodesk.Revit.DB.Element, Name As String, Doc As Autodesk.Revit.DB.Document, TypeInstanceOrEither As String) As String
        Return GetParameterOrPropertyValue(Elem, Name, Doc, TypeInstanceOrEither, Doc)
    End Function

    ''' <summary>
    ''' Sets the type's ("Type"), the instance's ("Instance") or both parameters named ParamNameToSet (whole name or
    ''' part of it, any case) to the text, converted to each parameter's storage. Returns "" or the report of the
    ''' first parameter that could not be set.
    ''' </summary>
    Public Function WriteElementParameters(Elem As Autodesk.Revit.DB.Element, TypeInstanceOrBoth As String, ExactNameMatch As Boolean, ParamNameToSet As String, ParamValueToSet As String, MyTransaction As Autodesk.Revit.DB.Transaction, MyDoc As Autodesk.Revit.DB.Document, TextPosition As String) As String
        Dim Targets As New List(Of Autodesk.Revit.DB.Element)
        If TypeInstanceOrBoth = "Type" Or TypeInstanceOrBoth = "Both" Then Targets.Add(Elem.Document.GetElement(Elem.GetTypeId()))
        If TypeInstanceOrBoth = "Instance" Or TypeInstanceOrBoth = "Both" Then Targets.Add(Elem)
        For Each Target In Targets.Where(Function(T) T IsNot Nothing)
            For Each Param As Autodesk.Revit.DB.Parameter In Target.Parameters
                If If(ExactNameMatch, UCase(Param.Definition.Name) = UCase(ParamNameToSet), UCase(Param.Definition.Name).Contains(UCase(ParamNameToSet))) Then
                    Try
                        Select Case Param.StorageType
                            Case Autodesk.Revit.DB.StorageType.Double : Param.Set(Autodesk.Revit.DB.UnitUtils.ConvertToInternalUnits(CDbl(ParamValueToSet), Param.GetUnitTypeId()))
                            Case Autodesk.Revit.DB.StorageType.Integer : Param.Set(CInt(ParamValueToSet))
                            Case Autodesk.Revit.DB.StorageType.ElementId : Param.Set(New Autodesk.Revit.DB.ElementId(CLng(ParamValueToSet)))
                            Case Else : Param.Set(ParamValueToSet)
                        End Select
                    Catch ex As Exception
                        Return "Could not set parameter '" & Param.Definition.Name & "' of " & Target.Name & " to '" & ParamValueToSet & "'.  It may be protected (grayed out) or of a different input type (" & Param.StorageType.ToString() & ")."
                    End Try
                End If
            Next
        Next
        Return ""
    End Function


    ''' <summary>The non-type elements whose own category is the one given.</summary>
    Public Function GetElementSetFromCategory(Doc As Autodesk.Revit.DB.Document, CategoryToFilter As Autodesk.Revit.DB.BuiltInCategory) As Autodesk.Revit.DB.ElementSet
        GetElementSetFromCategory = New Autodesk.Revit.DB.ElementSet
        For Each Elem In New Autodesk.Revit.DB.FilteredElementCollector(Doc).OfCategory(CategoryToFilter).WhereElementIsNotElementType().ToElements()
            If Elem.Category.Id.Value = CategoryToFilter Then GetElementSetFromCategory.Insert(Elem)
        Next
    End Function

    ''' <summary>Moves an unpinned element by the vector from PointA to PointB; False when it stays.</summary>
    Public Function MoveAtoB(Doc As Autodesk.Revit.DB.Document, Elem As Autodesk.Revit.DB.Element, PointA As Autodesk.Revit.DB.XYZ, PointB As Autodesk.Revit.DB.XYZ) As Boolean
        If Elem Is Nothing OrElse Elem.Pinned OrElse PointA.IsAlmostEqualTo(PointB) Then Return False
        Autodesk.Revit.DB.ElementTransformUtils.MoveElement(Doc, Elem.Id, PointB.Subtract(PointA))
        Return True
    End Function

    ''' <summary>A length in the project's length units, in feet.</summary>
    Public Function ConvertProjectUnitsToFeet(Value As Double, Doc As Autodesk.Revit.DB.Document) As Double
        Return Autodesk.Revit.DB.UnitUtils.ConvertToInternalUnits(Value, Doc.GetUnits().GetFormatOptions(Autodesk.Revit.DB.SpecTypeId.Length).GetUnitTypeId())
    End Function

    ''' <summary>A number typed with either "." or "," as decimal mark, read in the user's regional settings.</summary>
    Public Function RegionalConvertToDBLFromText(Text As String) As Double
        Dim Sep = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        Return Double.Parse(Text.Replace(If(Sep = ",", ".", ","), Sep), Globalization.CultureInfo.CurrentCulture)
    End Function

    ''' <summary>Turns off Access's macro security prompt (VBAWarnings = 1) for the Office versions in use.</summary>
    Public Sub ClearAccessWarnings()
        For Each Version In {"12.0", "14.0", "15.0", "16.0"}
            Using Key = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Microsoft\Office\" & Version & "\Access\Security")
                Key.SetValue("VBAWarnings", 1)
            End Using
        Next
    End Sub

    ''' <summary>The entity layout under which the project information keeps the shared files folder.</summary>
    Private Function ProjectFilesPathSchema() As Autodesk.Revit.DB.ExtensibleStorage.Schema
        Dim Guid As New Guid("DF0080CB-DA99-40DC-9415-E53F280AA1FD")
        If Autodesk.Revit.DB.ExtensibleStorage.Schema.Lookup(Guid) IsNot Nothing Then Return Autodesk.Revit.DB.ExtensibleStorage.Schema.Lookup(Guid)
        Dim Builder As New Autodesk.Revit.DB.ExtensibleStorage.SchemaBuilder(Guid)
        Builder.SetReadAccessLevel(Autodesk.Revit.DB.ExtensibleStorage.AccessLevel.Public)
        Builder.SetWriteAccessLevel(Autodesk.Revit.DB.ExtensibleStorage.AccessLevel.Vendor)
        Builder.SetVendorId("RUSH")
        Builder.AddSimpleField("RFSharedFilesPath", GetType(String))
        Builder.SetSchemaName("RFProjects")
        Return Builder.Finish()
    End Function

    ''' <summary>
    ''' The project's shared files folder, ending in "\": the folder stored in the project information, else the
    ''' central (or local) model's folder; when neither is there the user picks one, which is stored for all users.
    ''' </summary>
    Public Function GetOrSetCentralSharedFilesFolderPath(Doc As Autodesk.Revit.DB.Document) As String
        Dim ModelPath As String = Doc.PathName
        If Doc.IsWorkshared AndAlso Doc.GetWorksharingCentralModelPath IsNot Nothing Then ModelPath = Autodesk.Revit.DB.ModelPathUtils.ConvertModelPathToUserVisiblePath(Doc.GetWorksharingCentralModelPath)
        Dim FolderPath As String = Left(ModelPath, ModelPath.LastIndexOfAny({"\"c, "/"c}) + 1)
        Dim Stored As String = ""
        Dim Schema = ProjectFilesPathSchema()
        Dim Ent = Doc.ProjectInformation.GetEntity(Schema)
        If Ent IsNot Nothing AndAlso Ent.IsValid() Then Stored = If(Ent.Get(Of String)(Schema.GetField("RFSharedFilesPath")), "")
        If Stored = "" AndAlso Not IO.Directory.Exists(FolderPath) Then Stored = GetAndStoreUserSelectedProjectFilesPath(Doc)
        If Stored <> "" Then FolderPath = Stored.Replace("%UserProfile%", Environment.GetFolderPath(Environment.SpecialFolder.UserProfile))
        If FolderPath <> "" AndAlso Right(FolderPath, 1) <> "\" AndAlso Right(FolderPath, 1) <> "/" Then FolderPath &= "\"
        Return FolderPath
    End Function

    ''' <summary>
    ''' Lets the user pick a folder (a file dialog used as folder picker) and stores it in the project information,
    ''' with the user's profile folder written as %UserProfile%; returns what was stored, "" when cancelled.
    ''' </summary>
    Public Function GetAndStoreUserSelectedProjectFilesPath(Doc As Autodesk.Revit.DB.Document) As String
        Dim Dialog As New OpenFileDialog With {.CheckPathExists = True, .CheckFileExists = False, .ValidateNames = False, .FileName = "[CURRENT FOLDER]", .Filter = "Folders Only|Folders",
            .Title = "Set common folder path for storing project settings.  Choose one folder for all project users."}
        If Dialog.ShowDialog() <> DialogResult.OK Then Return ""
        Dim UserSelectedPath As String = New IO.FileInfo(Dialog.FileName).Directory.FullName.Replace(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "%UserProfile%")
        Using Trans As New Autodesk.Revit.DB.Transaction(Doc, "StoreProjectPath")
            Trans.Start()
            Try
                Dim Schema = ProjectFilesPathSchema()
                Dim Ent As New Autodesk.Revit.DB.ExtensibleStorage.Entity(Schema)
                Ent.Set(Of String)(Schema.GetField("RFSharedFilesPath"), UserSelectedPath)
                Doc.ProjectInformation.SetEntity(Ent)
            Catch ex As Exception
                MsgBox("Unable to store path information.  If this is the first time running the tools, try restarting Revit to correct the issue.  If you continue to receive this message, contact support.", MsgBoxStyle.ApplicationModal, "Unable To Store")
            End Try
            Trans.Commit()
        End Using
        Return UserSelectedPath
    End Function

End Class
