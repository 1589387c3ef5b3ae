// Overrides every layer of the CAD files in the active view: black lines of weight 1.
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;

public class BradeRiaAutomation
{
    public void Execute(string status, UIApplication uiapp)
    {
        Document doc = uiapp.ActiveUIDocument.Document;
        // The overrides change this one view's graphics only; other views keep theirs.
        View view = doc.ActiveView;
        // One settings object is shared by every layer: projection lines black (0,0,0) at weight
        // 1, with all other override fields left at their defaults.
        OverrideGraphicSettings settings = new OverrideGraphicSettings();
        settings.SetProjectionLineColor(new Color(0, 0, 0));
        settings.SetProjectionLineWeight(1);
        int count = 0;
        using (Transaction t = new Transaction(doc, "Override CAD Layer Styles"))
        {
            t.Start();
            // Passing the view id limits the collector to CAD instances visible in the active
            // view.
            foreach (ImportInstance cad in new FilteredElementCollector(doc, view.Id).OfClass(typeof(ImportInstance)))
            {
                // Each layer of a CAD file is a subcategory of the instance's category, so a file
                // with 12 layers adds 12 to the count.
                foreach (Category layer in cad.Category.SubCategories)
                {
                    view.SetCategoryOverrides(layer.Id, settings);
                    count++;
                }
            }
            t.Commit();
        }
        TaskDialog.Show("Override CAD Layer Styles", count + " CAD layers overridden.");
    }
}
