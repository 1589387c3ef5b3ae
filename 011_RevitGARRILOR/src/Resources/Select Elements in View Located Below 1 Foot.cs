// Selects the elements of the active view whose lowest point is below 1 foot.
using System.Collections.Generic;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;

public class BradeRiaAutomation
{
    public void Execute(string status, UIApplication uiapp)
    {
        UIDocument uidoc = uiapp.ActiveUIDocument;
        Document doc = uidoc.Document;
        List<ElementId> ids = new List<ElementId>();
        foreach (Element e in new FilteredElementCollector(doc, doc.ActiveView.Id).WhereElementIsNotElementType())
        {
            // Passing null gives the element's model bounding box rather than one for a view;
            // elements without a box are skipped.
            BoundingBoxXYZ box = e.get_BoundingBox(null);
            // Min.Z is in feet, Revit's internal unit, so 1.0 is one foot; an element spanning Z
            // 0.5 to 10 is selected because only its lowest point is tested.
            if (box != null && box.Min.Z < 1.0) ids.Add(e.Id);
        }
        // SetElementIds replaces the current selection rather than adding to it.
        uidoc.Selection.SetElementIds(ids);
        TaskDialog.Show("Select Elements Below 1 Foot", ids.Count + " elements selected.");
    }
}
