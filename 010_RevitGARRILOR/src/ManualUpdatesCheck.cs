/*
 * Revit command that writes an updater executable, stored in the add-in's embedded resources, to
 * disk and then starts it. It first tries an Updates subfolder of the user's Documents folder,
 * creating the subfolder if it is missing, and falls back to the temp folder. Which of the two it
 * tries first depends on whether that path is on drive C:. The process is started through the
 * shell, and with elevation when the add-in is loaded from a programdata path. If that start
 * throws, it is retried without elevation. Any other error is shown in a message box, and the
 * command still returns Succeeded.
 */
using System;
using System.Linq;
using System.Windows;
using System.Diagnostics;
using System.Windows.Forms;
using System.Security.Cryptography;
using System.IO;
using System.Reflection;
using Autodesk.Revit.DB;
using Autodesk.Revit.Attributes;
using Autodesk.Revit.UI;


namespace Revit.GARRILOR
{
    [TransactionAttribute(TransactionMode.Manual)]
    [RegenerationAttribute(RegenerationOption.Manual)]
    [JournalingAttribute(JournalingMode.UsingCommandData)]

    public class ManualUpdatesCheck : IExternalCommand
    {
        public Result Execute(ExternalCommandData revit, ref string message, ElementSet elements)
        {
            string appFolder = null;

            //Run Updater
            appFolder = System.Environment.GetFolderPath(System.Environment.SpecialFolder.MyDocuments);
            string saveLoc = null;
            saveLoc = appFolder + @"\BradeRia Files\Updates\";
            // CreateDirectory also creates missing parent folders and does nothing if the folder
            // already exists, so repeated runs reuse it.
            System.IO.Directory.CreateDirectory(saveLoc);
            var appVersion = "2025";
            try
            {
                // The file name is the version followed by the updater name, e.g.
                // "2025BradeRiaWebUpdtr.exe".
                string WebDeployPath = saveLoc + @"" + appVersion + "BradeRiaWebUpdtr.exe";
                // On drive C: the Documents location is tried first and the temp folder is the
                // fallback; on any other drive the order is reversed. WriteAllBytes replaces any
                // copy left by an earlier run.
                if (WebDeployPath.Contains(@"C:"))
                {
                    try
                    {
                        System.IO.File.WriteAllBytes(WebDeployPath, Ribbon.Properties.Resources._2025DaltaZa);
                    }
                    catch (Exception)
                    {
                        // If this second write also fails, the exception is not caught here and
                        // reaches the outer catch, which reports it.
                        WebDeployPath = System.IO.Path.GetTempPath() + appVersion + "BradeRiaWebUpdtr.exe";
                        System.IO.File.WriteAllBytes(WebDeployPath, Ribbon.Properties.Resources._2025DaltaZa);
                    }
                }
                else
                {
                    try
                    {
                        WebDeployPath = System.IO.Path.GetTempPath() + appVersion + "BradeRiaWebUpdtr.exe";
                        System.IO.File.WriteAllBytes(WebDeployPath, Ribbon.Properties.Resources._2025DaltaZa);
                    }
                    catch (Exception)
                    {
                        WebDeployPath = saveLoc + @"" + appVersion + "BradeRiaWebUpdtr.exe";
                        System.IO.File.WriteAllBytes(WebDeployPath, Ribbon.Properties.Resources._2025DaltaZa);
                    }
                }

                var myAssm = typeof(GARRILORRibbon).Assembly.Location.Replace("" + appVersion + "Ribbon.dll", "" + appVersion + "Ribbon.dll");

                //Start RF Updater
                ProcessStartInfo myProcessStartInfo = new ProcessStartInfo();
                System.OperatingSystem osInfo = System.Environment.OSVersion;

                //high Windows version (Vista or higher)
                if (osInfo.Version.Major >= 6)
                {
                    //Only apply admin rights when installed under a \programdata\ subfolder
                    bool adminUnpacking = false;
                    // Only the assembly's load path decides elevation, and lowering it first makes
                    // the match case-insensitive, so ProgramData also matches.
                    if (typeof(GARRILORRibbon).Assembly.Location.ToLower().Contains("programdata"))
                        adminUnpacking = true;
                    // The runas verb asks Windows to start the process with administrator rights,
                    // which brings up a consent prompt.
                    if (adminUnpacking == true)
                        myProcessStartInfo.Verb = "runas";
                }

                // The shell has to launch the process for the Verb to have any effect.
                myProcessStartInfo.UseShellExecute = true;
                myProcessStartInfo.FileName = WebDeployPath; //Member of System.Diagnostics.ProcessStartInfo

                //if starting fails, retry without the admin verb
                try
                {
                    System.Diagnostics.Process.Start(myProcessStartInfo); //Also member of System.Diagnostics.Process
                }
                catch (Exception)
                {
                    // Clearing the verb retries as a normal launch, for example after the user
                    // declines elevation; if this also throws, the outer catch handles it.
                    myProcessStartInfo.Verb = "";
                    System.Diagnostics.Process.Start(myProcessStartInfo);
                }
            }
            catch (Exception excep)
            {
                // The error is only shown to the user; the command still returns Succeeded below,
                // so Revit sees no failure.
                System.Windows.Forms.MessageBox.Show("Error loading updater: " + excep.Message);
            }

            return Result.Succeeded;
        }




    }//close public class\
}
