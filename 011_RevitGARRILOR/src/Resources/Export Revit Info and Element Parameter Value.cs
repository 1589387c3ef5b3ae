// Writes the model's information and each element's Mark value to a text file in Documents\BradeRia Files.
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
        string folder = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) + "\\BradeRia Files\\";
        Directory.CreateDirectory(folder);
        // The output path is Documents\BradeRia Files\ followed by the model title and " - Element
        // Parameter Values.txt", and it is overwritten on each run.
        string path = folder + doc.Title + " - Element Parameter Values.txt";
        // Only this one parameter is exported, and the string feeds both the header column and the
        // lookup, so changing it changes both.
        string parameterName = "Mark";

        StringBuilder text = new StringBuilder();
        text.AppendLine("Revit Version\t" + uiapp.Application.VersionNumber);
        text.AppendLine("Model\t" + doc.Title);
        text.AppendLine("Path\t" + doc.PathName);
        text.AppendLine("Element Id\tCategory\tName\t" + parameterName);
        // WhereElementIsNotElementType keeps instances and skips types; an element with no
        // parameter of that name gets no row at all, not a blank one.
        foreach (Element e in new FilteredElementCollector(doc).WhereElementIsNotElementType())
        {
            Parameter p = e.LookupParameter(parameterName);
            if (p == null) continue;
            // Some non-type elements have no category, so an empty string fills that field instead
            // of dereferencing null.
            text.AppendLine(e.Id + "\t" + (e.Category == null ? "" : e.Category.Name) + "\t" + e.Name + "\t" + p.AsString());
        }
        File.WriteAllText(path, text.ToString());
        TaskDialog.Show("Export Complete", "Written to " + path);
    }
}
