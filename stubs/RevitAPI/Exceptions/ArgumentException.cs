// Stand-in for the host API's ArgumentException.
namespace Autodesk.Revit.Exceptions
{
    public class ArgumentException : System.ArgumentException { public ArgumentException(string message) : base(message) { } }
}
