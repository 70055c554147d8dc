// Stand-in for the host API's FlowDirectionType: which way a connector's flow goes.
namespace Autodesk.Revit.DB
{
    public enum FlowDirectionType { Bidirectional, In, Out }
}
