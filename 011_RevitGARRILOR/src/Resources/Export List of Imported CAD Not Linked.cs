// Writes the CAD files imported (not linked) into the model to a text file in Documents\BradeRia Files.
using System;
using System.IO;
using System.Text;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;

public class BradeRiaAutomation
{
    public void Execute(string status, UIApplication uiapp)
    {
        Document doc = uiapp.ActiveUIDocument.Document;
        // CreateDirectory returns without error when the folder already exists, and the file name
        // is built from the model title, so a second run on the same model overwrites the earlier
        // list.
        string folder = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) + "\\BradeRia Files\\";
        Directory.CreateDirectory(folder);
        string path = folder + doc.Title + " - Imported CAD.txt";

        StringBuilder text = new StringBuilder();
        text.AppendLine("Element Id\tCAD File\tView");
        int count = 0;
        foreach (ImportInstance cad in new FilteredElementCollector(doc).OfClass(typeof(ImportInstance)))
        {
            // Linked CAD instances are skipped, so only imported files are counted and listed.
            if (cad.IsLinked) continue;
            // A model-wide import has no owner view, so GetElement returns null and the row says
            // (Model); a view-specific import shows that view's name.
            Element view = doc.GetElement(cad.OwnerViewId);
            // The CAD File column is the instance's category name, which for an import is the
            // file's name.
            text.AppendLine(cad.Id + "\t" + cad.Category.Name + "\t" + (view == null ? "(Model)" : view.Name));
            count++;
        }
        File.WriteAllText(path, text.ToString());
        TaskDialog.Show("Imported CAD", count + " imported CAD files listed in " + path);
    }
}
