// Stand-in for Visual Basic's CreateObject, which under Mono has no COM to ask: it makes the class (of the loaded
// assemblies) whose ProgId attribute, or full name, is the one asked for. A VB standard module in the global
// namespace, so the programs' own CreateObject calls reach it before Microsoft.VisualBasic's, with no change of the call.
using System;
using System.Linq;
using System.Runtime.InteropServices;
[Microsoft.VisualBasic.CompilerServices.StandardModule]
public static class ComActivation
{
    public static object CreateObject(string ProgId, string ServerName = "")
    {
        var type = new[] { typeof(ComActivation).Assembly }.Concat(AppDomain.CurrentDomain.GetAssemblies()).SelectMany(a =>
            { try { return a.GetTypes(); } catch (System.Reflection.ReflectionTypeLoadException e) { return e.Types.Where(t => t != null).ToArray(); } })
            .FirstOrDefault(t => t.FullName == ProgId || t.GetCustomAttributes(typeof(ProgIdAttribute), false).Any(p => string.Equals(((ProgIdAttribute)p).Value, ProgId, StringComparison.OrdinalIgnoreCase)));
        if (type == null) throw new Exception("Cannot create ActiveX component.");
        return Activator.CreateInstance(type);
    }
}
