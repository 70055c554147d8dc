// Stand-in for the host API's UIDocument: a model as the user sees it; showing elements prints them.
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.Revit.DB;
namespace Autodesk.Revit.UI
{
    public class UIDocument
    {
        public UIDocument(Document document) { Document = document; }
        public Document Document { get; }
        public Selection.Selection Selection => new Selection.Selection(Document);
        public View ActiveView { get => Document.ActiveView; set => Document.ActiveViewId = value.Id.Value; }
        public void ShowElements(ElementSet elements) => ShowElements(elements.Select(e => e.Id).ToList());
        public void ShowElements(ICollection<ElementId> ids) => Console.WriteLine("Showing elements: " + string.Join(", ", ids.Select(i => Document.GetElement(i)?.Name + " [" + i + "]")));
        public void ShowElements(ElementId id) => ShowElements(new List<ElementId> { id });
        public void RefreshActiveView() { }
        /// <summary>The host shows one view at a time: the active one.</summary>
        public IList<UIView> GetOpenUIViews() => new List<UIView> { new UIView(Document.ActiveView.Id) };
        /// <summary>Places instances of the type at the model file's next point picks, until there are none (as Esc).</summary>
        public void PromptForFamilyInstancePlacement(FamilySymbol familySymbol, PromptForFamilyInstancePlacementOptions options)
        {
            while (Document.Picks.Count > 0 && (string)Document.Picks.Peek().Attribute("type") == "point")
            {
                var p = Selection.PickPoint("Place " + familySymbol.Name);
                using (var t = new Transaction(Document, "Place")) { t.Start(); Document.Create.NewFamilyInstance(p, familySymbol, Document.ActiveView); t.Commit(); }
            }
            Console.WriteLine("Placement of " + familySymbol.FamilyName + ": " + familySymbol.Name + " ended");
        }
    }
}
