/*
 * A Revit external event handler. When raised, it loads the Bridge assembly beside the ribbon
 * assembly, creates UpdateRFAutomation by name and invokes its Execute method through late binding
 * with the current UIApplication.
 */
namespace Revit.GARRILOR
{
    class StartRFAutomationHandler : Autodesk.Revit.UI.IExternalEventHandler
    {
        public StartRFAutomationHandler()
        {
        }

        public void Execute(Autodesk.Revit.UI.UIApplication uiapp)
        {
            var classname = "Revit.GARRILOR" + ".UpdateRFAutomation";

            // The path comes from text replacement, so it only changes if the location contains
            // 2024Ribbon.dll.
            var bridgepath = typeof(GARRILORRibbon).Assembly.Location.Replace("2024Ribbon.dll", "2024Bridge.dll");

            var asm = System.Reflection.Assembly.LoadFrom(bridgepath);
            var _myTestObject = asm.CreateInstance(classname);

            //This calls a method using late binding:
            object[] obj1 = { uiapp };
            _myTestObject.GetType().InvokeMember("Execute",
            System.Reflection.BindingFlags.InvokeMethod, null,
            _myTestObject, obj1);
        }

        /// <summary>
        /// This is the name Revit uses to identify the external event.
        /// </summary>
        public string GetName()
        {
            return "Start RF Automation";
        }
    }
}
