// Deletes every in-place family of the model.
using System.Collections.Generic;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;

/// <summary>
/// Family ids are gathered into a list before the transaction starts, so the model is only changed
/// after the collector has been read.
/// </summary>
public class BradeRiaAutomation
{
    public void Execute(string status, UIApplication uiapp)
    {
        Document doc = uiapp.ActiveUIDocument.Document;
        List<ElementId> ids = new List<ElementId>();
        foreach (Family f in new FilteredElementCollector(doc).OfClass(typeof(Family)))
        {
            if (f.IsInPlace) ids.Add(f.Id);
        }
        using (Transaction t = new Transaction(doc, "Delete In-Place Families"))
        {
            t.Start();
            // Delete is skipped when nothing matched, yet the transaction still commits and the
            // dialog reports 0 families deleted.
            if (ids.Count > 0) doc.Delete(ids);
            t.Commit();
        }
        TaskDialog.Show("Delete In-Place Families", ids.Count + " in-place families deleted.");
    }
}
