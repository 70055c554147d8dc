// Stand-in for the host API's Document: an in-memory store of elements, read from and written back to a plain XML
// model file (<model><element id class category name type level selected ...>, with <point>, <curve>, <box> and
// <param> children, and <pick> entries that answer the user's picks in turn).
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Xml.Linq;
namespace Autodesk.Revit.DB
{
    public class Document : IDisposable
    {
        internal readonly SortedDictionary<long, Element> Elements = new SortedDictionary<long, Element>();
        internal readonly Queue<XElement> Picks = new Queue<XElement>();
        internal Transaction OpenTransaction;
        long LastId;
        internal XElement Original;
        internal XElement Extra = new XElement("extra");
        public Document(ApplicationServices.Application application) { Application = application; }
        public ApplicationServices.Application Application { get; }
        public string Title { get; set; } = "";
        public string PathName { get; internal set; } = "";
        internal string ModelFile;
        public bool IsFamilyDocument { get; internal set; }
        public bool IsWorkshared { get; internal set; }
        public bool IsLinked { get; internal set; }
        public bool IsModifiable => OpenTransaction != null;
        public bool IsModified { get; internal set; }
        public bool IsReadOnly => false;
        internal long ActiveViewId = -1;
        public View ActiveView => GetElement(new ElementId(ActiveViewId)) as View;
        public Element GetElement(ElementId id) => id != null && Elements.TryGetValue(id.Value, out var e) ? e : null;
        public Element GetElement(Reference reference) => GetElement(reference.ElementId);
        public Element GetElement(string uniqueId) => Elements.Values.FirstOrDefault(e => e.UniqueId == uniqueId);
        public ICollection<ElementId> Delete(ElementId id)
        {
            CheckModifiable();
            var gone = new List<ElementId>();
            if (Elements.TryGetValue(id.Value, out var removed) && Elements.Remove(id.Value))
            {
                gone.Add(id);
                // With an element go what it owns or hosts, the instances of a type and the types of a family.
                foreach (var dep in Elements.Values.Where(e => e.OwnerViewId == id || e.GetDouble("host") == id.Value || e.TypeIdValue == id || (removed is Family && e is FamilySymbol s && s.FamilyName == removed.name)).Select(e => e.Id).ToList())
                    gone.AddRange(Delete(dep));
            }
            return gone;
        }
        public ICollection<ElementId> Delete(ICollection<ElementId> ids) => ids.ToList().SelectMany(Delete).ToList();
        public Creation.Document Create => new Creation.Document(this);
        PrintManager printManager;
        public PrintManager PrintManager => printManager ?? (printManager = new PrintManager(this));
        public ModelPath GetWorksharingCentralModelPath() => IsWorkshared ? new ModelPath(PathName) : null;
        public void SetDefaultFamilyTypeId(ElementId familyCategoryId, ElementId familyTypeId)
        {
            CheckModifiable();
            Extra.Elements("defaultType").Where(x => (string)x.Attribute("category") == familyCategoryId.ToString()).Remove();
            Extra.Add(new XElement("defaultType", new XAttribute("category", familyCategoryId), new XAttribute("type", familyTypeId)));
        }
        /// <summary>Loads a family file (a model file whose FamilySymbols are the family's types), or only the type named.</summary>
        public bool LoadFamily(string filename, IFamilyLoadOptions familyLoadOptions, out Family family) => LoadTypes(filename, null, familyLoadOptions, out family) != null;
        public bool LoadFamily(string filename) => LoadFamily(filename, null, out _);
        public bool LoadFamilySymbol(string filename, string name, IFamilyLoadOptions familyLoadOptions, out FamilySymbol symbol)
        {
            symbol = LoadTypes(filename, name, familyLoadOptions, out _)?.FirstOrDefault();
            return symbol != null;
        }
        List<FamilySymbol> LoadTypes(string file, string typeName, IFamilyLoadOptions options, out Family family)
        {
            CheckModifiable();
            var name = Path.GetFileNameWithoutExtension(file);
            family = Elements.Values.OfType<Family>().FirstOrDefault(f => f.Name == name);
            if (!File.Exists(file) || (family != null && (options == null || !options.OnFamilyFound(true, out _)))) return null;
            var types = Load(Application, file).Elements.Values.OfType<FamilySymbol>().Where(t => typeName == null || t.Name == typeName).ToList();
            if (family == null && types.Count > 0) family = AddElement(new Family(), types[0].Bic, name);
            return types.Select(t => Elements.Values.OfType<FamilySymbol>().FirstOrDefault(x => x.FamilyName == name && x.Name == t.Name)
                ?? AddElement(new FamilySymbol { Data = { ["familyName"] = name, ["active"] = "false" } }, t.Bic, t.Name)).ToList();
        }
        /// <summary>Writes the views to PDF: one file when combined, else one per view; the options name the file of a
        /// combined export or of a single view, the views name the others.</summary>
        public bool Export(string folder, IList<ElementId> viewIds, PDFExportOptions options)
        {
            var views = viewIds.Select(GetElement).Where(v => v != null).ToList();
            foreach (var part in options.Combine ? new[] { views } : views.Select(v => new List<Element> { v }).ToArray())
            {
                var file = Path.Combine(folder, (!string.IsNullOrEmpty(options.FileName) && (options.Combine || views.Count == 1) ? options.FileName : part[0].Name) + ".pdf");
                File.WriteAllText(file, "%PDF-1.4\n% " + string.Join(", ", part.Select(v => v.Name)) + "\n%%EOF\n");
                Console.WriteLine("Exported PDF: " + file);
            }
            return views.Count > 0;
        }
        public FamilyManager FamilyManager => IsFamilyDocument ? new FamilyManager(this) : null;
        public BindingMap ParameterBindings => new BindingMap(this);
        public Settings Settings => new Settings(this);
        /// <summary>The project information element (every model has one: see Load).</summary>
        public ProjectInfo ProjectInformation => Elements.Values.OfType<ProjectInfo>().FirstOrDefault();
        static bool Holds(Element e, XYZ p) => p != null && e.Box != null && e.Box.Min.X <= p.X && p.X <= e.Box.Max.X && e.Box.Min.Y <= p.Y && p.Y <= e.Box.Max.Y && e.Box.Min.Z <= p.Z && p.Z < e.Box.Max.Z;
        public Architecture.Room GetRoomAtPoint(XYZ point, Phase phase = null) => Elements.Values.OfType<Architecture.Room>().FirstOrDefault(r => Holds(r, point));
        public Mechanical.Space GetSpaceAtPoint(XYZ point, Phase phase = null) => Elements.Values.OfType<Mechanical.Space>().FirstOrDefault(r => Holds(r, point));
        /// <summary>Closes the model, writing it to its file first when asked to and it was changed.</summary>
        public bool Close(bool saveModified)
        {
            if (OpenTransaction != null) throw new Exceptions.InvalidOperationException("The document has an open transaction.");
            if (saveModified && IsModified) { SaveModel(); IsModified = false; }
            Application.Open.Remove(this);
            return true;
        }
        public bool Close() => Close(true);
        public void Save(SaveOptions options) { SaveModel(); IsModified = false; }
        /// <summary>Writes the model to another file, which it stands in from then on.</summary>
        public void SaveAs(string filepath, SaveAsOptions options)
        {
            if (File.Exists(filepath) && options?.OverwriteExistingFile != true) throw new Exceptions.InvalidOperationException("The file already exists: " + filepath);
            ModelFile = PathName = Path.GetFullPath(filepath);
            Title = Path.GetFileNameWithoutExtension(filepath);
            SaveModel();
            IsModified = false;
        }
        /// <summary>Imports a CAD file: an ImportInstance named after the file, drawn in the view.</summary>
        public bool Import(string file, DWGImportOptions options, View pDBView, out ElementId elementId)
        {
            var i = AddElement(new ImportInstance(), BuiltInCategory.INVALID, Path.GetFileName(file));
            i.OwnerViewId = pDBView?.Id ?? ElementId.InvalidElementId;
            elementId = i.Id;
            return true;
        }
        /// <summary>Writes an NWC stand-in: a text file that says which model, scope, view and settings were exported.</summary>
        public bool Export(string folder, string name, NavisworksExportOptions options)
        {
            var file = Path.Combine(folder, name);
            var view = options.ExportScope == NavisworksExportScope.View ? GetElement(options.ViewId)?.Name : null;
            File.WriteAllText(file, $"NWC export of {Title}\nscope: {options.ExportScope}{(view == null ? "" : " " + view)}\ncoordinates: {options.Coordinates}\n" +
                $"split by level: {options.DivideFileIntoLevels}\nlinks: {options.ExportLinks}\nelements: {Elements.Values.Count(e => !(e is ElementType) && !(e is View))}\n");
            Console.WriteLine("Exported NWC: " + file);
            return true;
        }
        /// <summary>A central model's id: the same for every copy that names the same central file.</summary>
        public Guid WorksharingCentralGUID => IsWorkshared ? new Guid(System.Security.Cryptography.MD5.Create().ComputeHash(System.Text.Encoding.UTF8.GetBytes(PathName))) : Guid.Empty;
        /// <summary>Cloud models are those whose path is a cloud address ("BIM 360://...").</summary>
        public bool IsModelInCloud => PathName.Contains("://");
        public ModelPath GetCloudModelPath() => IsModelInCloud ? new ModelPath(PathName) : throw new Exceptions.InvalidOperationException("The model is not in the cloud.");
        /// <summary>Writes the model to its file and, for a local copy, to its central model too; prints the sync.</summary>
        public void SynchronizeWithCentral(TransactWithCentralOptions transactOptions, SynchronizeWithCentralOptions syncOptions)
        {
            if (!IsWorkshared) throw new Exceptions.InvalidOperationException("The document is not workshared.");
            Save(null);
            if (File.Exists(PathName) && Path.GetFullPath(PathName) != ModelFile) ToXml().Save(PathName);
            Console.WriteLine("Synchronized with central: " + PathName);
        }
        /// <summary>Opens the family's model file (named by the Family element) as a family document.</summary>
        public Document EditFamily(Family loadedFamily)
        {
            if (OpenTransaction != null) throw new Exceptions.InvalidOperationException("EditFamily cannot be called during a transaction.");
            if (string.IsNullOrEmpty(loadedFamily?.File)) throw new Exceptions.ArgumentException("The family cannot be edited (it has no family file).");
            var doc = Application.OpenDocumentFile(Path.Combine(Path.GetDirectoryName(ModelFile ?? PathName) ?? "", loadedFamily.File));
            doc.IsFamilyDocument = true;
            return doc;
        }
        /// <summary>
        /// Loads this family document into the project: the family's model file (which stands for the project's copy
        /// of the family) is written, and the family's types and instances get its parameters, with each type's values.
        /// </summary>
        public Family LoadFamily(Document targetDocument, IFamilyLoadOptions familyLoadOptions)
        {
            if (!IsFamilyDocument) throw new Exceptions.InvalidOperationException("Only a family document can be loaded into a project.");
            var family = targetDocument.Elements.Values.OfType<Family>().FirstOrDefault(f => f.File != null && Path.GetFullPath(Path.Combine(Path.GetDirectoryName(targetDocument.ModelFile ?? targetDocument.PathName) ?? "", f.File)) == ModelFile);
            var overwrite = false;
            if (family != null && familyLoadOptions != null && !familyLoadOptions.OnFamilyFound(true, out overwrite)) return null;
            SaveModel(); IsModified = false;
            if (family == null) return null;
            var fm = FamilyManager;
            var t = new Transaction(targetDocument, "Load Family"); t.Start();
            foreach (var symbol in targetDocument.Elements.Values.OfType<FamilySymbol>().Where(s => s.FamilyName == family.Name).ToList())
            {
                var ftype = fm.Types.FirstOrDefault(x => x.Name == symbol.Name) ?? fm.CurrentType;
                foreach (FamilyParameter fp in fm.Parameters)
                    foreach (var e in fp.IsInstance ? targetDocument.Elements.Values.Where(i => i.GetTypeId() == symbol.Id).ToList() : new List<Element> { symbol })
                    {
                        var p = e.LookupParameter(fp.Definition.Name);
                        if (p == null) { p = e.AddParameter(fp.Definition.Name, fp.StorageType); if (fp.IsShared) { p.IsShared = true; p.GUID = fp.GUID; } }
                        if (ftype != null && ftype.HasValue(fp) && (!fp.IsInstance || overwrite || !p.HasValue)) p.Load(ftype.Raw(fp));
                    }
            }
            t.Commit();
            return family;
        }
        /// <summary>The model's site (its ProjectLocation element, else one at the internal origin).</summary>
        public ProjectLocation ActiveProjectLocation => Elements.Values.OfType<ProjectLocation>().FirstOrDefault() ?? new ProjectLocation { Document = this, name = "Internal" };
        /// <summary>Writes one picture per view, named as the host does ("FilePath - Floor Plan - Level 1.png"; sheets with their number).</summary>
        public void ExportImage(ImageExportOptions options)
        {
            foreach (var v in options.Views.Select(GetElement).OfType<View>())
            {
                var kind = System.Text.RegularExpressions.Regex.Replace(v.ViewType == ViewType.DrawingSheet ? "Sheet" : v.ViewType.ToString(), "(?<=[a-z])(?=[A-Z])", " ");
                var file = options.FilePath + " - " + kind + " - " + (v is ViewSheet sheet ? sheet.SheetNumber + " - " : "") + v.Name.Replace(".", "-").Replace("*", "-") + ".png";
                using (var bmp = new System.Drawing.Bitmap(options.PixelSize, options.PixelSize * 3 / 4))
                using (var g = System.Drawing.Graphics.FromImage(bmp))
                {
                    g.Clear(System.Drawing.Color.White);
                    g.DrawString(v.Name, System.Drawing.SystemFonts.DefaultFont, System.Drawing.Brushes.Black, 10, 10);
                    using (var png = File.Create(file)) bmp.Save(png, System.Drawing.Imaging.ImageFormat.Png);
                }
                Console.WriteLine("Exported image: " + file);
            }
        }
        public void Regenerate() { }
        public Units GetUnits() => new Units { LengthUnit = (string)Extra.Attribute("lengthUnit") };
        public void Dispose() { }

