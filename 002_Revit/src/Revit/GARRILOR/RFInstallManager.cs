/*
 * Installs or updates a Revit add-in bundle from resources embedded in this assembly when Revit
 * starts the application. OnStartup hands control to LoadBradeRia, which picks one of two paths by
 * whether the add-in manifest already exists. If it exists, each bundled DLL already in the
 * per-user Contents folder is compared with a hard-coded version string and overwritten when
 * older, and the new version is logged through FileRoutines.WriteorCreateValueAndIni. If it does
 * not exist, the folders are created and every DLL, the manifest and the help files are written,
 * then a marker is set in a settings ini under Documents.
 */
using System;
using System.Diagnostics;
using System.IO;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;
using Autodesk.Revit.Attributes;
using System.Windows.Forms;
using Revit.GARRILOR;
using Properties = RFInstallManager.Properties;

namespace Revit.GARRILOR
{
    [Transaction(TransactionMode.Manual)]
    [Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)]
    [Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)]
    public class RFInstallManager : IExternalApplication
    {
        /// <summary>
        /// Only the folder paths below use this value; the bundle folder, manifest and DLL file
        /// names spell the year out separately, so changing it alone does not retarget those names.
        /// </summary>
        const String VersionYear = "2021";

        /// <summary>
        /// These static fields are set once per type load, before the instance fields below that
        /// build on them.
        /// </summary>
        static String UserAppDataPath = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData);//e.g. C:\Users\You\AppData\Roaming		
        static String AppDataPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData);//e.g. C:\ProgramData		
        static String MyDocsPath = Environment.GetFolderPath(Environment.SpecialFolder.Personal); // e.g. c:\users\You\Documents
        String PerUserAddinFolder = UserAppDataPath + "\\Autodesk\\Revit\\Addins\\" + VersionYear + "\\";
        /// <summary>
        /// The bundle folder sits inside the per-user add-ins folder, and every DLL and help path
        /// below is built by appending "Contents\\..." to it.
        /// </summary>
        String PerUserInstallFolder = UserAppDataPath + "\\Autodesk\\Revit\\Addins\\" + VersionYear + "\\ZenvarexToolsForRevit2021.bundle\\";
        /// <summary>
        /// Used only in the existence check that picks update versus fresh install; nothing is
        /// written under this folder.
        /// </summary>
        String PerComputerInstallFolder = AppDataPath + "\\Autodesk\\ApplicationPlugins\\ZenvarexToolsForRevit2021.bundle\\Contents\\";
     
        /// <summary>
        /// Any exception that escapes LoadBradeRia is shown in a message box and reported to Revit
        /// as a failed start.
        /// </summary>
        public Result OnStartup(UIControlledApplication application)
        {

            try
            {
                LoadBradeRia(application);
                return Result.Succeeded;
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.ToString(), "Error In MITERIO Tools Loader");
                return Result.Failed;
            }
        }
        //***********************
        public Result OnShutdown(UIControlledApplication application)
        {
            // Nothing was opened at startup, so there is nothing to release.
            return Result.Succeeded;
        }

        /// <summary>
        /// Returns true when the file's version resource is lower than the given dotted string,
        /// which is what triggers a replacement.
        /// </summary>
        private static bool IsOlderVersion(string file, string version)
        {
            FileVersionInfo info = FileVersionInfo.GetVersionInfo(file);
            return new Version(info.FileMajorPart, info.FileMinorPart, info.FileBuildPart, info.FilePrivatePart).CompareTo(new Version(version)) < 0;
        }
        
        //***********************
        private void LoadBradeRia(UIControlledApplication application) {
            
            //Installation and Updates and Repairs
        
            String PerUserInstallFolderToUse = PerUserInstallFolder;

            //***************************** UPDATE FILE VERSION STRINGS HERE

            String AddInsDLLVersion = "1.0.0.11";
            // Each string is the version of the matching resource DLL; a DLL is replaced only when
            // the installed copy is lower than this value.
            String BridgeDLLVersion = "1.0.0.04";
            String RibbonDLLVersion = "1.0.0.06";
            String FormGraphDLLVersion = "1.0.0.01";
            String ParameterXFMRDLLVersion = "1.0.0.10";
            

            try
            {
                // Either manifest counts as an existing install. In that branch only DLLs already
                // present under the per-user Contents folder are checked, and no file is created.
                if(File.Exists(PerComputerInstallFolder + "ZenvarexToolsForRevit2021.addin") || File.Exists(PerUserAddinFolder + "ZenvarexToolsForRevit2021.addin"))// if addin exists in per computer or user folder then replace with updated dlls
                {
                    String UpdatesIniFolder = MyDocsPath + "\\BradeRia Files\\Updates\\";
                    // CreateDirectory builds any missing parent folders and does nothing when the
                    // folder exists. This is needed before the ini write, which cannot create
                    // folders.
                    Directory.CreateDirectory(UpdatesIniFolder);
                    String UpdatesIni = UpdatesIniFolder + "Updates2021.ini";
                    // Reassigned before each of the five check blocks, which differ only in file
                    // name, resource and version string.
                    String FilePathToCheckForUpdate = "";// variable to store the file path to check for update

                    //**********************
                    FilePathToCheckForUpdate = PerUserInstallFolderToUse + "Contents\\2021Ribbon.dll";// read the dll version of the per computer or user addin and update if needed
                    if(File.Exists(FilePathToCheckForUpdate))
                    {
                        // A file with no version resource reads as 0.0.0.0 and is replaced.
                        if(IsOlderVersion(FilePathToCheckForUpdate, RibbonDLLVersion)) // if the installer version is newer than the current version then update current version
                        {
                            try
                            {
                                // The ini is written only after this overwrite succeeds. If the
                                // DLL cannot be written, for example because it is locked, the
                                // empty catch skips the log line and the method moves on to the
                                // next DLL.
                                File.WriteAllBytes(FilePathToCheckForUpdate, Properties.Resources._2021Ribbon);
                                // Replaces the first line containing "[2021Ribbon]=" with the new
                                // value, or appends one if there is none. The whole file is then
                                // rewritten as UTF-16, so repeated updates keep one line per DLL.
                                FileRoutines.WriteorCreateValueAndIni(UpdatesIni, "2021Ribbon", RibbonDLLVersion);
                            }
                            catch
                            {
} 
                        }
                    }
                    //**********************
                    FilePathToCheckForUpdate = PerUserInstallFolderToUse + "Contents\\2021Bridge.dll";// read the dll version of the per computer or user addin and update if needed
                    if(File.Exists(FilePathToCheckForUpdate))
                    {
                        if(IsOlderVersion(FilePathToCheckForUpdate, BridgeDLLVersion)) // if the installer version is newer than the current version then update current version
                        {
                            try
                            {
                                File.WriteAllBytes(FilePathToCheckForUpdate, Properties.Resources._2021Bridge);
                                FileRoutines.WriteorCreateValueAndIni(UpdatesIni, "2021Bridge", BridgeDLLVersion);
                            }
                            catch
                            {
} 
                        }
                    }
                    //**********************
                    FilePathToCheckForUpdate = PerUserInstallFolderToUse + "Contents\\2021AddIns.dll";// read the dll version of the per computer or user addin and update if needed
                    if(File.Exists(FilePathToCheckForUpdate))
                    {
                        if(IsOlderVersion(FilePathToCheckForUpdate, AddInsDLLVersion)) // if the installer version is newer than the current version then update current version
                        {
                            try
                            {
                                File.WriteAllBytes(FilePathToCheckForUpdate, Properties.Resources._2021AddIns);
                                FileRoutines.WriteorCreateValueAndIni(UpdatesIni, "2021AddIns", AddInsDLLVersion);
                            }
                            catch
                            {
} 
                        }
                    }
                    //**********************
                    FilePathToCheckForUpdate = PerUserInstallFolderToUse + "Contents\\2021ParameterXfmr.dll";// read the dll version of the per computer or user addin and update if needed
                    if(File.Exists(FilePathToCheckForUpdate))
                    {
                        if(IsOlderVersion(FilePathToCheckForUpdate, ParameterXFMRDLLVersion)) // if the installer version is newer than the current version then update current version
                        {
                            try
                            {
                                File.WriteAllBytes(FilePathToCheckForUpdate, Properties.Resources._2021ParameterXfmr);
                                FileRoutines.WriteorCreateValueAndIni(UpdatesIni, "2021ParameterXfmr", ParameterXFMRDLLVersion);
                            }
                            catch
                            {
} 
                        }
                    }
                    //**********************
                    FilePathToCheckForUpdate = PerUserInstallFolderToUse + "Contents\\2021FormGraph.dll";// read the dll version of the per computer or user addin and update if needed
                    if(File.Exists(FilePathToCheckForUpdate))
                    {
                        if(IsOlderVersion(FilePathToCheckForUpdate, FormGraphDLLVersion)) // if the installer version is newer than the current version then update current version
                        {
                            try
                            {
                                File.WriteAllBytes(FilePathToCheckForUpdate, Properties.Resources._2021FormGraph);
                                FileRoutines.WriteorCreateValueAndIni(UpdatesIni, "2021FormGraph", FormGraphDLLVersion);
                            }
                            catch
                            {
} 
                        }
                    }
                }
                else
                {
                    
                    //***********Create installation folders
                    Directory.CreateDirectory(PerUserInstallFolderToUse);
                    // This one call also creates Contents and Help, which the DLL and help writes
                    // below require.
                    Directory.CreateDirectory(PerUserInstallFolderToUse + "Contents\\Help\\Resources");
                    //***********Install dlls
                    File.WriteAllBytes(PerUserInstallFolderToUse + "Contents\\2021AddIns.dll", Properties.Resources._2021AddIns);
                    File.WriteAllBytes(PerUserInstallFolderToUse + "Contents\\2021Bridge.dll", Properties.Resources._2021Bridge);
                    File.WriteAllBytes(PerUserInstallFolderToUse + "Contents\\2021FormGraph.dll", Properties.Resources._2021FormGraph);
                    File.WriteAllBytes(PerUserInstallFolderToUse + "Contents\\2021ParameterXfmr.dll", Properties.Resources._2021ParameterXfmr);
                    File.WriteAllBytes(PerUserInstallFolderToUse + "Contents\\2021Ribbon.dll", Properties.Resources._2021Ribbon);
                    //***********Install addin
                    File.WriteAllBytes(PerUserAddinFolder + "ZenvarexToolsForRevit2021.addin", Properties.Resources.ZenvarexToolsForRevit2021);
                    //***********Install help files
                    File.WriteAllText(PerUserInstallFolderToUse + "Contents\\Help\\ZenvarexToolsForRevit2021Help.htm",Properties.Resources.ZenvarexToolsForRevit2021Help);
                    File.WriteAllText(PerUserInstallFolderToUse + "Contents\\Help\\Resources\\appstore-combined.min.css",Properties.Resources.appstore_combined_min);
                    // Image resources are written through their own Save method instead of
                    // WriteAllBytes; the CSS and HTML resources are strings written with
                    // WriteAllText.
                    Properties.Resources.mqdefault_1_.Save(PerUserInstallFolderToUse + "Contents\\Help\\Resources\\mqdefault(1).jpg");
                    File.WriteAllBytes(PerUserInstallFolderToUse + "Contents\\Help\\Resources\\ZenvarexToolsForRevitUserGuide.pdf", Properties.Resources.ZenvarexToolsForRevitUserGuide);
                    Properties.Resources.mqdefault_3_.Save(PerUserInstallFolderToUse + "Contents\\Help\\Resources\\mqdefault(3).jpg");
                    Properties.Resources.mqdefault_2_.Save(PerUserInstallFolderToUse + "Contents\\Help\\Resources\\mqdefault(2).jpg");
                    Properties.Resources.mqdefault.Save(PerUserInstallFolderToUse + "Contents\\Help\\Resources\\mqdefault.jpg");
                    Properties.Resources.resized_5c3ce96d_8238_4642_83b6_a7aa0b4a84c2_.Save(PerUserInstallFolderToUse + "Contents\\Help\\Resources\\resized_5c3ce96d-8238-4642-83b6-a7aa0b4a84c2_.png");
                    File.WriteAllBytes(PerUserInstallFolderToUse + "Contents\\Help\\Resources\\RFT.ico", Properties.Resources.RFTico);
                    Properties.Resources.ZenvaRexLogo_256.Save(PerUserInstallFolderToUse + "Contents\\Help\\Resources\\ZenvaRexLogo 256.png");

                    //*********** Create /BradeRia Files/ Folder in Documents
                    String BradeRiaStorageFolder = null;
                    // Same Documents folder as MyDocsPath, so the settings ini sits beside the
                    // Updates folder used by the update branch.
                    BradeRiaStorageFolder = Environment.GetFolderPath(Environment.SpecialFolder.Personal);
                    String BradeRiaStorageFolderPathToUse = null;
                    BradeRiaStorageFolderPathToUse = BradeRiaStorageFolder + "\\BradeRia Files\\";
                    Directory.CreateDirectory(BradeRiaStorageFolderPathToUse);
                    // The shared ini routine creates RFSettings.ini if it is missing, or replaces
                    // an existing "[CreatedByInstallManager2021]=" line, so a repeated install
                    // leaves a single marker line.
                    FileRoutines.WriteorCreateValueAndIni(BradeRiaStorageFolderPathToUse + "RFSettings.ini", "CreatedByInstallManager2021", "True");

                }  
            }
            catch(Exception e){
                // Only the message is shown, and the method then returns normally, so OnStartup
                // still reports success. Any files written before the failure are left in place.
                System.Windows.Forms.MessageBox.Show(e.Message);
            }
        }
    }
}
