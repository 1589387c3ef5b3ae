/*
 * Installs or updates a Revit 2023 add-in bundle when Revit starts, using files embedded in this
 * assembly's resources. OnStartup calls the loader, which checks for an .addin manifest in the
 * per-computer or per-user location. If either exists, each of five DLLs in the per-user bundle is
 * overwritten when its file version is below a hard-coded target, and the new version is recorded
 * in an Updates ini under Documents. If neither exists, the full bundle, manifest and help files
 * are written, and a flag goes into a settings ini. Both ini files are kept by
 * FileRoutines.WriteorCreateValueAndIni.
 */
using Autodesk.Revit.Attributes;
using Autodesk.Revit.UI;
using RFInstallManager.Properties;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Text;

namespace Revit.GARRILOR
{
    /// <summary>
    /// Holds the ini helper that the loader calls after each DLL it writes and once after a fresh
    /// install.
    /// </summary>
    internal static class FileRoutines
    {
        public static void CreateOrUpdateIni()
        {

        }

        public static void WriteorCreateValueAndIni(string IniFilePath, string ParameterName, string ValueToWrite)
        {
            List<string> FileLinesList = new List<string>();
            string[] FileLines = null;

            if (File.Exists(IniFilePath))
            {
                FileLines = File.ReadAllLines(IniFilePath);

                FileLinesList.AddRange(FileLines);

                // The read array is zeroed once its lines are in the list, and it is reassigned
                // from the list before the write.
                System.Array.Clear(FileLines, 0, FileLines.Length);

                int i;
                int FoundParameterIndexNum = -1;

                // Stops at the first match, so a duplicate key further down is left unchanged.
                for (i = 0; i <= FileLinesList.Count - 1; i++)
                {
                    if (FileLinesList[i].Contains("[" + ParameterName + "]="))
                    {
                        FoundParameterIndexNum = i;
                        break;
                    }
                }

                // If the key is not found, the line is appended at the end instead of replacing
                // one.
                if (FoundParameterIndexNum == -1)
                {
                    FileLinesList.Insert(FileLinesList.Count, "[" + ParameterName + "]=" + ValueToWrite);
                }
                else
                {
                    FileLinesList[FoundParameterIndexNum] = "[" + ParameterName + "]=" + ValueToWrite;
                }
                FileLines = FileLinesList.ToArray();

                File.WriteAllLines(IniFilePath, FileLines, Encoding.Unicode);
            }
            else
            {
                // A missing file gets a single-line file that holds only this key.
                FileLinesList.Add("[" + ParameterName + "]=" + ValueToWrite);
                FileLines = FileLinesList.ToArray();
                File.WriteAllLines(IniFilePath, FileLines, Encoding.Unicode);
            }
        }
    }

