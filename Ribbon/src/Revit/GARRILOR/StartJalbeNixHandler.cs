/*
 * Handles an external event by loading a companion library from the ribbon assembly's folder at
 * runtime, then calling Execute on a class it names and passing along the application object.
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
    class StartJalbeNixHandler : IExternalEventHandler
    {
        public StartJalbeNixHandler()
        { 
        
        }
        
        /// <summary>
        /// Revit calls this in a valid API context once the raised event is processed.
        /// CreateInstance needs a public parameterless constructor and returns null when the named
        /// type is absent.
        /// </summary>
        public void Execute(UIApplication uiapp)
        {
            string classpath = "Revit.GARRILOR.UpdateJalbeNix";

            //using reflection to avoid putting the bridge assembly dependency in the installation
            string bridgePath = typeof(GARRILORRibbon).Assembly.Location.Replace("2027Ribbon.dll", "2027Bridge.dll");
            Assembly bridgeAssembly = System.Reflection.Assembly.LoadFrom(bridgePath);

            Object obj = bridgeAssembly.CreateInstance(classpath);
            obj.GetType().InvokeMember("Execute", BindingFlags.InvokeMethod, null, obj, new object[] { uiapp });
        }


        /// <summary>
        /// Revit uses this name to identify the handler.
        /// </summary>
        public string GetName()
        {

                return "Start RF Automation";
        }
    }
}
