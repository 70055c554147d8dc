// Stand-in for the host API's SpatialFieldManager: the analysis results shown in a view. It is an element of the
// model owned by its view; what it shows is kept as model-file values: "results" (the registered result schema
// names, ';'-separated) and "shown" (element id:value of each face primitive, ',' separated).
using System.Collections.Generic;
using System.Linq;
namespace Autodesk.Revit.DB.Analysis
{
    public class SpatialFieldManager : Element
    {
        protected internal SpatialFieldManager() { }
        readonly List<Face> primitives = new List<Face>();
        public static SpatialFieldManager GetSpatialFieldManager(View view) =>
            view.Document.Elements.Values.OfType<SpatialFieldManager>().FirstOrDefault(m => m.OwnerViewId == view.Id);
        public static SpatialFieldManager CreateSpatialFieldManager(View view, int numberOfMeasurements)
        {
            var m = view.Document.AddElement(new SpatialFieldManager(), BuiltInCategory.INVALID, "");
            m.OwnerViewId = view.Id;
            return m;
        }
        public bool ResultsVisibleInView { get => Get("visible") != "false"; set => Set("visible", value ? "true" : "false"); }
        List<string> Results => (Get("results") ?? "").Split(new[] { ';' }, System.StringSplitOptions.RemoveEmptyEntries).ToList();
        public IList<int> GetRegisteredResults() => Enumerable.Range(0, Results.Count).ToList();
        public AnalysisResultSchema GetResultSchema(int resultIndex) => new AnalysisResultSchema(Results[resultIndex], "");
        public int RegisterResult(AnalysisResultSchema resultSchema)
        {
            Set("results", string.Join(";", Results.Concat(new[] { resultSchema.Name })));
            return Results.Count - 1;
        }
        public void Clear() { primitives.Clear(); Document?.CheckModifiable(); Data.Remove("shown"); }
        public int AddSpatialFieldPrimitive(Face face, Transform trf) { primitives.Add(face); return primitives.Count - 1; }
        public void UpdateSpatialFieldPrimitive(int idx, FieldDomainPointsByUV fieldDomainPoints, FieldValues fieldValues, int resultIndex)
        {
            var shown = (Get("shown") ?? "").Split(new[] { ',' }, System.StringSplitOptions.RemoveEmptyEntries).ToList();
            var entry = primitives[idx].Owner?.Id + ":" + fieldValues.Values[0].Values[0];
            if (!shown.Contains(entry)) Set("shown", string.Join(",", shown.Concat(new[] { entry })));
        }
    }
}
