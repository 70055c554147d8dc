// Stand-in for the host API's ReferenceWithContext: one hit of a ray cast: the reference met and its distance from the ray's start.
namespace Autodesk.Revit.DB
{
    public class ReferenceWithContext
    {
        readonly Reference reference;
        internal ReferenceWithContext(Reference reference, double proximity) { this.reference = reference; Proximity = proximity; }
        public Reference GetReference() => reference;
        internal double Proximity { get; }
    }
}
