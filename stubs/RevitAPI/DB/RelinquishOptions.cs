// Stand-in for the host API's RelinquishOptions: what a user gives back to the central model.
namespace Autodesk.Revit.DB
{
    public class RelinquishOptions
    {
        public RelinquishOptions(bool relinquishEverything) { CheckedOutElements = FamilyWorksets = StandardWorksets = UserWorksets = ViewWorksets = relinquishEverything; }
        public bool CheckedOutElements { get; set; }
        public bool FamilyWorksets { get; set; }
        public bool StandardWorksets { get; set; }
        public bool UserWorksets { get; set; }
        public bool ViewWorksets { get; set; }
    }
}