        internal void CheckModifiable()
        {
            if (OpenTransaction == null) throw new Exceptions.ModificationOutsideTransactionException();
            IsModified = true;
        }
        internal T AddElement<T>(T e, BuiltInCategory category, string name) where T : Element
        {
            CheckModifiable();
            e.Document = this;
            // As the host, an id is never given twice, not even the id of a deleted element.
            LastId = Math.Max(LastId, Elements.Count == 0 ? 0 : Elements.Keys.Max());
            e.Id = new ElementId(++LastId);
            e.Bic = category;
            e.name = name ?? "";
            Elements[e.Id.Value] = e;
            return e;
        }
        internal IEnumerable<ElementId> SelectedIds => Elements.Values.Where(e => e.Selected).Select(e => e.Id);
        internal XElement NextPick(string kind)
        {
            if (Picks.Count == 0 || (string)Picks.Peek().Attribute("type") != kind)
                throw new Exceptions.OperationCanceledException();
            return Picks.Dequeue();
        }

        static readonly string[] Known = { "id", "class", "category", "name", "type", "level", "selected", "view" };
        internal static Document Load(ApplicationServices.Application app, string file)
        {
            var doc = new Document(app) { ModelFile = Path.GetFullPath(file) };
            doc.Read(XElement.Load(file));
            // A model file without project information gets it as it is opened, under the lowest free id.
            var free = Enumerable.Range(1, int.MaxValue).First(i => !doc.Elements.ContainsKey(i));
            if (doc.ProjectInformation == null) doc.Elements[free] = new ProjectInfo { Document = doc, Id = new ElementId(free), Bic = BuiltInCategory.OST_ProjectInformation, name = "Project Information" };
            doc.Original = doc.ToXml();
            return doc;
        }
        internal void Read(XElement root)
        {
            Elements.Clear(); Picks.Clear();
            Title = (string)root.Attribute("title") ?? Path.GetFileNameWithoutExtension(ModelFile ?? "Project1");
            PathName = (string)root.Attribute("path") ?? ModelFile ?? "";
            IsWorkshared = (string)root.Attribute("workshared") == "true";
            IsFamilyDocument = (string)root.Attribute("family") == "true";
            ActiveViewId = (long?)root.Attribute("activeView") ?? -1;
            Extra = new XElement(root.Element("extra") ?? new XElement("extra"));
            foreach (var x in root.Elements("element"))
            {
                var e = (Element)Activator.CreateInstance(ClassOf((string)x.Attribute("class") ?? "Element"), true);
                e.Document = this;
                e.Id = new ElementId((long)x.Attribute("id"));
                e.name = (string)x.Attribute("name") ?? "";
                var cat = (string)x.Attribute("category");
                if (cat != null) e.Bic = (BuiltInCategory)Enum.Parse(typeof(BuiltInCategory), cat);
                e.TypeIdValue = new ElementId((long?)x.Attribute("type") ?? -1);
                e.LevelId = new ElementId((long?)x.Attribute("level") ?? -1);
                e.OwnerViewId = new ElementId((long?)x.Attribute("view") ?? -1);
                e.Selected = (string)x.Attribute("selected") == "true";
                foreach (var a in x.Attributes().Where(a => !Known.Contains(a.Name.LocalName))) e.Data[a.Name.LocalName] = a.Value;
                var pt = x.Element("point");
                if (pt != null) e.location = new LocationPoint(XYZ.Parse((string)pt.Attribute("xyz"))) { Owner = e, Rotation = (double?)pt.Attribute("rotation") ?? 0 };
                var cv = x.Element("curve");
                if (cv != null) e.location = new LocationCurve(Line.CreateBound(XYZ.Parse((string)cv.Attribute("start")), XYZ.Parse((string)cv.Attribute("end")))) { Owner = e };
                var bx = x.Element("box");
                if (bx != null) e.Box = new BoundingBoxXYZ { Min = XYZ.Parse((string)bx.Attribute("min")), Max = XYZ.Parse((string)bx.Attribute("max")) };
                foreach (var p in x.Elements("param"))
                {
                    var bip = (string)p.Attribute("bip");
                    var st = (StorageType)Enum.Parse(typeof(StorageType), (string)p.Attribute("storage") ?? "String");
                    var prm = e.AddParameter((string)p.Attribute("name") ?? bip, st, null, bip == null ? BuiltInParameter.INVALID : (BuiltInParameter)Enum.Parse(typeof(BuiltInParameter), bip));
                    prm.Load(p.IsEmpty && st != StorageType.String ? null : p.Value);
                    prm.IsReadOnly = (string)p.Attribute("readonly") == "true";
                    var guid = (string)p.Attribute("guid");
                    if (guid != null) { prm.IsShared = true; prm.GUID = new Guid(guid); }
                }
                (e as ViewSheet)?.AddDefaults();
                Elements[e.Id.Value] = e;
            }
            foreach (var p in root.Elements("pick")) Picks.Enqueue(p);
            LastId = Elements.Count == 0 ? 0 : Elements.Keys.Max();
        }
        static Type ClassOf(string name)
        {
            var types = typeof(Element).Assembly.GetTypes().Where(t => t.Namespace.StartsWith("Autodesk.Revit.DB") && typeof(Element).IsAssignableFrom(t));
            return types.FirstOrDefault(t => t.FullName == "Autodesk.Revit.DB." + name) ?? types.First(t => t.Name == name);
        }
        static string Text(XYZ p) => p?.ToString();
        internal XElement ToXml()
        {
            var root = new XElement("model", new XAttribute("title", Title), new XAttribute("path", PathName));
            if (IsWorkshared) root.Add(new XAttribute("workshared", "true"));
            if (IsFamilyDocument) root.Add(new XAttribute("family", "true"));
            if (ActiveViewId != -1) root.Add(new XAttribute("activeView", ActiveViewId));
            foreach (var e in Elements.Values)
            {
                var ns = e.GetType().Namespace.Replace("Autodesk.Revit.DB", "").TrimStart('.');
                var x = new XElement("element", new XAttribute("id", e.Id.Value), new XAttribute("class", (ns.Length > 0 ? ns + "." : "") + e.GetType().Name));
                if (e.Bic != BuiltInCategory.INVALID) x.Add(new XAttribute("category", e.Bic));
                x.Add(new XAttribute("name", e.name));
                if (e.TypeIdValue.Value != -1) x.Add(new XAttribute("type", e.TypeIdValue.Value));
                if (e.LevelId.Value != -1) x.Add(new XAttribute("level", e.LevelId.Value));
                if (e.OwnerViewId.Value != -1) x.Add(new XAttribute("view", e.OwnerViewId.Value));
                if (e.Selected) x.Add(new XAttribute("selected", "true"));
                foreach (var kv in e.Data) x.Add(new XAttribute(kv.Key, kv.Value));
                if (e.location is LocationPoint lp) x.Add(new XElement("point", new XAttribute("xyz", Text(lp.Point)), lp.Rotation != 0 ? new XAttribute("rotation", lp.Rotation) : null));
                if (e.location is LocationCurve lc) x.Add(new XElement("curve", new XAttribute("start", Text(lc.Curve.GetEndPoint(0))), new XAttribute("end", Text(lc.Curve.GetEndPoint(1)))));
                if (e.Box != null) x.Add(new XElement("box", new XAttribute("min", Text(e.Box.Min)), new XAttribute("max", Text(e.Box.Max))));
                foreach (var p in e.Params)
                {
                    var px = new XElement("param", new XAttribute("name", p.Definition.Name), new XAttribute("storage", p.StorageType), p.Text());
                    if (p.BuiltIn != BuiltInParameter.INVALID) px.Add(new XAttribute("bip", p.BuiltIn));
                    if (p.IsShared) px.Add(new XAttribute("guid", p.GUID));
                    if (p.IsReadOnly) px.Add(new XAttribute("readonly", "true"));
                    x.Add(px);
                }
                root.Add(x);
            }
            if (Extra.HasElements) root.Add(new XElement(Extra));
            foreach (var p in Picks) root.Add(new XElement(p));
            return root;
        }
        /// <summary>Writes the model back to its file and lists what changed since it was opened.</summary>
        internal IList<string> SaveModel(string file = null)
        {
            var now = ToXml();
            now.Save(file ?? ModelFile);
            var before = Original.Elements("element").ToDictionary(x => (string)x.Attribute("id"), x => x.ToString());
            var after = now.Elements("element").ToDictionary(x => (string)x.Attribute("id"), x => x.ToString());
            var changes = new List<string>();
            Func<string, string, string> label = (id, xml) => { var x = XElement.Parse(xml); return $"{id} {(string)x.Attribute("class")} '{(string)x.Attribute("name")}'"; };
            foreach (var kv in after) if (!before.ContainsKey(kv.Key)) changes.Add("added " + label(kv.Key, kv.Value)); else if (before[kv.Key] != kv.Value) changes.Add("changed " + label(kv.Key, kv.Value));
            foreach (var kv in before) if (!after.ContainsKey(kv.Key)) changes.Add("deleted " + label(kv.Key, kv.Value));
            Original = now;
            return changes;
        }
    }
}
