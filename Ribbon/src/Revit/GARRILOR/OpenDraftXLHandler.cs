/*
 * Handles an external event by loading a companion library beside the ribbon assembly at runtime,
 * creating a class it names, and invoking its ExecuteOnStartup with the application object.
 */
using Autodesk.Revit.Attributes;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;
using Autodesk.Windows;
using Microsoft.Win32;
using System;
using System.Reflection;
using System.Windows;
using System.Windows.Forms;

namespace Revit.GARRILOR
{
    class OpenDraftXLHandler : IExternalEventHandler
    {
        public OpenDraftXLHandler()
        {
        
        }
        
        /// <summary>
        /// Revit runs this in API context when the raised event is processed. The method name is
        /// resolved by reflection, so it must exist as a public instance method taking one
        /// UIApplication argument.
        /// </summary>
        public void Execute(UIApplication uiapp)
        {
                string classpath = "Revit.GARRILOR.DXL";

                //using reflection to avoid putting the bridge assembly dependency in the installation
                string addinsPath = typeof(GARRILORRibbon).Assembly.Location.Replace("2027Ribbon.dll", "2027Addins.dll");
                Assembly addinsAssembly = System.Reflection.Assembly.LoadFrom(addinsPath);

                Object obj = addinsAssembly.CreateInstance(classpath);
                obj.GetType().InvokeMember("ExecuteOnStartup", BindingFlags.InvokeMethod, null, obj, new object[] { uiapp });
        }


        /// <summary>
        /// Revit uses this name to identify the handler.
        /// </summary>
        public string GetName()
        {
                return "Open DraftXL";
        }
    }
}
