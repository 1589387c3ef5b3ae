/*
 * Two Revit external commands. One writes an embedded updater executable to disk and launches it.
 * The other opens the tools' documentation page. The updater command picks between the Documents
 * updates folder and the temp folder, retries the other folder if the write fails, and asks for
 * elevation only for installs under ProgramData. Errors inside its try block are shown in a
 * message box, not returned through the command result.
 */
namespace Revit.GARRILOR
{
    [Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)]
    [Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)]
    [Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)]
    public class ManualUpdatesCheck : Autodesk.Revit.UI.IExternalCommand
    {
        public Autodesk.Revit.UI.Result Execute(Autodesk.Revit.UI.ExternalCommandData revit, ref string message, Autodesk.Revit.DB.ElementSet elements)
        {
            string braderiafolder = null;
            braderiafolder = System.Environment.GetFolderPath(System.Environment.SpecialFolder.Personal);
            string path10 = null;
            // Gives Documents\BradeRia Files\Updates\. The trailing backslash is needed because
            // file names are appended directly.
            path10 = braderiafolder + @"\BradeRia Files\" + "Updates\\";
            // This call sits outside the try block, so a failure here leaves Execute instead of
            // reaching the message box. It does nothing when the folder already exists.
            System.IO.Directory.CreateDirectory(path10);
            string rfyear = "2024";
            try
            {
                string updaterpath = path10 + rfyear + "BradeRiaWebUpdtr.exe";
                string bridgepath;
                System.Diagnostics.ProcessStartInfo startinfo2;
                // If the Documents path is on drive C, the updates folder is tried first and temp
                // is the fallback. On any other drive the order is reversed. If the fallback write
                // also throws, the outer catch handles it.
                if (updaterpath.Contains("C:"))
                {
                    try
                    {
                        System.IO.File.WriteAllBytes(updaterpath, Ribbon.Properties.Resources._2024DaltaZa);
                    }
                    catch (System.Exception)
                    {
                        //File in use because person didn't close Revit as Admin
                        updaterpath = System.IO.Path.GetTempPath() + rfyear + "BradeRiaWebUpdtr.exe";
                        System.IO.File.WriteAllBytes(updaterpath, Ribbon.Properties.Resources._2024DaltaZa);
                    }
                }
                else
                {
                    //solve admin rights.
                    try
                    {
                        updaterpath = System.IO.Path.GetTempPath() + rfyear + "BradeRiaWebUpdtr.exe";
                        System.IO.File.WriteAllBytes(updaterpath, Ribbon.Properties.Resources._2024DaltaZa);
                    }
                    catch (System.Exception)
                    {
                        updaterpath = path10 + rfyear + "BradeRiaWebUpdtr.exe";
                        System.IO.File.WriteAllBytes(updaterpath, Ribbon.Properties.Resources._2024DaltaZa);
                    }
                }

                bridgepath = typeof(GARRILORRibbon).Assembly.Location.Replace(rfyear + "Ribbon.dll", rfyear + "Ribbon.dll");
                startinfo2 = new System.Diagnostics.ProcessStartInfo();
                // Elevation through the runas verb is asked for only on Windows major version 6 or
                // later, and only when the ribbon assembly's lowercased path contains programdata.
                if (System.Environment.OSVersion.Version.Major >= 6 && typeof(GARRILORRibbon).Assembly.Location.ToLower().Contains("programdata"))
                {
                    startinfo2.Verb = "runas";
                }
                startinfo2.UseShellExecute = true;
                startinfo2.FileName = updaterpath;
                // If the first start throws, for example when the elevation prompt is declined,
                // the start is retried with an empty verb, which launches the updater without
                // requesting elevation.
                try
                {
                    System.Diagnostics.Process.Start(startinfo2);
                }
                catch (System.Exception)
                {
                    //Changes to stop the need for any permissions for anything
                    startinfo2.Verb = "";
                    System.Diagnostics.Process.Start(startinfo2);
                }
            }
            catch (System.Exception e)
            {
                System.Windows.Forms.MessageBox.Show("Error loading updater: " + e.Message);
            }

            // Failures caught above also reach this line, so Revit sees Succeeded either way.
            return Autodesk.Revit.UI.Result.Succeeded;
        }
    }

    [Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)]
    [Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)]
    [Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)]
    public class DocumentationOpen : Autodesk.Revit.UI.IExternalCommand
    {
        /// <summary>
        /// Opens the page through the shell's default handler for the URL.
        /// </summary>
        public Autodesk.Revit.UI.Result Execute(Autodesk.Revit.UI.ExternalCommandData revit, ref string message, Autodesk.Revit.DB.ElementSet elements)
        {
            System.Diagnostics.Process.Start("http://www.toolsdocs.example/Revit_To_Excel_and_Shared_Parameters_Tools_Documentation.html");
            return Autodesk.Revit.UI.Result.Succeeded;
        }
    }
}
