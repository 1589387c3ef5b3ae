using System;
using System.Diagnostics;
using System.IO;
using System.Windows.Forms;
using Autodesk.Revit.Attributes;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;
using Properties = global::RFInstallManager.Properties;

namespace Revit.GARRILOR
{
    /// <summary>
    /// Revit calls this on startup to install or refresh the bundled toolset for the current user
    /// before any of its commands are used.
    /// </summary>
    [Transaction(TransactionMode.Manual)]
    [Regeneration(RegenerationOption.Manual)]
    [Journaling(JournalingMode.NoCommandData)]
    public class RFInstallManager : IExternalApplication
    {
        // constant variables/properties:
        private const string VersionYear = "2024";

        // Variables / Properties:
        private static string UserAppDataPath = Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData);
        /// <summary>
        /// The per-computer bundle location is only checked for an existing manifest and is never
        /// written to here.
        /// </summary>
        private static string AppDataPath = Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData);
        private static string MyDocsPath = Environment.GetFolderPath(System.Environment.SpecialFolder.Personal);
        /// <summary>
        /// The manifest goes directly in the per-user Addins folder for this year, beside the
        /// bundle folder rather than inside it.
        /// </summary>
        private string PerUserAddinFolder = UserAppDataPath + @"\Autodesk\Revit\Addins\2024\";
        private string PerUserInstallFolder = UserAppDataPath + @"\Autodesk\Revit\Addins\2024\ZenvarexToolsForRevit2024.bundle\";
        private string PerComputerInstallFolder = AppDataPath + @"\Autodesk\ApplicationPlugins\ZenvarexToolsForRevit2024.bundle\Contents\";

        // Public Methods:
        public Result OnStartup(UIControlledApplication application)
        {
            // Any exception is shown and reported as Failed instead of escaping into Revit's
            // startup.
            try
            {
                LoadBradeRia(application);
                return Result.Succeeded;
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.ToString(), "Error In BradeRia Loader");
                return Result.Failed;
            }
        }

        public Result OnShutdown(UIControlledApplication application)
        {
            return Result.Succeeded;
        }

        // Private Methods:
        private void LoadBradeRia(UIControlledApplication application)
        {
            // Every path below is built by appending "Contents\\..." to this value, so it must
            // keep its trailing backslash.
            string PerUserInstallFolderLocal = PerUserInstallFolder;

            // version numbers must be four octet
            string atm2024ParameterXfmrVersion = @"1.0.0.04";
            string atm2024AddInsVersion = @"1.0.0.05";
            string atm2024BridgeVersion = @"1.0.0.01";
            string atm2024FormGraphVersion = @"1.0.0.00";
            string atm2024RibbonVersion = @"1.0.0.01";

            // Errors from the install or update steps are caught here and shown as a message, so
            // OnStartup still returns Succeeded.
            try
            {
                // if the add-in is already installed, only replace existing per-user dlls that are older than the embedded ones.
                // otherwise write all files to the local user folders.
                if (File.Exists(PerComputerInstallFolder + "ZenvarexToolsForRevit2024.addin") || File.Exists(PerUserAddinFolder + "ZenvarexToolsForRevit2024.addin"))
                {
                    // Store the local user data copies of all dlls used by BradeRia for Revit:
                    string rftDocsFolder = MyDocsPath + @"\BradeRia Files\Updates\";
                    // Created before any version record is written, because
                    // WriteorCreateValueAndIni does not create folders.
                    Directory.CreateDirectory(rftDocsFolder);
                    string IniFilePath = rftDocsFolder + "Updates2024.ini";
                    string destPath = "";

                    // begin check 2024Ribbon.dll:
                    destPath = PerUserInstallFolderLocal + "Contents\\2024Ribbon.dll";
                    // A library is only refreshed if it already exists in the per-user bundle. A
                    // manifest found in the per-computer location alone updates nothing here.
                    if (File.Exists(destPath))
                    {
                        // Replaces the library only when the installed version is lower than
                        // the embedded one. Equal or higher versions are left alone.
                        if (new Version(FileVersionInfo.GetVersionInfo(destPath).FileVersion.ToString()) < new Version(atm2024RibbonVersion))
                        {
                            // write the new dll only if same name but newer version than old dll:
                            try
                            {
                                // The version is recorded only after the write succeeds. A locked
                                // or unwritable file skips both, and the next library is still
                                // checked.
                                File.WriteAllBytes(destPath, Properties.Resources._2024Ribbon);
                                FileRoutines.WriteorCreateValueAndIni(IniFilePath, "2024Ribbon", atm2024RibbonVersion);
                            }
                            catch
                            {
                            }
                        }
                    }
                    // end check 2024Ribbon.dll:

                    // begin check 2024Bridge.dll:
                    destPath = PerUserInstallFolderLocal + "Contents\\2024Bridge.dll";
                    if (File.Exists(destPath))
                    {
                        // Same rule as the ribbon library: replace and record only when the
                        // installed version is lower.
                        if (new Version(FileVersionInfo.GetVersionInfo(destPath).FileVersion.ToString()) < new Version(atm2024BridgeVersion))
                        {
                            // write the new dll only if same name but newer version than old dll:
                            try
                            {
                                File.WriteAllBytes(destPath, Properties.Resources._2024Bridge);
                                FileRoutines.WriteorCreateValueAndIni(IniFilePath, "2024Bridge", atm2024BridgeVersion);
                            }
                            catch
                            {
                            }
                        }
                    }
                    // end check 2024Bridge.dll:

                    // begin check 2024AddIns.dll:
                    destPath = PerUserInstallFolderLocal + "Contents\\2024AddIns.dll";
                    if (File.Exists(destPath))
                    {
                        // Same rule as the ribbon library: replace and record only when the
                        // installed version is lower.
                        if (new Version(FileVersionInfo.GetVersionInfo(destPath).FileVersion.ToString()) < new Version(atm2024AddInsVersion))
                        {
                            // write the new dll only if same name but newer version than old dll:
                            try
                            {
                                File.WriteAllBytes(destPath, Properties.Resources._2024AddIns);
                                FileRoutines.WriteorCreateValueAndIni(IniFilePath, "2024AddIns", atm2024AddInsVersion);
                            }
                            catch
                            {
                            }
                        }
                    }
                    // end check 2024AddIns.dll:

                    // begin check 2024ParameterXfmr.dll:
                    destPath = PerUserInstallFolderLocal + "Contents\\2024ParameterXfmr.dll";
                    if (File.Exists(destPath))
                    {
                        // Same rule as the ribbon library: replace and record only when the
                        // installed version is lower.
                        if (new Version(FileVersionInfo.GetVersionInfo(destPath).FileVersion.ToString()) < new Version(atm2024ParameterXfmrVersion))
                        {
                            // write the new dll only if same name but newer version than old dll:
                            try
                            {
                                File.WriteAllBytes(destPath, Properties.Resources._2024ParameterXfmr);
                                FileRoutines.WriteorCreateValueAndIni(IniFilePath, "2024ParameterXfmr", atm2024ParameterXfmrVersion);
                            }
                            catch
                            {
                            }
                        }
                    }
                    // end check 2024ParameterXfmr.dll:

                    // begin check 2024FormGraph.dll:
                    destPath = PerUserInstallFolderLocal + "Contents\\2024FormGraph.dll";
                    if (File.Exists(destPath))
                    {
                        if (new Version(FileVersionInfo.GetVersionInfo(destPath).FileVersion.ToString()) < new Version(atm2024FormGraphVersion))
                        {
                            // write the new dll only if same name but newer version than old dll:
                            try
                            {
                                File.WriteAllBytes(destPath, Properties.Resources._2024FormGraph);
                                FileRoutines.WriteorCreateValueAndIni(IniFilePath, "2024FormGraph", atm2024FormGraphVersion);
                            }
                            catch
                            {
                            }
                        }
                    }
                    // end check 2024FormGraph.dll:
                }
                else
                {
                    // Solo user install:

                    // overwrite existing files silently:
                    Directory.CreateDirectory(PerUserInstallFolderLocal);
                    // Creating the deepest folder also creates Contents and Help, which the writes
                    // below need.
                    Directory.CreateDirectory(PerUserInstallFolderLocal + "Contents\\Help\\Resources");

                    // Contents:
                    File.WriteAllBytes(PerUserInstallFolderLocal + "Contents\\2024AddIns.dll", Properties.Resources._2024AddIns);
                    File.WriteAllBytes(PerUserInstallFolderLocal + "Contents\\2024Bridge.dll", Properties.Resources._2024Bridge);
                    File.WriteAllBytes(PerUserInstallFolderLocal + "Contents\\2024FormGraph.dll", Properties.Resources._2024FormGraph);
                    File.WriteAllBytes(PerUserInstallFolderLocal + "Contents\\2024ParameterXfmr.dll", Properties.Resources._2024ParameterXfmr);
                    File.WriteAllBytes(PerUserInstallFolderLocal + "Contents\\2024Ribbon.dll", Properties.Resources._2024Ribbon);

                    // Contents.Help:
                    // addin file is written to the roaming Addins folder:
                    File.WriteAllBytes(PerUserAddinFolder + "ZenvarexToolsForRevit2024.addin", Properties.Resources.ZenvarexToolsForRevit2024);
                    // The help page links to Resources/appstore-combined.min.css, so the
                    // stylesheet and images must stay under Help\Resources.
                    File.WriteAllText(PerUserInstallFolderLocal + "Contents\\Help\\ZenvarexToolsForRevit2024Help.htm", Properties.Resources.ZenvarexToolsForRevit2024Help);
                    File.WriteAllText(PerUserInstallFolderLocal + "Contents\\Help\\Resources\\appstore-combined.min.css", Properties.Resources.appstore_combined_min);
                    // Bitmap.Save with no format argument writes PNG data, even though the file
                    // name ends in .jpg.
                    Properties.Resources.mqdefault_1_.Save(PerUserInstallFolderLocal + "Contents\\Help\\Resources\\mqdefault(1).jpg");
                    File.WriteAllBytes(PerUserInstallFolderLocal + "Contents\\Help\\Resources\\ZenvarexToolsForRevitUserGuide.pdf", Properties.Resources.ZenvarexToolsForRevitUserGuide);
                    Properties.Resources.mqdefault_3_.Save(PerUserInstallFolderLocal + "Contents\\Help\\Resources\\mqdefault(3).jpg");
                    Properties.Resources.mqdefault_2_.Save(PerUserInstallFolderLocal + "Contents\\Help\\Resources\\mqdefault(2).jpg");
                    Properties.Resources.mqdefault.Save(PerUserInstallFolderLocal + "Contents\\Help\\Resources\\mqdefault.jpg");
                    Properties.Resources.resized_5c3ce96d_8238_4642_83b6_a7aa0b4a84c2_.Save(PerUserInstallFolderLocal + "Contents\\Help\\Resources\\resized_5c3ce96d-8238-4642-83b6-a7aa0b4a84c2_.png");
                    File.WriteAllBytes(PerUserInstallFolderLocal + "Contents\\Help\\Resources\\RFT.ico", Properties.Resources.RFTico);
                    Properties.Resources.ZenvaRexLogo_256.Save(PerUserInstallFolderLocal + "Contents\\Help\\Resources\\ZenvaRexLogo 256.png");

                    // Add User Files Folder That is not ever uninstalled
                    string rftDocsFolder = null;
                    // Uses user special personal folder
                    rftDocsFolder = System.Environment.GetFolderPath(Environment.SpecialFolder.Personal);
                    string zenvarexToolsFilesFolder = null;
                    zenvarexToolsFilesFolder = rftDocsFolder + "\\BradeRia Files\\";
                    Directory.CreateDirectory(zenvarexToolsFilesFolder);
                    // Settings live under Documents, outside the bundle, so removing the bundle
                    // leaves them in place. The key is set to "True" on each fresh install.
                    FileRoutines.WriteorCreateValueAndIni(zenvarexToolsFilesFolder + "RFSettings.ini", "CreatedByInstallManager2024", "True");
                }
            }
            catch (Exception ex)
            {
                // Only the message is shown here, and any files already written by this point stay
                // on disk.
                MessageBox.Show(ex.Message);
            }
        }
    }
}