    [Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)]
    [Autodesk.Revit.Attributes.Regeneration(RegenerationOption.Manual)]
    [Autodesk.Revit.Attributes.Journaling(JournalingMode.UsingCommandData)]

    public class RFInstallManager : IExternalApplication
    {
        /// <summary>
        /// Roaming user, all-users and Documents roots, read once when the class is first used,
        /// from which every install path below is built.
        /// </summary>
        static string UserAppDataPath = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData);
        static string AppDataPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData);
        static string MyDocsPath = Environment.GetFolderPath(Environment.SpecialFolder.Personal);
        /// <summary>
        /// Used in the paths and ini keys, but the fresh-install branch writes its file names with
        /// a literal 2023, so changing this constant alone does not rename those files.
        /// </summary>
        const string VersionYear = "2023";
        private string PerUserAddinFolder = UserAppDataPath + "\\Autodesk\\Revit\\Addins\\" + VersionYear + "\\";
        /// <summary>
        /// The per-user bundle folder. This is the only place where DLLs are written or updated,
        /// whichever manifest was found.
        /// </summary>
        private string PerUserInstallFolder = UserAppDataPath + "\\Autodesk\\Revit\\Addins\\" + VersionYear + "\\" + "ZenvarexToolsForRevit" + VersionYear + ".bundle" + "\\";
        /// <summary>
        /// The per-computer bundle's Contents folder, used only to test whether its manifest
        /// exists.
        /// </summary>
        private string PerComputerInstallFolder = AppDataPath + "\\Autodesk\\ApplicationPlugins\\" + "ZenvarexToolsForRevit" + VersionYear + ".bundle" + "\\Contents\\";



        /// <summary>
        /// An exception that escapes the loader is shown in full in a message box and reported to
        /// Revit as Failed. Otherwise startup reports Succeeded.
        /// </summary>
        public Result OnStartup(UIControlledApplication application)
        {
            try
            {
                LoadBradeRia(application);
                return Result.Succeeded;
            }

            catch (Exception e)
            {
                System.Windows.Forms.MessageBox.Show(e.ToString(), "Error In BradeRia Loader");
                return Result.Failed;
            }
        }

        public Result OnShutdown(UIControlledApplication application)

        {

            return Result.Succeeded;

        }

        /// <summary>
        /// Writes files straight to disk with no Revit transaction. A failure in the outer block
        /// shows only its message and returns, so OnStartup still reports Succeeded.
        /// </summary>
        private void LoadBradeRia(UIControlledApplication application)

        {
            string InstallFolder = PerUserInstallFolder;

            string Version2023ParamXfmrValue = "1.0.0.05";
            string Version2023AddInsValue = "1.0.0.06";
            string Version2023Bridge = "1.0.0.02";
            string Version2023FormGraph = "1.0.0.00";
            string Version2023RibbonValue = "1.0.0.03";


            try
            {
                // A manifest already present means the bundle was installed earlier, so only the
                // per-user DLLs that already exist are updated. Otherwise a full install runs.
                if (File.Exists(PerComputerInstallFolder + "ZenvarexToolsForRevit" + VersionYear + ".addin") || File.Exists(PerUserAddinFolder + "ZenvarexToolsForRevit" + VersionYear + ".addin"))
                {
                    string LocalUpdatesFolder = MyDocsPath + "\\BradeRia Files\\Updates\\";
                    // Creates the Updates folder first, so that the ini write further down does
                    // not fail because the folder is missing.
                    Directory.CreateDirectory(LocalUpdatesFolder);
                    string Updatesini = LocalUpdatesFolder + "Updates" + VersionYear + ".ini";

                    string LocalFilePath = "";

                    LocalFilePath = InstallFolder + "Contents\\" + VersionYear + "Ribbon.dll";
                    if (File.Exists(LocalFilePath))
                    {
                        if (new Version(FileVersionInfo.GetVersionInfo(LocalFilePath).FileVersion.ToString()) < new Version(Version2023RibbonValue))
                        {
                            try
                            {
                                // If the write fails, for example because the file is locked, the
                                // catch below swallows the error and skips the ini entry, and the
                                // next DLL is still tried.
                                File.WriteAllBytes(LocalFilePath, Resources._2023Ribbon);
                                FileRoutines.WriteorCreateValueAndIni(Updatesini, VersionYear + "Ribbon", Version2023RibbonValue);
                            }
                            catch

                            {
                                
                            }

                        }

                    }

                    // The same compare, overwrite and record sequence is repeated for each of the
                    // remaining DLLs, each with its own target version and ini key.
                    LocalFilePath = InstallFolder + "Contents\\" + VersionYear + "Bridge.dll";
                    if (File.Exists(LocalFilePath))
                    {
                        if (new Version(FileVersionInfo.GetVersionInfo(LocalFilePath).FileVersion.ToString()) < new Version(Version2023Bridge))
                        {
                            try
                            {
                                File.WriteAllBytes(LocalFilePath, Resources._2023Bridge);
                                FileRoutines.WriteorCreateValueAndIni(Updatesini, VersionYear + "Bridge", Version2023Bridge);
                            }
                            catch
                            {

                            }
                        }

                    }
                    LocalFilePath = InstallFolder + "Contents\\" + VersionYear + "AddIns.dll";
                    if (File.Exists(LocalFilePath))
                    {
                        if (new Version(FileVersionInfo.GetVersionInfo(LocalFilePath).FileVersion.ToString()) < new Version(Version2023AddInsValue))
                        {
                            try
                            {
                                File.WriteAllBytes(LocalFilePath, Resources._2023AddIns);
                                FileRoutines.WriteorCreateValueAndIni(Updatesini, VersionYear + "AddIns", Version2023AddInsValue);
                            }
                            catch
                            {

                            }
                        }

                    }
                    LocalFilePath = InstallFolder + "Contents\\" + VersionYear + "ParameterXfmr.dll";
                    if (File.Exists(LocalFilePath))
                    {
                        if (new Version(FileVersionInfo.GetVersionInfo(LocalFilePath).FileVersion.ToString()) < new Version(Version2023ParamXfmrValue))
                        {
                            try
                            {
                                File.WriteAllBytes(LocalFilePath, Resources._2023ParameterXfmr);
                                FileRoutines.WriteorCreateValueAndIni(Updatesini, VersionYear + "ParameterXfmr", Version2023ParamXfmrValue);
                            }
                            catch
                            {

                            }
                        }

                    }

                    LocalFilePath = InstallFolder + "Contents\\"+ VersionYear +"FormGraph.dll";
                    if (File.Exists(LocalFilePath))
                    {
                        if (new Version(FileVersionInfo.GetVersionInfo(LocalFilePath).FileVersion.ToString()) < new Version(Version2023FormGraph))
                        {
                            try
                            {
                                File.WriteAllBytes(LocalFilePath, Resources._2023FormGraph);
                                FileRoutines.WriteorCreateValueAndIni(Updatesini, VersionYear + "FormGraph", Version2023FormGraph);
                            }
                            catch
                            {

                            }
                        }

                    }
                }
                else
                {
                    //"c:\\users\\<userid>\\appdata\\roaming\\autodesk\\revit\\addins\\2023\\ZenvarexToolsForRevit2023.bundle\\Contents\\"
                    Directory.CreateDirectory(InstallFolder);
                    // Creating the deepest help folder also creates Contents on the way, which the
                    // DLL writes below need.
                    Directory.CreateDirectory(InstallFolder + "Contents\\Help\\Resources");
                    File.WriteAllBytes(InstallFolder + "Contents\\2023AddIns.dll", Resources._2023AddIns);
                    File.WriteAllBytes(InstallFolder + "Contents\\2023Bridge.dll", Resources._2023Bridge);
                    File.WriteAllBytes(InstallFolder + "Contents\\2023FormGraph.dll", Resources._2023FormGraph);
                    File.WriteAllBytes(InstallFolder + "Contents\\2023ParameterXfmr.dll", Resources._2023ParameterXfmr);
                    File.WriteAllBytes(InstallFolder + "Contents\\2023Ribbon.dll", Resources._2023Ribbon);
                    // Writing the manifest into the per-user add-ins folder makes the update
                    // branch run on every later startup instead of this one.
                    File.WriteAllBytes(PerUserAddinFolder + "ZenvarexToolsForRevit2023.addin", Resources.ZenvarexToolsForRevit2023);
                    File.WriteAllText(InstallFolder + "Contents\\Help\\ZenvarexToolsForRevit2023Help.htm", Resources.ZenvarexToolsForRevit2023Help);
                    File.WriteAllText(InstallFolder + "Contents\\Help\\Resources\\appstore-combined.min.css", Resources.appstore_combined_min);
                    // The embedded images are saved through their Save method, and the other help
                    // assets are written as raw bytes or text.
                    Resources.mqdefault_1_.Save(InstallFolder + "Contents\\Help\\Resources\\mqdefault(1).jpg");
                    File.WriteAllBytes(InstallFolder + "Contents\\Help\\Resources\\ZenvarexToolsForRevitUserGuide.pdf", Resources.ZenvarexToolsForRevitUserGuide);
                    Resources.mqdefault_3_.Save(InstallFolder + "Contents\\Help\\Resources\\mqdefault(3).jpg");
                    Resources.mqdefault_2_.Save(InstallFolder + "Contents\\Help\\Resources\\mqdefault(2).jpg");
                    Resources.mqdefault.Save(InstallFolder + "Contents\\Help\\Resources\\mqdefault.jpg");
                    Resources.resized_5c3ce96d_8238_4642_83b6_a7aa0b4a84c2_.Save(InstallFolder + "Contents\\Help\\Resources\\resized_5c3ce96d-8238-4642-83b6-a7aa0b4a84c2_.png");
                    File.WriteAllBytes(InstallFolder + "Contents\\Help\\Resources\\RFT.ico", Resources.RFTico);
                    Resources.ZenvaRexLogo_256.Save(InstallFolder + "Contents\\Help\\Resources\\ZenvaRexLogo 256.png");
                    string docPath = null;
                    docPath = Environment.GetFolderPath(Environment.SpecialFolder.Personal);
                    string RFTIni = null;
                    RFTIni = docPath + "\\BradeRia Files\\";
                    Directory.CreateDirectory(RFTIni);
                    // Marks the settings ini to show that the install manager created this
                    // installation for 2023.
                    FileRoutines.WriteorCreateValueAndIni(RFTIni + "RFSettings.ini", "CreatedByInstallManager" + VersionYear, "True");
                }
            }
            catch (Exception e0)
            {
                System.Windows.Forms.MessageBox.Show(e0.Message);
                return;
            }
        }
    }
}
