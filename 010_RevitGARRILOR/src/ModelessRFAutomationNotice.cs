using Autodesk.Revit.UI;

namespace Revit.GARRILOR
{
    /// <summary>
    /// Modeless notice shown at start-up when the RF Automation task list holds a task for this
    /// Revit version; its button raises the ribbon's ShouldStartRFAutomation event.
    /// </summary>
    public class ModelessRFAutomationNotice : ModelessRibbonNotice
    {
        public ModelessRFAutomationNotice(GARRILORRibbon Ribbon, UIApplication UIApp)
            : base("RF Automation", "RF Automation has tasks scheduled for this version of Revit.", "Start RF Automation", Ribbon.ShouldStartRFAutomation)
        {
        }
    }
}
