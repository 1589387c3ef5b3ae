/*
 * Revit external event handler that loads a companion assembly from the ribbon assembly's folder,
 * creates a type from it by name and calls that object's ExecuteOnStartup method with the current
 * UIApplication.
 */
using Autodesk.Revit.Attributes;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;
using System;
using System.Security;


namespace Revit.GARRILOR
{
    class OpenDraftXLHandler : IExternalEventHandler
    {
        public OpenDraftXLHandler()
        {
                
        }

        //Do the task in Execute method
        public void Execute(UIApplication uiapp)
        {
            string appname = "Revit.GARRILOR.DXL";
            // For example, a ribbon at X\2025Ribbon.dll maps to X\2025Addins.dll in the same
            // folder.
            var appassm = typeof(GARRILORRibbon).Assembly.Location.Replace("2025Ribbon.dll", "2025Addins.dll");
            System.Reflection.Assembly asm = System.Reflection.Assembly.LoadFrom(appassm);
            var obj = asm.CreateInstance(appname);

            //Start
            object[] parameters = new object[1];
            parameters[0] = uiapp;
            // The method is bound by name at run time and receives the UIApplication as its single
            // argument.
            obj.GetType().InvokeMember("ExecuteOnStartup", System.Reflection.BindingFlags.InvokeMethod, null, obj, parameters);
        }

        public string GetName()
        {
            return "Open DraftXL";
        }

    }
}
