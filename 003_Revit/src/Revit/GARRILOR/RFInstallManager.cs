/*
 * A Revit external application that, when Revit starts, installs or updates a per-user add-in
 * bundle from resources embedded in this assembly. OnStartup calls LoadBradeRia, which first
 * checks whether an .addin manifest already exists in the per-computer or per-user location. If
 * one does, it only compares five dlls in the per-user bundle against fixed build numbers,
 * overwrites any older one, and records each replacement in an Updates ini through
 * FileRoutines.WriteorCreateValueAndIni. If neither exists, it writes the whole bundle (dlls,
 * manifest, help pages and images) and then sets a flag in a settings ini.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Windows.Forms;
using System.Drawing.Drawing2D;

using Autodesk.Revit.Attributes;

namespace Revit.GARRILOR
{
    [Regeneration(RegenerationOption.Manual)]
    [Journaling(JournalingMode.NoCommandData)]
    [Transaction(TransactionMode.Manual)]

    // Top class must implement IExternalApplication
    public class RFInstallManager : Autodesk.Revit.UI.IExternalApplication
    {
        /// <summary>
        /// Builds every folder, file and ini key name below; the embedded resource names are fixed
        /// to 2022, so changing this alone changes only the paths and keys, not the content
        /// written.
        /// </summary>
        private const string VersionYear = "2022";
        
        /// <summary>
        /// Instance initializers run after the static fields further down are set, so
        /// UserAppDataPath and AppDataPath already hold the resolved folders here.
        /// </summary>
        private string PerUserAddinFolder = UserAppDataPath + "\\Autodesk\\Revit\\Addins\\" + VersionYear + "\\";
        private string PerUserInstallFolder = UserAppDataPath + "\\Autodesk\\Revit\\Addins\\" + VersionYear + "\\ZenvarexToolsForRevit" + VersionYear + ".bundle\\";
        /// <summary>
        /// The per-computer location is only probed for its .addin manifest; nothing is ever
        /// written or updated under it.
        /// </summary>
        private string PerComputerInstallFolder = AppDataPath + "\\Autodesk\\ApplicationPlugins\\ZenvarexToolsForRevit" + VersionYear + ".bundle\\" + "Contents\\";
        private static string UserAppDataPath = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData);
        private static string AppDataPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData);
        private static string MyDocsPath = Environment.GetFolderPath(Environment.SpecialFolder.Personal);


        /// <summary>
        /// Any exception that escapes is shown to the user and reported to Revit as Failed.
        /// LoadBradeRia catches its own exceptions, so in practice this nearly always returns
        /// Succeeded.
        /// </summary>
        public Autodesk.Revit.UI.Result OnStartup(Autodesk.Revit.UI.UIControlledApplication application)
        {
            // Only exceptions thrown before LoadBradeRia's own try block can reach this catch.
            try
            {

                // See if BradeRia distro is already installed
                LoadBradeRia(application);
                return Autodesk.Revit.UI.Result.Succeeded;

            }
            catch (Exception ex)
            {

                MessageBox.Show(ex.ToString(), "Error In BradeRia Loader");
                return Autodesk.Revit.UI.Result.Failed;
            }
        }

        /// <summary>
        /// Nothing is held open between startup and shutdown, so there is nothing to release here.
        /// </summary>
        public Autodesk.Revit.UI.Result OnShutdown(Autodesk.Revit.UI.UIControlledApplication application)
        {
            return Autodesk.Revit.UI.Result.Succeeded;
        }

        private void LoadBradeRia(Autodesk.Revit.UI.UIControlledApplication application)
        {

            // The update branch always works on the per-user bundle; when only the per-computer
            // manifest exists, the per-user dlls are usually absent and every File.Exists check
            // below skips its update.
            string RFbasePath = PerUserInstallFolder;
            // Minimum builds for each dll: an installed file whose FileVersion is lower is
            // overwritten and this string is stored as its value in the Updates ini.
            string BuildOfParameterXfmr = "1.0.0.07";
            string BuildOfAddins = "1.0.0.09";
            string BuildOfBridge = "1.0.0.03";
            string BuildOfFormGraph = "1.0.0.01";
            string BuildOfRibbon = "1.0.0.04";




            try
            {

                // Either manifest counts as an existing install, which selects updating in place
                // instead of a fresh install.
                if (File.Exists(PerComputerInstallFolder + "ZenvarexToolsForRevit" + VersionYear + ".addin") || File.Exists(PerUserAddinFolder + "ZenvarexToolsForRevit" + VersionYear + ".addin"))
                {

                        //This block replaces outdated dll's with the embedded builds and records them in the Updates ini of My Docs
                        //Make sure that the Updates folder exists

                        string UpdateFolderPath = MyDocsPath + "\\BradeRia Files\\Updates\\";

                        // CreateDirectory does nothing if the folder exists, so the ini write
                        // below always has a parent folder.
                        Directory.CreateDirectory(UpdateFolderPath);
                        // For example, this resolves to Updates2022.ini inside the Updates folder
                        // under My Documents.
                        string UpdatesIniPath = UpdateFolderPath + "Updates" + VersionYear + ".ini";
                        string PathToDllPossiblyInUpdatesFolder = "";

                        PathToDllPossiblyInUpdatesFolder = RFbasePath + "Contents\\" + VersionYear + "Ribbon.dll";
                        if (File.Exists(PathToDllPossiblyInUpdatesFolder))
                        {
                            if (new Version(FileVersionInfo.GetVersionInfo(PathToDllPossiblyInUpdatesFolder).FileVersion.ToString()) < new Version(BuildOfRibbon))
                            {
                                // A failed overwrite leaves the old dll in place and, being in the
                                // same try, also skips the ini record, so the ini lists only
                                // builds actually written; the checks of the other dlls still run.
                                try
                                {
                                    File.WriteAllBytes(PathToDllPossiblyInUpdatesFolder, global::RFInstallManager.Properties.Resources._2022Ribbon);
                                    FileRoutines.WriteorCreateValueAndIni(UpdatesIniPath, VersionYear + "Ribbon", BuildOfRibbon);

                                }
                                catch { }
                            }
                        }

                        // The same check, overwrite and record steps repeat for each remaining
                        // dll, each with its own build number and resource.
                        PathToDllPossiblyInUpdatesFolder = RFbasePath + "Contents\\" + VersionYear + "Bridge.dll";
                        if (File.Exists(PathToDllPossiblyInUpdatesFolder))
                        {
                            if (new Version(FileVersionInfo.GetVersionInfo(PathToDllPossiblyInUpdatesFolder).FileVersion.ToString()) < new Version(BuildOfBridge))
                            {
                                try
                                {
                                    File.WriteAllBytes(PathToDllPossiblyInUpdatesFolder, global::RFInstallManager.Properties.Resources._2022Bridge);
                                    FileRoutines.WriteorCreateValueAndIni(UpdatesIniPath, VersionYear + "Bridge", BuildOfBridge);
                                }
                                catch { }
                            }
                        }

                        PathToDllPossiblyInUpdatesFolder = RFbasePath + "Contents\\" + VersionYear + "AddIns.dll";
                        if (File.Exists(PathToDllPossiblyInUpdatesFolder))
                        {
                            if (new Version(FileVersionInfo.GetVersionInfo(PathToDllPossiblyInUpdatesFolder).FileVersion.ToString()) < new Version(BuildOfAddins))
                            {
                                try
                                {
                                    File.WriteAllBytes(PathToDllPossiblyInUpdatesFolder, global::RFInstallManager.Properties.Resources._2022AddIns);
                                    FileRoutines.WriteorCreateValueAndIni(UpdatesIniPath, VersionYear + "AddIns", BuildOfAddins);
                                }
                                catch { }
                            }
                        }

                        PathToDllPossiblyInUpdatesFolder = RFbasePath + "Contents\\" + VersionYear + "ParameterXfmr.dll";
                        if (File.Exists(PathToDllPossiblyInUpdatesFolder))
                        {

                            if (new Version(FileVersionInfo.GetVersionInfo(PathToDllPossiblyInUpdatesFolder).FileVersion.ToString()) < new Version(BuildOfParameterXfmr))
                            {
                                try
                                {
                                    File.WriteAllBytes(PathToDllPossiblyInUpdatesFolder, global::RFInstallManager.Properties.Resources._2022ParameterXfmr);
                                    FileRoutines.WriteorCreateValueAndIni(UpdatesIniPath, VersionYear + "ParameterXfmr", BuildOfParameterXfmr);
                                }
                                catch { }
                            }
                        }

                        PathToDllPossiblyInUpdatesFolder = RFbasePath + "Contents\\" + VersionYear + "FormGraph.dll";
                        if (File.Exists(PathToDllPossiblyInUpdatesFolder))
                        {
                            if (new Version(FileVersionInfo.GetVersionInfo(PathToDllPossiblyInUpdatesFolder).FileVersion.ToString()) < new Version(BuildOfFormGraph))
                            {
                                try
                                {
                                    File.WriteAllBytes(PathToDllPossiblyInUpdatesFolder, global::RFInstallManager.Properties.Resources._2022FormGraph);
                                    FileRoutines.WriteorCreateValueAndIni(UpdatesIniPath, VersionYear + "FormGraph", BuildOfFormGraph);
                                }
                                catch { }
                            }
                        }


                }
                else
                {
                    // Creating the bundle folder also creates its parent, the per-user Addins
                    // folder, which the manifest is written into below.
                    Directory.CreateDirectory(RFbasePath);
                    // Creates Contents, Help and Resources in one call, so every later file write
                    // in this branch has its folder.
                    Directory.CreateDirectory(RFbasePath + "Contents\\Help\\Resources");


                    // All five dlls are written before the manifest; if any write throws, no
                    // manifest exists yet and the next startup runs this full install again.
                    File.WriteAllBytes(PerUserInstallFolder + "Contents\\" + VersionYear + "AddIns" + ".dll", global::RFInstallManager.Properties.Resources._2022AddIns);
                    File.WriteAllBytes(PerUserInstallFolder + "Contents\\" + VersionYear + "Bridge" + ".dll", global::RFInstallManager.Properties.Resources._2022Bridge);
                    File.WriteAllBytes(PerUserInstallFolder + "Contents\\" + VersionYear + "FormGraph" + ".dll", global::RFInstallManager.Properties.Resources._2022FormGraph);
                    File.WriteAllBytes(PerUserInstallFolder + "Contents\\" + VersionYear + "ParameterXfmr" + ".dll", global::RFInstallManager.Properties.Resources._2022ParameterXfmr);
                    File.WriteAllBytes(PerUserInstallFolder + "Contents\\" + VersionYear + "Ribbon" + ".dll", global::RFInstallManager.Properties.Resources._2022Ribbon);

                    // Once this manifest exists, later startups take the update branch instead of
                    // reinstalling.
                    File.WriteAllBytes(PerUserAddinFolder + "ZenvarexToolsForRevit" + VersionYear + ".addin", global::RFInstallManager.Properties.Resources.ZenvarexToolsForRevit2022);


                    // The help page and stylesheet resources are strings, so they go through
                    // WriteAllText, while the images are saved with their own Save method.
                    File.WriteAllText(PerUserInstallFolder + "Contents\\Help\\ZenvarexToolsForRevit" + VersionYear + "Help.htm", global::RFInstallManager.Properties.Resources.ZenvarexToolsForRevit2022Help);

                    File.WriteAllText(PerUserInstallFolder + "Contents\\Help\\Resources\\appstore-combined.min.css", global::RFInstallManager.Properties.Resources.appstore_combined_min);
                    global::RFInstallManager.Properties.Resources.mqdefault_1_.Save(PerUserInstallFolder + "Contents\\Help\\Resources\\mqdefault(1).jpg");
                    File.WriteAllBytes(PerUserInstallFolder + "Contents\\Help\\Resources\\ZenvarexToolsForRevitUserGuide.pdf", global::RFInstallManager.Properties.Resources.ZenvarexToolsForRevitUserGuide);
                    global::RFInstallManager.Properties.Resources.mqdefault_3_.Save(PerUserInstallFolder + "Contents\\Help\\Resources\\mqdefault(3).jpg");
                    global::RFInstallManager.Properties.Resources.mqdefault_2_.Save(PerUserInstallFolder + "Contents\\Help\\Resources\\mqdefault(2).jpg");
                    global::RFInstallManager.Properties.Resources.mqdefault.Save(PerUserInstallFolder + "Contents\\Help\\Resources\\mqdefault.jpg");
                    global::RFInstallManager.Properties.Resources.resized_5c3ce96d_8238_4642_83b6_a7aa0b4a84c2_.Save(PerUserInstallFolder + "Contents\\Help\\Resources\\resized_5c3ce96d-8238-4642-83b6-a7aa0b4a84c2_.png");
                    File.WriteAllBytes(PerUserInstallFolder + "Contents\\Help\\Resources\\RFT.ico", global::RFInstallManager.Properties.Resources.RFTico);
                    global::RFInstallManager.Properties.Resources.ZenvaRexLogo_256.Save(PerUserInstallFolder + "Contents\\Help\\Resources\\ZenvaRexLogo 256.png");



                    // Resolves the same folder as the static MyDocsPath field.
                    string strMyDocsPath = null;
                    strMyDocsPath = Environment.GetFolderPath(Environment.SpecialFolder.Personal);

                    string strBradeRiaPath = null;
                    strBradeRiaPath = strMyDocsPath + "\\BradeRia Files\\";


                    Directory.CreateDirectory(strBradeRiaPath);
                    // Records the line "[CreatedByInstallManager2022]=True" in the settings ini,
                    // creating the file if needed; it runs only after every bundle file above was
                    // written.
                    FileRoutines.WriteorCreateValueAndIni(strBradeRiaPath + "RFSettings.ini", "CreatedByInstallManager" + VersionYear, "True");



                }



            }
            catch (Exception ex)
            {
                // Only the message is shown and nothing is rethrown, so OnStartup still returns
                // Succeeded, and files already written by this call stay on disk.
                MessageBox.Show(ex.Message);
            }

        }


    }
}
