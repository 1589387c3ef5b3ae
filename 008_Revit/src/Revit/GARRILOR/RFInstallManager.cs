/*
 * Runs as a Revit external application that, at startup, installs or refreshes embedded libraries
 * and help files for the year in VersionYear. OnStartup calls LoadBradeRia, which looks for the
 * add-in manifest in a per-computer or a per-user folder. If either manifest exists, each
 * installed library whose file version is below a constant is overwritten from resources, and each
 * update is logged to an ini file in Documents. Otherwise the per-user bundle folders are created,
 * every library, the manifest and the help files are written, and the install is recorded in a
 * settings ini through FileRoutines.
 */
using System;
using System.IO;
using System.Diagnostics;
using System.Windows.Forms;
using Autodesk.Revit.UI;
using Autodesk.Revit.Attributes;
using Properties = global::RFInstallManager.Properties;

namespace Revit.GARRILOR
{
    [TransactionAttribute(TransactionMode.Manual)]
    [RegenerationAttribute(RegenerationOption.Manual)]
    [JournalingAttribute(JournalingMode.NoCommandData)]

    public class RFInstallManager : Autodesk.Revit.UI.IExternalApplication
    {
       
        
        /// <summary>
        /// Every folder name, file name and ini key is built from this value, but the resource
        /// names read below are fixed and do not follow it.
        /// </summary>
        private const string VersionYear = "2025";
        /// <summary>
        /// Any exception that escapes the loader is shown to the user and reported to Revit as
        /// Failed. Exceptions caught inside LoadBradeRia never reach this handler.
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
                // ToString includes the exception type and stack trace, and returning Failed tells
                // Revit the application did not start.
                MessageBox.Show(ex.ToString(), "Error In BradeRia Loader");
                return Result.Failed;
            }
        }

        public Result OnShutdown(UIControlledApplication application)
        {
         
            return Result.Succeeded;
        }


        /// <summary>
        /// Checks if the DLLs for the ribbon are already created. If not loads them. Checks what version is current and updates if older.
        /// </summary>
        private static string UserAppDataPath = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData);
        /// <summary>
        /// CommonApplicationData is the machine-wide folder, so PerComputerInstallFolder points to
        /// a location shared by all users.
        /// </summary>
        private static string AppDataPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData);
        private static string MyDocsPath = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments);

        /// <summary>
        /// These instance fields read the static paths above; static initializers run before any
        /// instance exists, so those paths are already set when these are built.
        /// </summary>
        private string PerUserAddinFolder = UserAppDataPath + @"\Autodesk\Revit\Addins\" + VersionYear + @"\";
        private string PerUserInstallFolder = UserAppDataPath + @"\Autodesk\Revit\Addins\" + VersionYear + @"\RushforthToolsForRevit" + VersionYear + @".bundle\";

        /// <summary>
        /// Only used to look for an existing manifest; nothing in this class writes into this
        /// folder.
        /// </summary>
        private string PerComputerInstallFolder = AppDataPath + @"\Autodesk\ApplicationPlugins\" + @"ZenvarexToolsForRevit" + VersionYear + @".bundle\Contents\";
        private static bool IsOlderVersion(string file, string version)
        {
            FileVersionInfo info = FileVersionInfo.GetVersionInfo(file);
            return new Version(info.FileMajorPart, info.FileMinorPart, info.FileBuildPart, info.FilePrivatePart).CompareTo(new Version(version)) < 0;
        }

        /// <summary>
        /// Chooses between an update pass and a first install by whether a manifest exists, and
        /// does all file work through the per-user bundle folder in ContentsFolder.
        /// </summary>
        private void LoadBradeRia(UIControlledApplication application)
        {
          
            // set base install folder string variable
            string ContentsFolder = PerUserInstallFolder;
            // set update file info
            string UpdateParameterXfmr = @"1.0.0.00";
            // These are the versions of the embedded libraries. An installed file is replaced only
            // when its version is below the value here, so each one must be raised along with
            // its resource.
            string UpdateAddIns = @"1.0.0.00";
            string UpdateBridge = @"1.0.0.00";
            string UpdateRibbonFiles = @"1.0.0.00";
            // Shared by both code analysis libraries below, so raising it updates both.
            string UpdateCodeAnalysis = @"4.800.23.55801";

            try
            {
                // if the addin file exists, we already have this installed. Check for addin updates. 
                if (System.IO.File.Exists(PerComputerInstallFolder + @"ZenvarexToolsForRevit" + VersionYear + @".addin") || System.IO.File.Exists(PerUserAddinFolder + @"ZenvarexToolsForRevit" + VersionYear + @".addin"))
                {
                    // The updates folder is created whenever a manifest exists, even when no file
                    // turns out to need an update.
                    string UpdatesFolder = MyDocsPath + @"\BradeRia Files\Updates\";
                    if (!Directory.Exists(UpdatesFolder)) { Directory.CreateDirectory(UpdatesFolder); }
                    string UpdateIni = UpdatesFolder + @"Updates" + VersionYear + @".ini";

                    string FileToCheck = "";
                    FileToCheck = ContentsFolder + @"Contents\" + VersionYear + @"Ribbon.dll";

                    // A missing library is not recreated here; only files that exist and are older
                    // get overwritten. IsOlderVersion runs outside the inner try, so an exception
                    // from it reaches the outer catch and skips every later check.
                    if (System.IO.File.Exists(FileToCheck) && IsOlderVersion(FileToCheck, UpdateRibbonFiles))
                    {
                        try
                        {
                            // The version is recorded only after the bytes are written. A failure
                            // in either step is swallowed, so the remaining libraries are still
                            // checked, and a failed ini write leaves the new library in place
                            // without a record.
                            System.IO.File.WriteAllBytes(FileToCheck, Properties.Resources._2025Ribbon);
                            FileRoutines.WriteorCreateValueAndIni(UpdateIni, VersionYear + @"Ribbon", UpdateRibbonFiles);
                        }
                        catch { }
                    }

                   
                    FileToCheck = ContentsFolder + @"Contents\" + VersionYear + @"Bridge.dll";
                    if (System.IO.File.Exists(FileToCheck) && IsOlderVersion(FileToCheck, UpdateBridge))
                    {
                        try
                        {
                            System.IO.File.WriteAllBytes(FileToCheck, Properties.Resources._2025Bridge);
                            FileRoutines.WriteorCreateValueAndIni(UpdateIni, VersionYear + @"Bridge", UpdateBridge);
                        }
                        catch { }
                    }

                    
                    FileToCheck = ContentsFolder + @"Contents\" + VersionYear + @"AddIns.dll";
                    if (System.IO.File.Exists(FileToCheck) && IsOlderVersion(FileToCheck, UpdateAddIns))
                    {
                        try
                        {
                            System.IO.File.WriteAllBytes(FileToCheck, Properties.Resources._2025AddIns);
                            FileRoutines.WriteorCreateValueAndIni(UpdateIni, VersionYear + @"AddIns", UpdateAddIns);
                        }
                        catch { }
                    }

                    
                    FileToCheck = ContentsFolder + @"Contents\" + VersionYear + @"ParameterXfmr.dll";
                    if (System.IO.File.Exists(FileToCheck) && IsOlderVersion(FileToCheck, UpdateParameterXfmr))
                    {
                        try
                        {
                            System.IO.File.WriteAllBytes(FileToCheck, Properties.Resources._2025ParameterXfmr);
                            FileRoutines.WriteorCreateValueAndIni(UpdateIni, VersionYear + @"ParameterXfmr", UpdateParameterXfmr);
                        }
                        catch { }
                    }

                   
                    // The code analysis libraries keep fixed names without the year prefix and are
                    // logged under keys without it too.
                    FileToCheck = ContentsFolder + @"Contents\" + @"Microsoft.CodeAnalysis.CSharp.dll";
                    if (System.IO.File.Exists(FileToCheck) && IsOlderVersion(FileToCheck, UpdateCodeAnalysis))
                    {
                        try
                        {
                            System.IO.File.WriteAllBytes(FileToCheck, Properties.Resources.Microsoft_CodeAnalysis_CSharp);
                            FileRoutines.WriteorCreateValueAndIni(UpdateIni, @"CodeAnalysis_CSharp", UpdateCodeAnalysis);
                        }
                        catch { }
                    }

                    FileToCheck = ContentsFolder + @"Contents\" + @"Microsoft.CodeAnalysis.dll";
                    if (System.IO.File.Exists(FileToCheck) && IsOlderVersion(FileToCheck, UpdateCodeAnalysis))
                    {
                        try
                        {
                            System.IO.File.WriteAllBytes(FileToCheck, Properties.Resources.Microsoft_CodeAnalysis);
                            FileRoutines.WriteorCreateValueAndIni(UpdateIni, @"CodeAnalysis", UpdateCodeAnalysis);
                        }
                        catch { }
                    }

                   
                }
                else
                {
                    // We need to create the base folders for the ribbon dlls.
                    System.IO.Directory.CreateDirectory(ContentsFolder);
                    // CreateDirectory also makes the missing Contents and Help parents and does
                    // nothing for folders that already exist.
                    System.IO.Directory.CreateDirectory(ContentsFolder + @"Contents\Help\Resources");

                    // Write the dll's to the target location
                   
                    System.IO.File.WriteAllBytes(ContentsFolder + @"Contents\" + VersionYear + @"AddIns.dll", Properties.Resources._2025AddIns);
                    System.IO.File.WriteAllBytes(ContentsFolder + @"Contents\" + VersionYear + @"Bridge.dll", Properties.Resources._2025Bridge);
                    System.IO.File.WriteAllBytes(ContentsFolder + @"Contents\" + VersionYear + @"ParameterXfmr.dll", Properties.Resources._2025ParameterXfmr);
                    System.IO.File.WriteAllBytes(ContentsFolder + @"Contents\" + VersionYear + @"Ribbon.dll", Properties.Resources._2025Ribbon);

                    System.IO.File.WriteAllBytes(ContentsFolder + @"Contents\" + @"Microsoft.CodeAnalysis.CSharp.dll", Properties.Resources.Microsoft_CodeAnalysis_CSharp);

                    System.IO.File.WriteAllBytes(ContentsFolder + @"Contents\" + @"Microsoft.CodeAnalysis.dll", Properties.Resources.Microsoft_CodeAnalysis);
                    // The manifest is written after all the libraries, so if a library write
                    // throws, no manifest exists and the next startup repeats the first install.
                    // Once it is written, later startups take the update branch, which never
                    // recreates the help files below.
                    System.IO.File.WriteAllBytes(PerUserAddinFolder + @"ZenvarexToolsForRevit" + VersionYear + @".addin", Properties.Resources.ZenvarexToolsForRevit2025);

                    // Text resources go through WriteAllText, binary ones through WriteAllBytes,
                    // and images through Image.Save.
                    System.IO.File.WriteAllText(ContentsFolder + @"Contents\Help\ZenvarexToolsForRevit" + VersionYear + @"Help.htm", Properties.Resources.ZenvarexToolsForRevit2025Help);
                    System.IO.File.WriteAllText(ContentsFolder + @"Contents\Help\Resources\appstore-combined.min.css", Properties.Resources.appstore_combined_min);
                    // Bitmap.Save hands its path to the native image library unmapped, so it gets the system's separators.
                    string HelpResources = (ContentsFolder + @"Contents\Help\Resources\").Replace('\\', Path.DirectorySeparatorChar);
                    // Image.Save with only a path encodes in the image's own format, so the
                    // extension in the name does not choose the encoding.
                    Properties.Resources.mqdefault_1_.Save(HelpResources + @"mqdefault(1).jpg");
                    System.IO.File.WriteAllBytes(ContentsFolder + @"Contents\Help\Resources\ZenvarexToolsForRevitUserGuide.pdf", Properties.Resources.ZenvarexToolsForRevitUserGuide);
                    Properties.Resources.mqdefault_3_.Save(HelpResources + @"mqdefault(3).jpg");
                    Properties.Resources.mqdefault_2_.Save(HelpResources + @"mqdefault(2).jpg");
                    Properties.Resources.mqdefault.Save(HelpResources + @"mqdefault.jpg");
                    Properties.Resources.resized_5c3ce96d_8238_4642_83b6_a7aa0b4a84c2_.Save(HelpResources + @"resized_5c3ce96d-8238-4642-83b6-a7aa0b4a84c2_.png");
                    System.IO.File.WriteAllBytes(ContentsFolder + @"Contents\Help\Resources\RFT.ico", Properties.Resources.RFTico);
                    Properties.Resources.ZenvaRexLogo_256.Save(HelpResources + @"ZenvaRexLogo 256.png");


                    // update the local settings file 
                    string UserAuthorizationSettingsFile = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) + @"\BradeRia Files\";
                    System.IO.Directory.CreateDirectory(UserAuthorizationSettingsFile);
                    // The settings key is written last, so it is set only when every earlier step
                    // of the first install succeeded.
                    FileRoutines.WriteorCreateValueAndIni(UserAuthorizationSettingsFile + @"RFSettings.ini", "CreatedByInstallManager" + VersionYear, "True");
                }

            }
            catch (System.Exception ex)
            {
                // Only the message is shown, without a stack trace, and the method then returns
                // normally, so OnStartup still reports Succeeded.
                System.Windows.Forms.MessageBox.Show(ex.Message);
            }




        }
    }
}
