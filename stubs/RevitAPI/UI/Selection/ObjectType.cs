// Stand-in for the host API's ObjectType: what a pick takes.
namespace Autodesk.Revit.UI.Selection { public enum ObjectType { Nothing, Element, PointOnElement, Edge, Face, LinkedElement, Subelement } }
