// Stand-in for the host API's ExternalFileReferenceType: the kind of a file a model refers to.
namespace Autodesk.Revit.DB
{
    public enum ExternalFileReferenceType { CADLink, DWFMarkup, Decal, KeynoteTable, AssemblyCodeTable, RevitLink, StructuralAnalysisLink, DWGImport }
}
