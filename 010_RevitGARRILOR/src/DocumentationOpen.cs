/*
 * Revit ribbon command that opens the add-in's online documentation page through the Windows shell
 * and then reports success to Revit.
 */
using Autodesk.Revit.Attributes;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;
using System.Diagnostics;

namespace Revit.GARRILOR
{
    [TransactionAttribute(TransactionMode.Manual)]
    [RegenerationAttribute(RegenerationOption.Manual)]
    [JournalingAttribute(JournalingMode.UsingCommandData)]

    public class DocumentationOpen : IExternalCommand
    {
        public Result Execute(ExternalCommandData revit, ref string message, ElementSet elements)
        {
            // Passing the web address to explorer.exe lets the shell pick the program that opens
            // it.
            System.Diagnostics.Process.Start("explorer.exe", "https://www.docs-site.example/Revit_To_Excel_and_Shared_Parameters_Tools_Documentation.html");

            return Result.Succeeded;
        }

    }
}
