/*
 * A Revit external event handler. When raised, it loads the Addins assembly next to the ribbon
 * assembly and calls DXL's ExecuteOnStartup through reflection, passing the UIApplication.
 */
namespace Revit.GARRILOR
{
    class OpenDraftXLHandler : Autodesk.Revit.UI.IExternalEventHandler
    {
        public OpenDraftXLHandler()
        {
        }

        public void Execute(Autodesk.Revit.UI.UIApplication uiapp)
        {
            var classname = "Revit.GARRILOR" + ".DXL";

            // Example: a path ending in 2024Ribbon.dll becomes the same folder plus
            // 2024Addins.dll. A name without that text is left unchanged.
            var bridgepath = typeof(GARRILORRibbon).Assembly.Location.Replace("2024Ribbon.dll", "2024Addins.dll");

            var asm = System.Reflection.Assembly.LoadFrom(bridgepath);
            // CreateInstance returns null when the type is not found, which makes the next call
            // throw.
            var draftxl = asm.CreateInstance(classname);

            //This calls a method using late binding:
            object[] obj1 = { uiapp };
            draftxl.GetType().InvokeMember("ExecuteOnStartup",
            System.Reflection.BindingFlags.InvokeMethod, null,
            draftxl, obj1);
        }

        public string GetName()
        {
            return "Open DraftXL";
        }
    }
}
