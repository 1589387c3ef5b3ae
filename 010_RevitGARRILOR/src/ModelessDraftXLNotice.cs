using Autodesk.Revit.UI;

namespace Revit.GARRILOR
{
    /// <summary>
    /// Modeless notice shown when a model opens whose DraftXL list names an Excel file that is
    /// missing or newer than recorded; its button raises the ribbon's ShouldOpenDraftXL event.
    /// </summary>
    public class ModelessDraftXLNotice : ModelessRibbonNotice
    {
        public ModelessDraftXLNotice(GARRILORRibbon Ribbon, UIApplication UIApp)
            : base("DraftXL", "Excel files linked to this model by DraftXL have changed or are missing.", "Open DraftXL", Ribbon.ShouldOpenDraftXL)
        {
        }
    }
}
