// Stand-in for the host API's StructuralType: whether a placed family instance is structural.
namespace Autodesk.Revit.DB.Structure { public enum StructuralType { NonStructural, Beam, Brace, Column, Footing, UnknownFraming } }
