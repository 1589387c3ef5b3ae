using Autodesk.Revit.DB.Events;
using System.Windows.Forms;
using Autodesk.Revit.ApplicationServices;
using Autodesk.Revit.DB.ExtensibleStorage;
using Autodesk.Revit.UI;
using Autodesk.Revit.UI.Events;
using Autodesk.Revit.Attributes;
using System;
using System.Collections.Generic;
using Autodesk.Revit.DB;
using System.Runtime.InteropServices;
using System.Drawing;
using Properties = Ribbon.Properties;



namespace Revit.GARRILOR
{
    [Transaction(TransactionMode.Manual)]
    [Regeneration(RegenerationOption.Manual)]
    [Journaling(JournalingMode.UsingCommandData)]
    public class GARRILORRibbon : IExternalApplication
    {

        /// <summary>
        /// Created in OnOpen just before the DraftXL notice is shown, so it is null until the first
        /// such notice, and each later notice replaces the event held here. An ExternalEvent is how
        /// code behind a modeless window asks Revit to run a handler in a valid API context, which
        /// such a window cannot enter directly.
        /// </summary>
        public ExternalEvent ShouldOpenDraftXL = null;
        /// <summary>
        /// Same pattern for the automation notice: created in OnApplicationInitialized only when
        /// the task list holds a line for the running Revit version, otherwise left null.
        /// </summary>
        public ExternalEvent ShouldStartRFAutomation = null;
        /// <summary>
        /// The one Revit release this build accepts. It is spliced into installer and manifest
        /// paths, ini key names such as "2025Ribbon", the DLL file names swapped by string Replace,
        /// and the network key whose fixed length CheckRibbonUpdates relies on. Any new value must
        /// therefore stay four characters long.
        /// </summary>
        public const string VersionYear = "2025";
        /// <summary>
        /// Win32 imports. The two user32 calls read the title of the window that has focus, and
        /// WNetGetConnection resolves a mapped drive letter to the name of its network share.
        /// </summary>
        [DllImport("user32.dll")]
        private static extern IntPtr GetForegroundWindow();
        [DllImport("user32.dll")]
        private static extern int GetWindowText(IntPtr hWnd, System.Text.StringBuilder text, int count);
        /// <summary>
        /// Unicode marshalling binds the wide-character entry point, so the buffer length passed by
        /// reference is counted in characters, not bytes.
        /// </summary>
        [DllImport("mpr.dll", CharSet = CharSet.Unicode)]
        private static extern uint WNetGetConnection([MarshalAs(UnmanagedType.LPTStr)] string localPath,
        [MarshalAs(UnmanagedType.LPTStr)] System.Text.StringBuilder remotePath, ref int bufferLen);
        /// <summary>
        /// Special-folder paths are read once, when the type is first used. Roaming AppData holds
        /// the per-user add-in manifests, common AppData holds the install manager bundle, and
        /// Documents holds the add-in's settings, logs, task lists and update files.
        /// </summary>
        private static string UserAppDataPath = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData);
        private static string AppDataPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData);
        private static string MyDocsPath = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments);

        /// <summary>
        /// Returns the title of whichever window has focus, or null when the title is empty or
        /// cannot be read. Longer titles come back cut at 255 characters, since the 256-character
        /// buffer also holds the terminating null.
        /// </summary>
        string GetActiveWindowTitle() // (open Revit version)
        {
            IntPtr hWnd = IntPtr.Zero;
            System.Text.StringBuilder sb = new System.Text.StringBuilder(256);

            // Obtain a handle to the foreground window
            hWnd = GetForegroundWindow();

            // Read the title text and return it
            if (GetWindowText(hWnd, sb, 256) > 0)
            {
                return sb.ToString();
            }

            // If unable to get the title of the open window, return null
            return null;
        }

        /// <summary>
        /// Revit calls this once while loading the add-in. A Failed result, from a version mismatch
        /// or any exception, tells Revit the add-in did not start. The cleanup branch below still
        /// returns Succeeded but builds no ribbon in that session.
        /// </summary>
        public Result OnStartup(UIControlledApplication application)
        {

            try
            {

                // MyApp gives the running release through VersionNumber and raises the application
                // events subscribed further down.
                ControlledApplication MyApp = application.ControlledApplication;

                // Manifest that the install manager bundle places under common AppData for this
                // version. Its absence, together with the CreatedByInstallManager flag in the
                // settings file, selects the cleanup branch below.
                string InstallPath = AppDataPath + @"\Autodesk\ApplicationPlugins\" + @"ZenvaRexToolsInstallManager" + VersionYear + @".bundle\ZenvaRexToolsInstallManager" + VersionYear + ".addin";
                // Per-user settings file in Documents; the ribbon layout, the update skip value
                // and the web update address are all read from it.
                string IniFilePath = MyDocsPath + @"\BradeRia Files\RFSettings.ini";

                // Both conditions must hold: the settings file was written by the install manager
                // and that manager's manifest is no longer present. Then the settings file and the
                // per-user manifest at DirFilePath are deleted, and the ribbon is not built this
                // session.
                if (!System.IO.File.Exists(InstallPath) && FileRoutines.GetValueFromUpdateIni("CreatedByInstallManager" + VersionYear, IniFilePath) == "True")
                {
                    // Both deletes share one try, so if deleting the settings file fails the
                    // manifest delete is skipped, and the error is swallowed either way.
                    try
                    {
                        System.IO.File.Delete(IniFilePath);

                        string DirFilePath = UserAppDataPath + @"\Autodesk\Revit\Addins\" + VersionYear + @"\ZenvarexToolsForRevit" + VersionYear + @".addin";
                        System.IO.File.Delete(DirFilePath);
                    }
                    catch (Exception ex) { }
                }
                else
                {
                    // VersionNumber is the release year as a string, so for example "2024" against
                    // "2025" fails startup here before any ribbon is created.
                    if (MyApp.VersionNumber.ToString() != VersionYear)
                    {
                        return Result.Failed;
                    }

                    CreateGARRILORRibbon(application);

                }

                // The event handlers are attached on both branches, the cleanup one included, so
                // model logging and the notices still run in that session.
                if (MyApp != null)
                {
                    MyApp.DocumentOpened += new EventHandler<Autodesk.Revit.DB.Events.DocumentOpenedEventArgs>(OnOpen);
                    MyApp.ApplicationInitialized += OnApplicationInitialized;
                }

                return Result.Succeeded;
            }
            catch (Exception ShowEx)
            {
                // Any unexpected startup error is shown in full, stack trace included, and
                // reported to Revit as Failed.
                MessageBox.Show(ShowEx.ToString(), "Ribbon");
                return Result.Failed;
            }

        }

        /// <summary>
        /// Fires once Revit has finished starting. It scans the automation task list and, if any
        /// line belongs to this Revit version, prepares an ExternalEvent and shows a centred
        /// modeless notice. With no list file, or no matching line, nothing is shown.
        /// </summary>
        public void OnApplicationInitialized(object obj, Autodesk.Revit.DB.Events.ApplicationInitializedEventArgs args)
        {
            // The sender is the Revit Application; a UIApplication is wrapped around it because
            // the notice window is built with one.
            Autodesk.Revit.ApplicationServices.Application MyApp = obj as Autodesk.Revit.ApplicationServices.Application;
            UIApplication mdoc = new UIApplication(MyApp);

            string ListFilePath = null;
            ListFilePath = System.Environment.GetFolderPath(System.Environment.SpecialFolder.MyDocuments);
            string TaskListFilePath = ListFilePath + @"\BradeRia Files\RFAutomation\RFAutomationTaskList.txt";

            if (System.IO.File.Exists(TaskListFilePath))
            {

                bool FoundRelevantTasks = false;
                // The whole list is read at once. The try inside the loop swallows per-line
                // errors, so one bad line cannot stop the scan.
                string[] arrRFAutomationTaskList = System.IO.File.ReadAllLines(TaskListFilePath);
                foreach (string line in arrRFAutomationTaskList)
                {
                    // Each task line is tab-separated, and its third field (index 2) holds the
                    // Revit version. A line whose fields are A, B and "2025" matches in Revit
                    // 2025, while a line with fewer than three fields keeps an empty version and
                    // never matches. The first match ends the scan, since one is enough to show
                    // the notice.
                    string[] par = line.Split('\t');
                    string RevitVersion = "";
                    try
                    {
                        if (par.Length > 2)
                        {
                            RevitVersion = par[2];
                        }

                        if (RevitVersion == MyApp.VersionNumber.ToString())
                        {
                            FoundRelevantTasks = true;
                            break;
                        }
                    }
                    catch (Exception ex) { }
                }

                if (FoundRelevantTasks)
                {

                    // The event is created and stored on this instance before the notice is built.
                    // The notice receives this instance and the UIApplication.
                    StartRFAutomationHandler handler = new StartRFAutomationHandler();
                    ShouldStartRFAutomation = ExternalEvent.Create(handler);
                    ModelessRFAutomationNotice secondWith = new ModelessRFAutomationNotice(this, mdoc);

                    // Find out how big the screen is and put the window in the center of it. - working but only on one screen

                    System.Drawing.Rectangle r = Screen.GetWorkingArea(secondWith);

                    // Centres the notice using half of the working area's right and bottom edges.
                    // For a 1920 by 1040 working area and a 400 by 200 form, X = 960 - 200 = 760
                    // and Y = 520 - 100 = 420.
                    secondWith.Location = new System.Drawing.Point(r.Right / 2 - secondWith.Size.Width / 2, r.Bottom / 2 - secondWith.Size.Height / 2);

                    secondWith.Show();

                }
            }

        }

        /// <summary>
        /// Turns a mapped drive path into its UNC form: with Z: mapped to "\\srv\share",
        /// "Z:\Jobs\A.rvt" becomes "\\srv\share\Jobs\A.rvt". Paths of two characters or fewer,
        /// paths whose second character is not ":" (UNC, relative or cloud paths), unmapped drives
        /// and any failure all return the input unchanged. A null input throws inside the try and
        /// comes back as null.
        /// </summary>
        public static string GetUNCPath(string localPath)
        {
            string retPath = localPath;
            try
            {
                if (localPath.Length > 2)
                {
                    if (localPath.Substring(1, 1) == ":")
                    {
                        // The buffer size, 512 characters, is passed in through i.
                        // WNetGetConnection writes the share name into sb and returns 0 on
                        // success. Only the drive part such as "Z:" is sent, and the rest of the
                        // path from index 2 is appended afterwards.
                        System.Text.StringBuilder sb = new System.Text.StringBuilder(512);
                        int i = sb.Capacity;

                        // Obtain the remot path from a local path
                        string x = localPath.Substring(0, 2);
                        uint result = WNetGetConnection(x, sb, ref i);
                        if (result == 0)
                        {
                            retPath = sb.ToString() + localPath.Substring(2);
                        }
                    }
                }
            }
            catch
            {
            }
            return retPath;
        }

        /// <summary>
        /// Runs for each document Revit opens. It first appends one line to the model open history,
        /// swallowing every error in that step, and then checks whether the document's DraftXL list
        /// points at files that changed since they were last checked, showing a notice in that
        /// case.
        /// </summary>
        public void OnOpen(object obj, Autodesk.Revit.DB.Events.DocumentOpenedEventArgs args)
        {

            Autodesk.Revit.ApplicationServices.Application MyApp = obj as Autodesk.Revit.ApplicationServices.Application;
            UIApplication mdoc = new UIApplication(MyApp);
            // The opened document, which need not be the active one (a background or API open).
            UIDocument UIDoc = new UIDocument(args.Document);
            Document MyDoc = UIDoc.Document;

            try
            {

                // Logging is switched on unconditionally here. Setting this to false skips the
                // history line but keeps the DraftXL check below.
                bool LogRevitOpenings = true;

                if (LogRevitOpenings)
                {
                    try
                    {
                        string ListFilePath;
                        ModelPath MyModelCentralDiskPath = null;
                        ModelPath MyModelCloudPath = null;
                        // Only workshared models have a central model path. A cloud model also
                        // yields a cloud path, but only the central path is read below.
                        if (MyDoc.IsWorkshared)
                        {
                            MyModelCentralDiskPath = MyDoc.GetWorksharingCentralModelPath();
                            if (MyDoc.IsModelInCloud)
                            {
                                MyModelCloudPath = MyDoc.GetCloudModelPath();
                            }
                        }
                        string ProjectCode = "";
                        string ContainerCode = "";
                        string Region = "";
                        string UserID = UIDoc.Application.Application.LoginUserId.ToString();
                        string UserCacheFolderPath = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData);
                        UserCacheFolderPath = UserCacheFolderPath + @"\Autodesk\Revit\Autodesk Revit " + UIDoc.Application.Application.VersionNumber + @"\CollaborationCache\" + UserID + @"\";
                        bool RevitModelIsCloud = false;


                        // A server-based central path (ServerPath true) supplies the project GUID,
                        // model GUID and region written to the log; for file-based or
                        // non-workshared models these three fields stay empty.
                        if (!(MyModelCentralDiskPath is null))
                        {
                            if (MyModelCentralDiskPath.ServerPath)
                            {
                                RevitModelIsCloud = true;
                                ProjectCode = MyModelCentralDiskPath.GetProjectGUID().ToString();
                                ContainerCode = MyModelCentralDiskPath.GetModelGUID().ToString();
                                Region = MyModelCentralDiskPath.Region;
                                ListFilePath = UserCacheFolderPath + ProjectCode + @"\" + ContainerCode + ".rvt";
                            }
                            else
                            {
                                ListFilePath = MyDoc.PathName;
                            }
                        }
                        else
                        {
                            ListFilePath = MyDoc.PathName;
                        }

                        // The logged path is the central model's user-visible path for workshared
                        // models, otherwise the document's own PathName. An unsaved new document
                        // has an empty PathName, so the file name is empty and no line is written.
                        string CentalModelDiskPath = null;
                        if (MyDoc.IsWorkshared)
                        {
                            if (!(MyDoc.GetWorksharingCentralModelPath() is null))
                                CentalModelDiskPath = ModelPathUtils.ConvertModelPathToUserVisiblePath(MyDoc.GetWorksharingCentralModelPath());
                        }
                        if (CentalModelDiskPath is null)
                            CentalModelDiskPath = MyDoc.PathName;
                        string CentralModelFilename = "";
                        if (!(CentalModelDiskPath is null))
                            CentralModelFilename = System.IO.Path.GetFileName(CentalModelDiskPath);

                        // Mapped drive letters are replaced by their share name; paths that do not
                        // start with a drive letter pass through unchanged.
                        CentalModelDiskPath = GetUNCPath(CentalModelDiskPath);
                        ListFilePath = null;
                        ListFilePath = MyDocsPath + @"\BradeRia Files\RFAutomation\";
                        // CreateDirectory does nothing when the folder already exists, so the
                        // append below does not fail for lack of a folder.
                        System.IO.Directory.CreateDirectory(ListFilePath);
                        string ModelOpenHistListFilePath = ListFilePath + @"ModelOpenHistory.txt";
                        string Timestamp = DateTime.Now.ToString();
                        string Username = Environment.UserName;
                        // VersionNumber is the release year and VersionBuild the build string.
                        // MyApp.Username is the name signed in to Revit, while
                        // Environment.UserName is the Windows account; both are logged.
                        string RevitServerVersion = MyApp.VersionNumber;
                        string RevitBuildVersion = MyApp.VersionBuild;
                        string Computer = Environment.MachineName;
                        string RevitAPIUserName = MyApp.Username;

                        if (CentralModelFilename != "")
                        {
                            // Writes one line per opening with eleven tab-separated fields, in
                            // this order: timestamp in the current culture's default format, file
                            // name, UNC or user-visible path, Revit version, project GUID, model
                            // GUID, region, build, machine name, Revit login name and Windows user
                            // name. AppendAllText creates the file on first use and writes UTF-16
                            // (Encoding.Unicode), so anything reading the file must decode it that
                            // way.
                            System.IO.File.AppendAllText(ModelOpenHistListFilePath, Timestamp + "\t" + CentralModelFilename + "\t" + CentalModelDiskPath + "\t" + RevitServerVersion + "\t" + ProjectCode + "\t" + ContainerCode + "\t" + Region + "\t" + RevitBuildVersion + "\t" + Computer + "\t" + RevitAPIUserName + "\t" + Username + Environment.NewLine, System.Text.Encoding.Unicode);
                        }

                    }
                    catch (Exception e)
                    {
                        string x = "";
                    }
                }
            }
            catch (Exception ex)
            {
                string x = "";
            }


            bool ForceOpenDraftXL;


            // Runs outside the logging try and after it, for every opened document.
            ForceOpenDraftXL = CheckIfUpdatedExcelFilesExist(MyDoc);


            if (ForceOpenDraftXL)
            {

                // As with the automation notice, the event is created first, and the window
                // receives this instance and the UIApplication.
                OpenDraftXLHandler handler = new OpenDraftXLHandler();
                ShouldOpenDraftXL = ExternalEvent.Create(handler);
                ModelessDraftXLNotice secondWith = new ModelessDraftXLNotice(this, mdoc);

                // Find out how big the screen is and put the window in the bottom right corner of it. - working but only on one screen

                System.Drawing.Rectangle r = Screen.GetWorkingArea(secondWith);

                // Bottom-right placement: X = Right - width and Y = Bottom - height. A 1920 by
                // 1040 working area and a 300 by 150 form give (1620, 890).
                secondWith.Location = new System.Drawing.Point(r.Right - secondWith.Size.Width, r.Bottom - secondWith.Size.Height);

                secondWith.Show();
            }
        }

        /// <summary>
        /// Returns true when the document's DraftXL list names a file that is missing or was
        /// written after the time recorded for it. It returns false when there is no list, the list
        /// path is empty, or every entry is current. The first such entry returns at once, and
        /// entries whose recorded time cannot be parsed are skipped.
        /// </summary>
        public bool CheckIfUpdatedExcelFilesExist(Autodesk.Revit.DB.Document MyDoc)
        {

            string DraftXLIniFilePath = GetDraftXLFilePath(MyDoc);

            // A null or empty path from GetDraftXLFilePath means the list's folder was not found,
            // so there is nothing to compare.
            if (DraftXLIniFilePath is null)
            {
                return false;
            }

            if (DraftXLIniFilePath == "")
            {
                return false;
            }

            if (System.IO.File.Exists(DraftXLIniFilePath))
            {
                string[] arrRFAutomationTaskList = System.IO.File.ReadAllLines(DraftXLIniFilePath);
                foreach (string line in arrRFAutomationTaskList)
                {
                    // Each line is tab-separated, with the file path in field 0 and the time of
                    // the last check in field 4. A line with fewer than five fields keeps an empty
                    // time, which fails parsing below and is skipped, but only after its file has
                    // passed the existence test.
                    string[] par = line.Split('\t');
                    string FilePath = par[0];
                    string DateTimeString = "";
                    try
                    {
                        DateTimeString = par[4];
                    }
                    catch (Exception ex) { }


                    string dat = "";
                    string FilePathToTest = FilePath;

                    // A leading %UserProfile% token is replaced by the current user's profile
                    // folder, so the same list resolves to each user's own profile. Only that
                    // token, at the start of the path, is expanded.
                    if (FilePath.StartsWith("%UserProfile%"))
                    {
                        string UserName = System.Environment.GetFolderPath(Environment.SpecialFolder.UserProfile);
                        FilePathToTest = FilePath.Replace("%UserProfile%", UserName);
                    }

                    // A listed file that does not exist counts as changed and returns true
                    // straight away. A blank line gives an empty path, which File.Exists reports
                    // as missing, so it also returns true.
                    if (!System.IO.File.Exists(FilePathToTest))
                        return true;

                    try
                    {
                        System.IO.FileInfo fileInfo = new System.IO.FileInfo(FilePathToTest);
                        DateTime dateModified = fileInfo.LastWriteTime;
                        // The recorded time is six underscore-separated numbers: year, month, day,
                        // hour, minute and second. A stamp of 14:30:00 against a file written at
                        // 14:45:00 on the same day compares as -1 (stamp earlier) and returns
                        // true; an equal or later stamp moves on to the next line. The stamp has
                        // no fraction of a second, so a file written at 14:30:00.4 is still later
                        // than a 14:30:00 stamp. Fewer than six parts, or a part that is not a
                        // number, throws and the line is skipped.
                        string[] arrDateTime = DateTimeString.Split('_');
                        string Year = arrDateTime[0];
                        string Month = arrDateTime[1];
                        string Day = arrDateTime[2];
                        string Hour = arrDateTime[3];
                        string Minute = arrDateTime[4];
                        string Second = arrDateTime[5];
                        DateTime LastValueCheckDate = new DateTime(Convert.ToInt32(Year), Convert.ToInt32(Month), Convert.ToInt32(Day), Convert.ToInt32(Hour), Convert.ToInt32(Minute), Convert.ToInt32(Second));
                        switch (DateTime.Compare(LastValueCheckDate, dateModified))
                        {
                            case -1:
                                return true;

                            case 0:

                            case 1:
                                break;
                        }
                    }
                    catch (Exception ex)
                    {
                        dat = "Unknown";
                    }
                }
            }
            else
            {
                return false;
            }


            return false;

        }

        /// <summary>
        /// Works out where the document's DraftXL list lives. Normally this is
        /// "DraftXLProjectFiles_&lt;model name&gt;.txt" beside the central model, or beside the
        /// file itself when not workshared. An RFSharedFilesPath value stored on the project's
        /// Project Information element replaces that folder. Returns "" when the chosen folder does
        /// not exist.
        /// </summary>
        private string GetDraftXLFilePath(Autodesk.Revit.DB.Document MyDoc)
        {

            string Dir;

            string ModelFilePath = null;
            if (MyDoc.IsWorkshared)
            {
                Autodesk.Revit.DB.ModelPath MyModelCentralDiskPath;
                MyModelCentralDiskPath = MyDoc.GetWorksharingCentralModelPath();
                if (!(MyModelCentralDiskPath is null))
                    ModelFilePath = Autodesk.Revit.DB.ModelPathUtils.ConvertModelPathToUserVisiblePath(MyModelCentralDiskPath);
            }
            if (ModelFilePath is null)
                ModelFilePath = MyDoc.PathName;

            string CentralModelDiskPath = "";
            if (!(ModelFilePath is null))
                CentralModelDiskPath = ModelFilePath;
            else
                CentralModelDiskPath = ModelFilePath;

            string CentralModelFilename = "";
            if (!(CentralModelDiskPath is null))
                CentralModelFilename = System.IO.Path.GetFileName(CentralModelDiskPath);

            // Drops the last four characters, which for an .rvt file is the extension. For
            // "C:\Jobs\Tower.rvt" the name becomes "Tower", and the result below is
            // "C:\Jobs\DraftXLProjectFiles_Tower.txt". Names of four characters or fewer are kept
            // whole.
            if (CentralModelFilename.Length > 4)
            {
                CentralModelFilename = CentralModelFilename.Substring(0, CentralModelFilename.Length - 4);
            }

            Dir = System.IO.Path.GetDirectoryName(CentralModelDiskPath);

            // Strings.Right gives the last character; a backslash is added when it is missing so
            // that the file name can be appended directly.
            if (Microsoft.VisualBasic.Strings.Right(Dir, 1) != @"\")
                Dir = Dir + @"\";

            string OverrideDirectory = "";

            try
            {
                // The schema is rebuilt with a fixed GUID on each call, and GetEntity then looks
                // for data stored under that GUID on Project Information. The GUID and the field
                // name identify the stored value, so changing either makes values already saved in
                // projects unreachable.
                SchemaBuilder MySchemaBuilder = new SchemaBuilder(new Guid("DF0080CB-DA99-40DC-9415-E53F280AA1FD"));
                MySchemaBuilder.SetReadAccessLevel(AccessLevel.Public); // allow anyone to read the object
                MySchemaBuilder.SetWriteAccessLevel(AccessLevel.Vendor); // restrict writing to this vendor only
                MySchemaBuilder.SetVendorId("RUSH"); // required because of restricted write-access
                const string FieldName = "RFSharedFilesPath";
                FieldBuilder JSONFieldBuilder = MySchemaBuilder.AddSimpleField(FieldName, typeof(string));
                string SchemaName = "RFProjects";
                MySchemaBuilder.SetSchemaName(SchemaName);

                // Create the schema
                Schema MySchema = MySchemaBuilder.Finish();

                Entity ProjectInfoEnt = new Entity(MySchema);
                Field jsonField = MySchema.GetField(FieldName);

                // When an entity is found, its string replaces the folder, with a leading
                // %UserProfile% expanded and a trailing backslash ensured. Any failure while
                // building the schema or reading the value is swallowed and leaves Dir at the
                // model's own folder.
                if (!(MyDoc.ProjectInformation is null))
                {
                    Entity ProjInformationRFEnt = MyDoc.ProjectInformation.GetEntity(MySchema);
                    if (!(ProjInformationRFEnt is null))
                    {
                        if (!(ProjInformationRFEnt.Schema is null))
                        {
                            try
                            {
                                OverrideDirectory = ProjInformationRFEnt.Get<String>(jsonField);
                                if (OverrideDirectory.StartsWith("%UserProfile%"))
                                {
                                    string UserName = System.Environment.GetFolderPath(Environment.SpecialFolder.UserProfile);
                                    OverrideDirectory = OverrideDirectory.Replace("%UserProfile%", UserName);
                                }
                                Dir = OverrideDirectory;
                                if (Microsoft.VisualBasic.Strings.Right(Dir, 1) != @"\")
                                    Dir = Dir + @"\";
                            }
                            catch (Exception ex)
                            {
                            }
                        }
                    }
                }
            }
            catch
            {
            }

            // A null override counts as none. Both checks below then return "" for a missing
            // folder, whether it came from the model path or from the override. The list file
            // itself is not checked here; CheckIfUpdatedExcelFilesExist does that.
            if (OverrideDirectory is null)
                OverrideDirectory = "";

            if (OverrideDirectory == "")
            {
                if (!System.IO.Directory.Exists(Dir))
                {
                    return "";
                }
            }



            if (!System.IO.Directory.Exists(Dir))
            {
                return "";
            }

            return Dir + "DraftXLProjectFiles_" + CentralModelFilename + ".txt";

        }

        /// <summary>
        /// Revit calls this when closing. When the domain name contains the string tested below,
        /// the update check goes to CheckRibbonUpdates and the network shares. Elsewhere it
        /// compares local component versions with a downloaded list and may offer to run a bundled
        /// updater. Every return here gives Succeeded, including the early exits.
        /// </summary>
        public Result OnShutdown(UIControlledApplication application)
        {
            //Update Ribbon DLL
            int MyResult = 1;
            if ((Environment.UserDomainName.ToUpper().Contains("GARNETRA2")))
            {
                CheckRibbonUpdates();

            }
            else
            {

                string ListFilePath = null;
                ListFilePath = System.Environment.GetFolderPath(System.Environment.SpecialFolder.MyDocuments);


                string ParXfmrDLLVersion = null;
                string AddInsDLLVersion = null;
                string BridgeDLLVersion = null;
                string RibbonDLLVersion = null;
                string CodeAnalysisCSharpDLLVersion = null;
                string CodeAnalysisDLLVersion = null;

                string WebParXfmrDLLVersion = null;
                string WebAddInsDLLVersion = null;
                string WebBridgeDLLVersion = null;
                string WebRibbonDLLVersion = null;
                string WebCodeAnalysisCSharpDLLVersion = null;
                string WebCodeAnalysisDLLVersion = null;

                // The local update ini in the Updates folder holds the installed version of each
                // of six components under keys such as "2025Ribbon". The two CodeAnalysis keys
                // carry no year prefix.
                ListFilePath = ListFilePath + @"\BradeRia Files\Updates\";

                System.IO.Directory.CreateDirectory(ListFilePath);
                string LocalUpdateIniFilePath = null;
                LocalUpdateIniFilePath = ListFilePath + "Updates" + VersionYear + ".ini";
                if (System.IO.File.Exists(LocalUpdateIniFilePath))
                {
                    ParXfmrDLLVersion = FileRoutines.GetValueFromUpdateIni(VersionYear + "ParameterXfmr", LocalUpdateIniFilePath);
                    AddInsDLLVersion = FileRoutines.GetValueFromUpdateIni(VersionYear + "AddIns", LocalUpdateIniFilePath);
                    BridgeDLLVersion = FileRoutines.GetValueFromUpdateIni(VersionYear + "Bridge", LocalUpdateIniFilePath);
                    RibbonDLLVersion = FileRoutines.GetValueFromUpdateIni(VersionYear + "Ribbon", LocalUpdateIniFilePath);
                    CodeAnalysisCSharpDLLVersion = FileRoutines.GetValueFromUpdateIni("CodeAnalysis_CSharp", LocalUpdateIniFilePath);
                    CodeAnalysisDLLVersion = FileRoutines.GetValueFromUpdateIni("CodeAnalysis", LocalUpdateIniFilePath);
                }
                else
                {
                    // When the local ini is missing, FileRoutines.CreateNewUpdateIni runs first,
                    // and the same keys are then read from the same path.
                    FileRoutines.CreateNewUpdateIni();
                    ParXfmrDLLVersion = FileRoutines.GetValueFromUpdateIni(VersionYear + "ParameterXfmr", LocalUpdateIniFilePath);
                    AddInsDLLVersion = FileRoutines.GetValueFromUpdateIni(VersionYear + "AddIns", LocalUpdateIniFilePath);
                    BridgeDLLVersion = FileRoutines.GetValueFromUpdateIni(VersionYear + "Bridge", LocalUpdateIniFilePath);
                    RibbonDLLVersion = FileRoutines.GetValueFromUpdateIni(VersionYear + "Ribbon", LocalUpdateIniFilePath);
                    CodeAnalysisCSharpDLLVersion = FileRoutines.GetValueFromUpdateIni("CodeAnalysis_CSharp", LocalUpdateIniFilePath);
                    CodeAnalysisDLLVersion = FileRoutines.GetValueFromUpdateIni("CodeAnalysis", LocalUpdateIniFilePath);
                }

                string WebUpdateIniFilePath = null;
                // The downloaded list is saved next to the local one as WebUpdates plus the
                // version year, overwriting any earlier copy. The download goes through the system
                // proxy using the user's default credentials.
                WebUpdateIniFilePath = ListFilePath + @"WebUpdates" + VersionYear + ".ini";

                // The updates folder's address is [WebUpdatesAddress] in RFSettings.ini, by default
                // the vendor's.
                string WebUpdatesAddress = FileRoutines.GetValueFromUpdateIni("WebUpdatesAddress", MyDocsPath + @"\BradeRia Files\RFSettings.ini");
                if (WebUpdatesAddress == "") WebUpdatesAddress = "https://www.toolsvendor.example/updates/";
                // A failed download is ignored. A copy saved by an earlier shutdown then remains
                // on disk and is read below as if it were current.
                try
                {
                    System.Net.WebClient client = new System.Net.WebClient();
                    client.Proxy = System.Net.WebRequest.DefaultWebProxy;
                    client.Proxy.Credentials = System.Net.CredentialCache.DefaultCredentials;
                    client.DownloadFile(WebUpdatesAddress + "WebUpdates" + VersionYear + ".ini", WebUpdateIniFilePath);
                }
                catch (Exception ex)
                {

                }

                //Get the version skip value first to avoid duplicate prompts
                string WebUpdatesVersion;
                WebUpdatesVersion = "Temp";
                // WebUpdatesVersion is the six web versions joined with no separator. It acts as a
                // fingerprint of this web release and is compared with the skip value stored in
                // RFSettings.ini. Without any web list it stays "Temp".
                if (System.IO.File.Exists(WebUpdateIniFilePath))
                {
                    WebParXfmrDLLVersion = FileRoutines.GetValueFromUpdateIni(VersionYear + "ParameterXfmr", WebUpdateIniFilePath);
                    WebAddInsDLLVersion = FileRoutines.GetValueFromUpdateIni(VersionYear + "AddIns", WebUpdateIniFilePath);
                    WebBridgeDLLVersion = FileRoutines.GetValueFromUpdateIni(VersionYear + "Bridge", WebUpdateIniFilePath);
                    WebRibbonDLLVersion = FileRoutines.GetValueFromUpdateIni(VersionYear + "Ribbon", WebUpdateIniFilePath);
                    WebCodeAnalysisCSharpDLLVersion = FileRoutines.GetValueFromUpdateIni("CodeAnalysis_CSharp", WebUpdateIniFilePath);
                    WebCodeAnalysisDLLVersion = FileRoutines.GetValueFromUpdateIni("CodeAnalysis", WebUpdateIniFilePath);
                    WebUpdatesVersion = WebParXfmrDLLVersion + WebAddInsDLLVersion + WebBridgeDLLVersion + WebRibbonDLLVersion + WebCodeAnalysisCSharpDLLVersion + WebCodeAnalysisDLLVersion;
                }
                else
                {
                    WebParXfmrDLLVersion = "1.0.0.00";
                    WebAddInsDLLVersion = "1.0.0.00";
                    WebBridgeDLLVersion = "1.0.0.00";
                    WebRibbonDLLVersion = "1.0.0.00";
                    WebCodeAnalysisCSharpDLLVersion = "1.0.0.00";
                    WebCodeAnalysisDLLVersion = "1.0.0.00";

                }

                string IniFilePath = null;
                IniFilePath = MyDocsPath + @"\BradeRia Files\RFSettings.ini";
                string VersionSkip = FileRoutines.GetValueFromUpdateIni(VersionYear + "UpdateVersionToSkip", IniFilePath);
                // If the user chose to skip exactly this web release, nothing more happens. A
                // change in any one web version changes the fingerprint, so the prompt comes back.
                if  (WebUpdatesVersion == VersionSkip)
                {
                    return Result.Succeeded;
                }

                // acceptedValues collects the file name of each component whose web version is
                // newer, and acceptedValuesCounter counts them; each hit grows the array by one
                // slot.
                string[] acceptedValues = null;
                System.Array.Resize<string>(ref acceptedValues, 1);
                int acceptedValuesCounter = 0;
                acceptedValuesCounter = 0;

                // A component is listed only when the web version is newer than the local one.
                if (IsNewerVersion(WebParXfmrDLLVersion, ParXfmrDLLVersion))
                {
                    System.Array.Resize(ref acceptedValues, acceptedValuesCounter + 1);
                    acceptedValues[acceptedValuesCounter] = VersionYear + "ParameterXfmr.dll";
                    acceptedValuesCounter++;
                }
                if (IsNewerVersion(WebAddInsDLLVersion, AddInsDLLVersion))
                {
                    System.Array.Resize(ref acceptedValues, acceptedValuesCounter + 1);
                    acceptedValues[acceptedValuesCounter] = VersionYear + "AddIns.dll";
                    acceptedValuesCounter++;
                }
                if (IsNewerVersion(WebBridgeDLLVersion, BridgeDLLVersion))
                {
                    System.Array.Resize(ref acceptedValues, acceptedValuesCounter + 1);
                    acceptedValues[acceptedValuesCounter] = VersionYear + "Bridge.dll";
                    acceptedValuesCounter++;
                }

                bool RibbonUpdate = false;
                if (IsNewerVersion(WebRibbonDLLVersion, RibbonDLLVersion))
                {
                    System.Array.Resize(ref acceptedValues, acceptedValuesCounter + 1);
                    acceptedValues[acceptedValuesCounter] = VersionYear + "Ribbon.dll";
                    acceptedValuesCounter++;
                    RibbonUpdate = true;
                }

                if (IsNewerVersion(WebCodeAnalysisCSharpDLLVersion, CodeAnalysisCSharpDLLVersion))
                {
                    System.Array.Resize(ref acceptedValues, acceptedValuesCounter + 1);
                    acceptedValues[acceptedValuesCounter] = "Microsoft.CodeAnalysis.CSharp.dll";
                    acceptedValuesCounter++;
                }

                if (IsNewerVersion(WebCodeAnalysisDLLVersion, CodeAnalysisDLLVersion))
                {
                    System.Array.Resize(ref acceptedValues, acceptedValuesCounter + 1);
                    acceptedValues[acceptedValuesCounter] = "Microsoft.CodeAnalysis.dll";
                    acceptedValuesCounter++;
                }

                // Nothing is newer, so the user is not prompted.
                if (acceptedValuesCounter == 0)
                {
                    return Result.Succeeded;
                }

                // Yes writes an .exe from the ribbon assembly's embedded resource and starts it.
                // No leads to a second question about skipping this release.
                DialogResult dialogResult = MessageBox.Show("New features for ZenvaRex Tools for Revit are now available.  Would you like to update now?" + "\n\n" + "Release notes are available using the documentation button or on www.toolsvendor.example", "BradeRia Update", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1);
                if (dialogResult == DialogResult.Yes)
                {
                    
                    try
                    {

                        string UpdateFilePath;
                        // try saving the file to the updates folder first
                        UpdateFilePath = ListFilePath + VersionYear + "BradeRiaWebUpdtr.exe";
                        // When the Documents-based updates path contains "C:", the file is written
                        // there first, with the temp folder as fallback. Otherwise the temp folder
                        // is tried first and the updates folder is the fallback. An error during
                        // the fallback write ends the attempt through the outer catch.
                        if (UpdateFilePath.Contains("C:"))
                        {
                            try
                            {
                                System.IO.File.WriteAllBytes(UpdateFilePath, Ribbon.Properties.Resources._2025DaltaZa);
                            }
                            catch (Exception ex)
                            {

                                // try writing to the temp file directory then
                                UpdateFilePath = System.IO.Path.GetTempPath() + VersionYear + "BradeRiaWebUpdtr.exe";
                                System.IO.File.WriteAllBytes(UpdateFilePath, Ribbon.Properties.Resources._2025DaltaZa);
                            }
                        }
                        else
                        {
                            try
                            {
                                // try writing to the temp file directory first
                                UpdateFilePath = System.IO.Path.GetTempPath() + VersionYear + "BradeRiaWebUpdtr.exe";
                                System.IO.File.WriteAllBytes(UpdateFilePath, Ribbon.Properties.Resources._2025DaltaZa);

                            }
                            catch (Exception ex)
                            {
                                // try saving the file to the updates folder then
                                UpdateFilePath = ListFilePath + VersionYear + "BradeRiaWebUpdtr.exe";
                                System.IO.File.WriteAllBytes(UpdateFilePath, Ribbon.Properties.Resources._2025DaltaZa);


                            }
                        }

                        string strng = typeof(GARRILORRibbon).Assembly.Location;
                        string strng2 = strng.Replace(VersionYear + "Ribbon.dll", VersionYear + "Ribbon.dll");
                        // Debug is fixed at false, so the start below always runs.
                        bool Debug = false;

                        // UseShellExecute starts the .exe through the Windows shell. If starting
                        // fails, the verb is cleared and the start is tried once more; a second
                        // failure falls to the outer catch.
                        System.Diagnostics.ProcessStartInfo start = new System.Diagnostics.ProcessStartInfo();
                        start.UseShellExecute = true;
                        start.FileName = UpdateFilePath;
                        if (Debug == false)
                        {
                            try
                            {
                                System.Diagnostics.Process.Start(start);
                            }
                            catch (Exception ex)
                            {
                                // try again without a verb
                                start.Verb = "";
                                System.Diagnostics.Process.Start(start);
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        // Every error from writing or starting the file ends here and is
                        // swallowed, so shutdown goes on either way.
                        if (ex.Message.Contains("being used"))
                        {
                        }
                        else
                        {

                        }
                    }
                }
                else
                {
                    // Answering Yes stores the fingerprint under the version-prefixed
                    // UpdateVersionToSkip key in RFSettings.ini, which the check above compares on
                    // the next shutdown. Answering No stores nothing, so the prompt repeats next
                    // time.
                    DialogResult dialogResult2 = MessageBox.Show("Would you like to skip this update?  You will not be reminded until a newer version is available.", "BradeRia Update", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1);
                    if (dialogResult2 == DialogResult.Yes)
                    {
                        FileRoutines.WriteorCreateValueAndIni(IniFilePath, VersionYear + "UpdateVersionToSkip", WebUpdatesVersion);
                        MessageBox.Show("Skipped.  Use the Get Updates button at any time to manually update.  You can also download the latest .exe installer from www.toolsvendor.example to receive the latest features.", "BradeRia Update Skipped");
                    }
                }
            }
            return Result.Succeeded;

        }

        // Versions are compared part by part as numbers, so 1.0.0.10 is newer than 1.0.0.9; a value
        // that is empty or not a version counts as the lowest.
        private static bool IsNewerVersion(string WebVersion, string LocalVersion)
        {
            System.Version.TryParse(WebVersion, out System.Version Web);
            System.Version.TryParse(LocalVersion, out System.Version Local);
            return (Web ?? new System.Version()) > (Local ?? new System.Version());
        }

        /// <summary>
        /// Builds the tab and up to three panels. Each tool's visibility comes from a ShowButton_
        /// key in the settings ini, and almost every command button is wired to a class in the
        /// Bridge DLL chosen below. All buttons share one contextual help link. A version mismatch
        /// shows a message and builds nothing.
        /// </summary>
        private void CreateGARRILORRibbon(UIControlledApplication application)
        {

            string HelpLocation;
            // The help page sits in a Help folder beside this DLL: "2025Ribbon.dll" in the
            // assembly path is replaced by the page's relative path. A Url-type ContextualHelp
            // opens that location when the user presses F1 on a button that carries it.
            HelpLocation = typeof(GARRILORRibbon).Assembly.Location.Replace(VersionYear + "Ribbon.dll", "Help/ZenvarexToolsForRevit" + VersionYear + "Help.htm");
            ContextualHelp contexHelp = new ContextualHelp(ContextualHelpType.Url, HelpLocation);

            if (application.ControlledApplication.VersionNumber != VersionYear)
            {
                MessageBox.Show("This version of Revit appears to be unsupported by this application.  Please contact the supplier if you feel you have received this in error.", "BradeRia Version Exception");
                return;
            }


            // Internal folder check
            bool IsInternal = false;
            // Both flags are fixed here. IsInternal is false, so the tab name always comes from
            // settings. UseKeyboardShortcutForHelp is true, so help is attached to every button
            // and the Settings panel is built.
            bool UseKeyboardShortcutForHelp = false;
            IsInternal = false;


            UseKeyboardShortcutForHelp = true;


            string ListFilePath = null;
            ListFilePath = System.Environment.GetFolderPath(System.Environment.SpecialFolder.MyDocuments);
            string FolderPath = null;
            FolderPath = ListFilePath + @"\BradeRia Files\";

            try
            {
                // CreateDirectory leaves an existing folder alone. A failure is ignored, and
                // ReadValueFromIni then finds no file and returns "".
                System.IO.Directory.CreateDirectory(FolderPath);
            }
            catch (Exception ex)
            {

            }


            string IniFilePath = null;
            IniFilePath = FolderPath + "RFSettings.ini";
            // UseNetworkSettings = true, in any letter case, redirects every later read to the
            // file named by NetworkSettingsFilePath. Only one hop is followed, because that key is
            // not read again from the network file.
            if (ReadValueFromIni("UseNetworkSettings", IniFilePath).ToLower() == "true")
            {
                IniFilePath = ReadValueFromIni("NetworkSettingsFilePath", IniFilePath);
            }

            string ToolBarName = ReadValueFromIni("ToolBarName", IniFilePath);

            if (String.IsNullOrEmpty(ToolBarName))
            {
                ToolBarName = "BradeRia";
            }

            bool BtnPT = false;
            // Each tool is shown unless its key reads "false" in any letter case. A missing key, a
            // missing file or any other value such as "no" or "0" leaves it visible. For example,
            // "[ShowButton_DraftXL]=False" hides DraftXL, while "[ShowButton_DraftXL]=" shows it.
            if (ReadValueFromIni("ShowButton_ParameterTransformer", IniFilePath).ToLower() == "false")
            {
                BtnPT = false;
            }
            else
            {
                BtnPT = true;
            }
            bool Btn3D = false;
            if (ReadValueFromIni("ShowButton_3DSections", IniFilePath).ToLower() == "false")
            {
                Btn3D = false;
            }
            else
            {
                Btn3D = true;
            }

            bool BtnPS = false;
            if (ReadValueFromIni("ShowButton_ParameterScheduler", IniFilePath).ToLower() == "false")
            {
                BtnPS = false;
            }
            else
            {
                BtnPS = true;
            }
            bool BtnProjSetup = false;
            if (ReadValueFromIni("ShowButton_ProjectSetup", IniFilePath).ToLower() == "false")
            {
                BtnProjSetup = false;
            }
            else
            {
                BtnProjSetup = true;
            }
            bool BtnPL = false;
            if (ReadValueFromIni("ShowButton_ParameterLinker", IniFilePath).ToLower() == "false")
            {
                BtnPL = false;
            }
            else
            {
                BtnPL = true;
            }
            bool BtnDXL = false;
            if (ReadValueFromIni("ShowButton_DraftXL", IniFilePath).ToLower() == "false")
            {
                BtnDXL = false;
            }
            else
            {
                BtnDXL = true;
            }
            bool BtnET = false;
            if (ReadValueFromIni("ShowButton_ElementTag", IniFilePath).ToLower() == "false")
            {
                BtnET = false;
            }
            else
            {
                BtnET = true;
            }
            bool BtnQuickClash = false;
            if (ReadValueFromIni("ShowButton_QuickClash", IniFilePath).ToLower() == "false")
            {
                BtnQuickClash = false;
            }
            else
            {
                BtnQuickClash = true;
            }
            bool BtnPF = false;
            if (ReadValueFromIni("ShowButton_ProjectFolder", IniFilePath).ToLower() == "false")
            {
                BtnPF = false;
            }
            else
            {
                BtnPF = true;
            }
            bool BtnMEX = false;
            if (ReadValueFromIni("ShowButton_ExportRVTNWC", IniFilePath).ToLower() == "false")
            {
                BtnMEX = false;
            }
            else
            {
                BtnMEX = true;
            }
            bool BtnRFAutom = false;
            if (ReadValueFromIni("ShowButton_RFAutomator", IniFilePath).ToLower() == "false")
            {
                BtnRFAutom = false;
            }
            else
            {
                BtnRFAutom = true;
            }
            bool BtnCS = false;
            if (ReadValueFromIni("ShowButton_RunCS", IniFilePath).ToLower() == "false")
            {
                BtnCS = false;
            }
            else
            {
                BtnCS = true;
            }
            bool BtnRC = false;
            if (ReadValueFromIni("ShowButton_RayCastTools", IniFilePath).ToLower() == "false")
            {
                BtnRC = false;
            }
            else
            {
                BtnRC = true;
            }
            bool BtnZoomSel = false;
            if (ReadValueFromIni("ShowButton_ZoomSelection", IniFilePath).ToLower() == "false")
            {
                BtnZoomSel = false;
            }
            else
            {
                BtnZoomSel = true;
            }
            bool BtnOpenCADLink = false;
            if (ReadValueFromIni("ShowButton_OpenCADLink", IniFilePath).ToLower() == "false")
            {
                BtnOpenCADLink = false;
            }
            else
            {
                BtnOpenCADLink = true;
            }
            bool BtnCkt = false;
            if (ReadValueFromIni("ShowButton_Circuiting", IniFilePath).ToLower() == "false")
            {
                BtnCkt = false;
            }
            else
            {
                BtnCkt = true;
            }
            bool BtnFreeMove = false;
            if (ReadValueFromIni("ShowButton_FreeMove", IniFilePath).ToLower() == "false")
            {
                BtnFreeMove = false;
            }
            else
            {
                BtnFreeMove = true;
            }
            bool BtnSpaceAndZoneTools = false;
            if (ReadValueFromIni("ShowButton_SpaceAndZoneTools", IniFilePath).ToLower() == "false")
            {
                BtnSpaceAndZoneTools = false;
            }
            else
            {
                BtnSpaceAndZoneTools = true;
            }
            bool BtnGetUpdates = false;
            if (ReadValueFromIni("ShowButton_GetUpdates", IniFilePath).ToLower() == "false")
            {
                BtnGetUpdates = false;
            }
            else
            {
                BtnGetUpdates = true;
            }
            bool BtnGetLicense = false;
            if (ReadValueFromIni("ShowButton_Licensing", IniFilePath).ToLower() == "false")
            {
                BtnGetLicense = false;
            }
            else
            {
                BtnGetLicense = true;
            }



            // Get location of current ribbon DLL
            string BridgeDLL = "";
            // Every tool button names this assembly path, so Revit loads the command classes from
            // whichever Bridge DLL is picked here. It starts as the file beside this ribbon DLL,
            // found by swapping "2025Ribbon.dll" for "2025Bridge.dll" in the path.
            BridgeDLL = typeof(GARRILORRibbon).Assembly.Location.Replace(VersionYear + "Ribbon.dll", VersionYear + "Bridge.dll");

            // Create a custom ribbon tab
            string tab = "";


            if (IsInternal)
            {
                tab = "GARNETRA";
            }
            else
            {
                tab = ToolBarName;
                ListFilePath = System.Environment.GetFolderPath(System.Environment.SpecialFolder.MyDocuments);
                string BridgeUpdateLocation = null;
                BridgeUpdateLocation = ListFilePath + @"\BradeRia Files\Updates\" + VersionYear + @"UpdatedLibraries\" + VersionYear + "Bridge.dll";
                // The updated copy in the user's Documents wins over the one under C:\BradeRia;
                // otherwise the one beside the ribbon stays.
                if (System.IO.File.Exists(BridgeUpdateLocation))
                {
                    BridgeDLL = BridgeUpdateLocation;
                }
                else
                {
                    if (System.IO.File.Exists(@"C:\BradeRia\" + VersionYear + @"UpdatedLibraries\" + VersionYear + "Bridge.dll"))
                    {
                        BridgeUpdateLocation = @"C:\BradeRia\" + VersionYear + @"UpdatedLibraries\" + VersionYear + "Bridge.dll";
                        BridgeDLL = BridgeUpdateLocation;
                    }
                }
            }

            // All panels below are added to this tab, named by ToolBarName or the fallback set
            // above.
            application.CreateRibbonTab(tab);

            string PanelOne = "Shared Tools";
            RibbonPanel ribbonPanelOne = null;

            // Panel one exists only if at least one of its fifteen tools is shown. Every block
            // below that adds to ribbonPanelOne tests one of these same flags, so the panel is
            // never null where it is used.
            if (BtnRC | BtnZoomSel | BtnOpenCADLink | BtnPF | BtnDXL | BtnPL | BtnPS | Btn3D | BtnPT | BtnET | BtnProjSetup | BtnQuickClash | BtnMEX | BtnRFAutom | BtnCS)
            {
                ribbonPanelOne = application.CreateRibbonPanel(tab, PanelOne);
            }

            if (BtnPT)
            {

                // PushButtonData takes an internal name, a caption ("\n" splits it over two lines
                // on a large button), the assembly path, and the full name of the command class
                // Revit creates when the button is clicked.
                PushButtonData ParameterTransformerPushButton = new PushButtonData("ParameterTransformer", "Model Manager\n/Parameter Transformer", BridgeDLL, "Revit.GARRILOR.Updateparametermodifier");
                PushButton ParameterTransformerButton = ribbonPanelOne.AddItem(ParameterTransformerPushButton) as PushButton;
                ParameterTransformerButton.ToolTip = "Export and import data to/from Excel. Advanced filtering of elements based on parameter or property values.  Modify parameter data of multiple families and categories simultaneously.";

                // The 16 and 32 resource variants feed Image and LargeImage, converted by
                // LoadBitmap.
                ParameterTransformerButton.Image = LoadBitmap(Properties.Resources.ParameterTransformer16);
                ParameterTransformerButton.LargeImage = LoadBitmap(Properties.Resources.ParameterTransformer32);

                // LongDescription is the extended tooltip text, and each bullet here starts on a
                // new line.
                string ParameterTransformerToolTopLong = "Model Manager/Parameter Transformer Features:\n";
                ParameterTransformerToolTopLong += "\n     •  Perform advanced filtering of elements by parameter or property values";
                ParameterTransformerToolTopLong += "\n     •  Export element data to Excel for advanced manipulation, concatenation, and calculations";
                ParameterTransformerToolTopLong += "\n     •  Import modified data from Excel into Revit elements";
                ParameterTransformerToolTopLong += "\n     •  Search and export model data including parameters, locations, creator of elements, etc.";
                ParameterTransformerToolTopLong += "\n     •  Modify parameters of multiple families and categories simultaneously and export to shared Excel schedule ";
                ParameterTransformerToolTopLong += "\n     •  Automatically fill out parameter values with sequential numbering";
                ParameterTransformerToolTopLong += "\n     •  Find and replace text in parameter values";
                ParameterTransformerToolTopLong += "\n     •  Filter and select project settings like copying and pasting only selected view templates between projects";
                ParameterTransformerToolTopLong += "\n     •  Edit Key Schedules using Excel";
                ParameterTransformerToolTopLong += "\n     •  Create new shared parameters with associated data when importing from Excel";
                ParameterTransformerToolTopLong += "\n     •  Query and export linked model data";
                ParameterTransformerToolTopLong += "\n     •  Rename family types using Excel";
                ParameterTransformerToolTopLong += "\n     •  Purge categories or filtered selection out of a model";
                ParameterTransformerToolTopLong += "\n     •  Insert existing views onto existing sheets by specifying a sheet number in Excel";
                ParameterTransformerToolTopLong += "\n     •  Control alignment and view visual styles of all viewports using Excel";

                ParameterTransformerButton.LongDescription = ParameterTransformerToolTopLong;

                // Attaching the shared ContextualHelp makes F1 on this button open the help page
                // built at the top of the method. Every button below repeats this under the same
                // flag.
                if (UseKeyboardShortcutForHelp)
                {
                    ParameterTransformerButton.SetContextualHelp(contexHelp);
                }

            }

            if (Btn3D)
            {

                // A pulldown groups several commands under one button. Its data carries only the
                // caption, tooltip and images; the commands are added with AddPushButton once the
                // pulldown has been placed on the panel.
                PulldownButtonData ThreeDPulldownData = new PulldownButtonData("3DViews", "3D Sections");
                ThreeDPulldownData.ToolTip = "Create custom 3D section boxes for coordination";
                ThreeDPulldownData.Image = LoadBitmap(Properties.Resources.SectionBox16);
                ThreeDPulldownData.LargeImage = LoadBitmap(Properties.Resources.SectionBox32);

                if (UseKeyboardShortcutForHelp)
                {
                    ThreeDPulldownData.SetContextualHelp(contexHelp);
                }

                // AddItem returns the placed RibbonItem, which is cast to PulldownButton so that
                // the six section-box commands can be added to it.
                PulldownButton dropdown = ribbonPanelOne.AddItem(ThreeDPulldownData) as PulldownButton;


                //Draw a rectangle
                PushButton ThreeDBoxPushButton = dropdown.AddPushButton(new PushButtonData("3DBox", "Draw Box", BridgeDLL, "Revit.GARRILOR.UpdateCreate3DViewsDrawBox"));
                ThreeDBoxPushButton.ToolTip = "Draw a rectangle to create a 3D Section Box of your selection";
                ThreeDBoxPushButton.LargeImage = LoadBitmap(Properties.Resources.SectionBox32);
                ThreeDBoxPushButton.Image = LoadBitmap(Properties.Resources.SectionBox16);

                if (UseKeyboardShortcutForHelp)
                {
                    ThreeDBoxPushButton.SetContextualHelp(contexHelp);
                }

                //Draw a rectangle - show cut box
                PushButton ThreeDBoxShowCutPlanePushButton = dropdown.AddPushButton(new PushButtonData("3DBoxShowCutPlane", "Draw Box (Show Cut Plane)", BridgeDLL, "Revit.GARRILOR.UpdateCreate3DViewsDrawBoxShowCutPlane"));
                ThreeDBoxShowCutPlanePushButton.ToolTip = "Draw a rectangle to create a 3D Section Box of your selection based on the current view range.  Show the cut plane of the current view range.";
                ThreeDBoxShowCutPlanePushButton.LargeImage = LoadBitmap(Properties.Resources.SectionBox32);
                ThreeDBoxShowCutPlanePushButton.Image = LoadBitmap(Properties.Resources.SectionBox16);

                if (UseKeyboardShortcutForHelp)
                {
                    ThreeDBoxShowCutPlanePushButton.SetContextualHelp(contexHelp);
                }

                //Selection
                PushButton ThreeDSelectedPushButton = dropdown.AddPushButton(new PushButtonData("SelectedItems", "Selected Items", BridgeDLL, "Revit.GARRILOR.UpdateCreate3DViewsSelectedItems"));
                ThreeDSelectedPushButton.ToolTip = "Create a 3D Section Box around your selected items";
                ThreeDSelectedPushButton.LargeImage = LoadBitmap(Properties.Resources.SectionBox32);
                ThreeDSelectedPushButton.Image = LoadBitmap(Properties.Resources.SectionBox16);

                if (UseKeyboardShortcutForHelp)
                {
                    ThreeDSelectedPushButton.SetContextualHelp(contexHelp);
                }

                //Current level
                PushButton ThreeDLevelOnlyPushButton = dropdown.AddPushButton(new PushButtonData("3DLevelOnly", "Current Level", BridgeDLL, "Revit.GARRILOR.UpdateCreate3DViewsLevelOnly"));
                ThreeDLevelOnlyPushButton.ToolTip = "Create a new 3D View for the current level";
                ThreeDLevelOnlyPushButton.LargeImage = LoadBitmap(Properties.Resources.FloorPlan3D32);
                ThreeDLevelOnlyPushButton.Image = LoadBitmap(Properties.Resources.FloorPlan3D16);

                if (UseKeyboardShortcutForHelp)
                {
                    ThreeDLevelOnlyPushButton.SetContextualHelp(contexHelp);
                }

                //Ceiling space
                PushButton CeilingPushButton = dropdown.AddPushButton(new PushButtonData("3DCeiling", "Current Level Ceiling", BridgeDLL, "Revit.GARRILOR.UpdateCreate3DViewsCeiling"));
                CeilingPushButton.ToolTip = "Create a new 3D View for the ceiling space of the current level (Use tool in 3D view or other non-plan view to create for all levels)";
                CeilingPushButton.LargeImage = LoadBitmap(Properties.Resources.CeilingSlice32);
                CeilingPushButton.Image = LoadBitmap(Properties.Resources.CeilingSlice16);

                if (UseKeyboardShortcutForHelp)
                {
                    CeilingPushButton.SetContextualHelp(contexHelp);
                }

                //All levels
                PushButton AllLevelsPushButton = dropdown.AddPushButton(new PushButtonData("3DLevels", "All Levels", BridgeDLL, "Revit.GARRILOR.UpdateCreate3DViews"));
                AllLevelsPushButton.ToolTip = "Create a new 3D View for each level in the project";
                AllLevelsPushButton.LargeImage = LoadBitmap(Properties.Resources.LevelSlice32);
                AllLevelsPushButton.Image = LoadBitmap(Properties.Resources.LevelSlice16);

                if (UseKeyboardShortcutForHelp)
                {
                    AllLevelsPushButton.SetContextualHelp(contexHelp);
                }

            }

            if (BtnPS)
            {

                // Here tooltip, images and help are set on the data object before AddItem, whereas
                // the Parameter Transformer block sets them on the button after it is placed.
                PushButtonData ParameterSchedulerPushButtonData = new PushButtonData("ParamScheduler", "Parameter\nScheduler", BridgeDLL, "Revit.GARRILOR.UpdateFamilyParamScheduler");
                ParameterSchedulerPushButtonData.Image = LoadBitmap(Properties.Resources.ParameterScheduler16);
                ParameterSchedulerPushButtonData.LargeImage = LoadBitmap(Properties.Resources.ParameterScheduler32);
                ParameterSchedulerPushButtonData.ToolTip = "Import, export, and transfer Shared Parameters between projects, families, and Shared Parameter Files.";

                if (UseKeyboardShortcutForHelp)
                {
                    ParameterSchedulerPushButtonData.SetContextualHelp(contexHelp);
                }

                PushButton ParameterSchedulerButton = ribbonPanelOne.AddItem(ParameterSchedulerPushButtonData) as PushButton;
            }

            if (BtnProjSetup)
            {

                PushButtonData ProjSetupPushButtonPushButtonData = new PushButtonData("ProjectSetup", "Project\nSetup", BridgeDLL, "Revit.GARRILOR.UpdateCreateViewsAndSheets");
                ProjSetupPushButtonPushButtonData.ToolTip = "Automate project setup including sheets and views from templates or Excel list.";
                ProjSetupPushButtonPushButtonData.Image = LoadBitmap(Properties.Resources.ProjectSetup16);
                ProjSetupPushButtonPushButtonData.LargeImage = LoadBitmap(Properties.Resources.ProjectSetup32);

                if (UseKeyboardShortcutForHelp)
                {
                    ProjSetupPushButtonPushButtonData.SetContextualHelp(contexHelp);
                }

                PushButton ProjSetupButton = ribbonPanelOne.AddItem(ProjSetupPushButtonPushButtonData) as PushButton;
            }

            if (BtnPL)
            {

                PushButtonData ParameterLinkerButtonData = new PushButtonData("ParameterLinker", "Parameter\nLinker", BridgeDLL, "Revit.GARRILOR.UpdatePLinker");
                ParameterLinkerButtonData.ToolTip = "Link parameter values and synchronize between elements including reading from those in linked models.  Link diagrams to floor plans, rooms to spaces, and more.";
                ParameterLinkerButtonData.Image = LoadBitmap(Properties.Resources.Parameter_Linker16);
                ParameterLinkerButtonData.LargeImage = LoadBitmap(Properties.Resources.Parameter_Linker32);

                if (UseKeyboardShortcutForHelp)
                {
                    ParameterLinkerButtonData.SetContextualHelp(contexHelp);
                }

                PushButton ParameterLinkerButton = ribbonPanelOne.AddItem(ParameterLinkerButtonData) as PushButton;
            }

            if (BtnDXL)
            {

                PushButtonData DraftXLButtonData = new PushButtonData("DraftXL", "DraftXL", BridgeDLL, "Revit.GARRILOR.UpdateDXL");
                DraftXLButtonData.ToolTip = "Convert Excel File to Revit Drafting View or CAD File";
                DraftXLButtonData.Image = LoadBitmap(Properties.Resources.DraftXL16);
                DraftXLButtonData.LargeImage = LoadBitmap(Properties.Resources.DraftXL32);

                if (UseKeyboardShortcutForHelp)
                {
                    DraftXLButtonData.SetContextualHelp(contexHelp);
                }

                PushButton DraftXLButton = ribbonPanelOne.AddItem(DraftXLButtonData) as PushButton;
            }

            if (BtnET)
            {

                PushButtonData ElementTagButtonData = new PushButtonData("ElementTag", "Element\nTagger", BridgeDLL, "Revit.GARRILOR.UpdateElementTag");
                ElementTagButtonData.ToolTip = "Tag all elements in multiple views and define preset tags with preset offsets.";
                ElementTagButtonData.Image = LoadBitmap(Properties.Resources.ElementTagger16);
                ElementTagButtonData.LargeImage = LoadBitmap(Properties.Resources.ElementTagger32);

                if (UseKeyboardShortcutForHelp)
                {
                    ElementTagButtonData.SetContextualHelp(contexHelp);
                }

                PushButton ElementTagButton = ribbonPanelOne.AddItem(ElementTagButtonData) as PushButton;
            }

            if (BtnQuickClash)
            {

                PushButtonData QuickClashPushButtonPushButtonData = new PushButtonData("QuickClash", "Display\nClashes", BridgeDLL, "Revit.GARRILOR.UpdateQuickClash");
                QuickClashPushButtonPushButtonData.ToolTip = "Display clashes in sheets and views.  Generator a report of clashes in each sheet/view.";
                QuickClashPushButtonPushButtonData.LargeImage = LoadBitmap(Properties.Resources.Clash32);
                QuickClashPushButtonPushButtonData.Image = LoadBitmap(Properties.Resources.Clash16);

                if (UseKeyboardShortcutForHelp)
                {
                    QuickClashPushButtonPushButtonData.SetContextualHelp(contexHelp);
                }

                PushButton QuickClashButton = ribbonPanelOne.AddItem(QuickClashPushButtonPushButtonData) as PushButton;
            }

            if (BtnPF)
            {

                PushButtonData ProjectFolderPushButtonPushButtonData = new PushButtonData("OpenProjectFolder", "Project\nFolder", BridgeDLL, "Revit.GARRILOR.UpdateOpenProjectFolder");
                ProjectFolderPushButtonPushButtonData.ToolTip = "Open Project Folder";
                ProjectFolderPushButtonPushButtonData.Image = LoadBitmap(Properties.Resources.folder16);
                ProjectFolderPushButtonPushButtonData.LargeImage = LoadBitmap(Properties.Resources.folder32);

                if (UseKeyboardShortcutForHelp)
                {
                    ProjectFolderPushButtonPushButtonData.SetContextualHelp(contexHelp);
                }
                PushButton ProjectFolderButton = ribbonPanelOne.AddItem(ProjectFolderPushButtonPushButtonData) as PushButton;
            }

            if (BtnMEX)
            {

                PushButtonData ExportRVTNWCPushButtonPushButtonData = new PushButtonData("ExportRVTNWC", "RVT/NWC\nExport", BridgeDLL, "Revit.GARRILOR.UpdateModelExport");
                ExportRVTNWCPushButtonPushButtonData.ToolTip = "Export model and/or links to a backup folder.  Works with BIM360 projects.";
                ExportRVTNWCPushButtonPushButtonData.Image = LoadBitmap(Properties.Resources.RvtExport16);
                ExportRVTNWCPushButtonPushButtonData.LargeImage = LoadBitmap(Properties.Resources.RvtExport32);

                if (UseKeyboardShortcutForHelp)
                {
                    ExportRVTNWCPushButtonPushButtonData.SetContextualHelp(contexHelp);
                }
                PushButton ExportRVTNWCButton = ribbonPanelOne.AddItem(ExportRVTNWCPushButtonPushButtonData) as PushButton;
            }

            if (BtnRFAutom)
            {

                PushButtonData RFAutomationPushButtonPushButtonData = new PushButtonData("RFAutomator", "RF\nAutomator", BridgeDLL, "Revit.GARRILOR.UpdateRunRFAutomator");
                RFAutomationPushButtonPushButtonData.ToolTip = "Schedule automation tasks to run at a set time or on a recurring schedule.";
                RFAutomationPushButtonPushButtonData.Image = LoadBitmap(Properties.Resources.RFAutomator16);
                RFAutomationPushButtonPushButtonData.LargeImage = LoadBitmap(Properties.Resources.RFAutomator32);

                if (UseKeyboardShortcutForHelp)
                {
                    RFAutomationPushButtonPushButtonData.SetContextualHelp(contexHelp);
                }
                PushButton RFAutomatorLButton = ribbonPanelOne.AddItem(RFAutomationPushButtonPushButtonData) as PushButton;
            }
            if (BtnCS)
            {

                PushButtonData CSRunnerButtonData = new PushButtonData("RunCS", "Run  C#\nCode", BridgeDLL, "Revit.GARRILOR.UpdateCSRunner");
                CSRunnerButtonData.ToolTip = "Load and run your own C# code.  Example code is provided to edit and learn from.";
                CSRunnerButtonData.Image = LoadBitmap(Properties.Resources.CSLogo16);
                CSRunnerButtonData.LargeImage = LoadBitmap(Properties.Resources.CSLogo32);

                if (UseKeyboardShortcutForHelp)
                {
                    CSRunnerButtonData.SetContextualHelp(contexHelp);
                }
                PushButton CSRunnerButton = ribbonPanelOne.AddItem(CSRunnerButtonData) as PushButton;
            }

            // The ray cast pulldown, Zoom Selection and the CAD link pulldown share one stacked
            // column. AddStackedItems takes two or three items, so each of the seven combinations
            // of the three flags gets its own branch, and a single visible tool is added with
            // AddItem. The final empty else cannot be reached, because the outer test needs at
            // least one flag.
            if (BtnRC | BtnZoomSel | BtnOpenCADLink)
            {

                PulldownButtonData RayCastingToolsPullDownData = new PulldownButtonData("RayCastTools", "Ray Cast Tools");
                RayCastingToolsPullDownData.ToolTip = "Cast vector rays to find closest geometry for moving or hosting.";
                RayCastingToolsPullDownData.Image = LoadBitmap(Properties.Resources.RaytraceCreator16);
                RayCastingToolsPullDownData.LargeImage = LoadBitmap(Properties.Resources.RaytraceCreator32);

                if (UseKeyboardShortcutForHelp)
                {
                    RayCastingToolsPullDownData.SetContextualHelp(contexHelp);
                }
                // All three data objects are built even when some are hidden; only the ones picked
                // by the branch below reach the panel.
                PushButtonData ZoomSelectionPushButton = new PushButtonData("ZoomSelection", "Zoom Selection", BridgeDLL, "Revit.GARRILOR.UpdateShowSelection");
                ZoomSelectionPushButton.ToolTip = "Zoom to fit around current selected elements";
                ZoomSelectionPushButton.Image = LoadBitmap(Properties.Resources.magnify16);
                ZoomSelectionPushButton.LargeImage = LoadBitmap(Properties.Resources.magnify32);

                if (UseKeyboardShortcutForHelp)
                {
                    ZoomSelectionPushButton.SetContextualHelp(contexHelp);
                }

                PulldownButtonData AddtlToolsPullDownData = new PulldownButtonData("CADLinkTools", "CAD Link Tools");
                AddtlToolsPullDownData.ToolTip = "Reload or Open a CAD Link for Editing.";
                AddtlToolsPullDownData.Image = LoadBitmap(Properties.Resources.LinkCAD16);
                AddtlToolsPullDownData.LargeImage = LoadBitmap(Properties.Resources.LinkCAD32);
                if (UseKeyboardShortcutForHelp)
                {
                    AddtlToolsPullDownData.SetContextualHelp(contexHelp);
                }

                // Every branch where BtnRC is true assigns ButtonPullDown1, and every branch where
                // BtnOpenCADLink is true assigns ButtonPullDown2; the child-button blocks below
                // depend on this. Stack order is always ray cast, zoom, CAD link, and indexes into
                // stackedItems follow the arguments. With only the last two shown, for example,
                // stackedItems[1] is the CAD pulldown.
                PulldownButton ButtonPullDown1 = null;
                PulldownButton ButtonPullDown2 = null;

                if (BtnRC & BtnZoomSel & BtnOpenCADLink)
                {
                    IList<RibbonItem> stackedItems = ribbonPanelOne.AddStackedItems(RayCastingToolsPullDownData, ZoomSelectionPushButton, AddtlToolsPullDownData);
                    ButtonPullDown1 = stackedItems[0] as PulldownButton;
                    PushButton ZoomSelectButton = stackedItems[1] as PushButton;
                    ButtonPullDown2 = stackedItems[2] as PulldownButton;

                }
                else if (BtnRC & BtnZoomSel & !BtnOpenCADLink)
                {
                    IList<RibbonItem> stackedItems = ribbonPanelOne.AddStackedItems(RayCastingToolsPullDownData, ZoomSelectionPushButton);
                    ButtonPullDown1 = stackedItems[0] as PulldownButton;
                    PushButton ZoomSelectButton = stackedItems[1] as PushButton;

                }
                else if (BtnRC & !BtnZoomSel & !BtnOpenCADLink)
                {
                    ButtonPullDown1 = ribbonPanelOne.AddItem(RayCastingToolsPullDownData) as PulldownButton;

                }
                else if (BtnRC & !BtnZoomSel & BtnOpenCADLink)
                {
                    IList<RibbonItem> stackedItems = ribbonPanelOne.AddStackedItems(RayCastingToolsPullDownData, AddtlToolsPullDownData);
                    ButtonPullDown1 = stackedItems[0] as PulldownButton;
                    ButtonPullDown2 = stackedItems[1] as PulldownButton;

                }
                else if (!BtnRC & BtnZoomSel & BtnOpenCADLink)
                {
                    IList<RibbonItem> stackedItems = ribbonPanelOne.AddStackedItems(ZoomSelectionPushButton, AddtlToolsPullDownData);
                    PushButton ZoomSelectButton = stackedItems[0] as PushButton;
                    ButtonPullDown2 = stackedItems[1] as PulldownButton;
                }
                else if (!BtnRC & BtnZoomSel & !BtnOpenCADLink)
                {
                    PushButton ZoomSelectButton = ribbonPanelOne.AddItem(ZoomSelectionPushButton) as PushButton;
                }
                else if (!BtnRC & !BtnZoomSel & BtnOpenCADLink)
                {
                    ButtonPullDown2 = ribbonPanelOne.AddItem(AddtlToolsPullDownData) as PulldownButton;
                }
                else
                {
                }

                if (BtnOpenCADLink)
                {

                    // This block runs only when the CAD link pulldown was placed, so
                    // ButtonPullDown2 is set. Both of its commands point at the Bridge DLL.
                    PushButton OpenCADLinkButton = ButtonPullDown2.AddPushButton(new PushButtonData("OpenCADLink", "Open CAD Link", BridgeDLL, "Revit.GARRILOR.UpdateOpenSelectedLink"));
                    OpenCADLinkButton.ToolTip = "Open selected linked CAD file for editing.";
                    OpenCADLinkButton.LargeImage = LoadBitmap(Properties.Resources.LinkCAD32);
                    OpenCADLinkButton.Image = LoadBitmap(Properties.Resources.LinkCAD16);
                    if (UseKeyboardShortcutForHelp)
                    {
                        OpenCADLinkButton.SetContextualHelp(contexHelp);
                    }

                    PushButton ReloadCADLinkButton = ButtonPullDown2.AddPushButton(new PushButtonData("ReloadCADLink", "Reload CAD Link", BridgeDLL, "Revit.GARRILOR.UpdateReloadCADLink"));
                    ReloadCADLinkButton.ToolTip = "Reload selected CAD link.";
                    ReloadCADLinkButton.LargeImage = LoadBitmap(Properties.Resources.LinkCAD32);
                    ReloadCADLinkButton.Image = LoadBitmap(Properties.Resources.LinkCAD16);
                    if (UseKeyboardShortcutForHelp)
                    {
                        ReloadCADLinkButton.SetContextualHelp(contexHelp);
                    }

                }

                if (BtnRC)
                {

                    // Four ray cast commands fill the first pulldown. ButtonPullDown1 is set here
                    // because BtnRC is true.
                    PushButton RayCastMoveDownButton = ButtonPullDown1.AddPushButton(new PushButtonData("RayCastMoveDown", "Ray Cast Move - Down", BridgeDLL, "Revit.GARRILOR.UpdateRaytraceMoveDown"));
                    RayCastMoveDownButton.ToolTip = "Move element down to nearest surface (e.g. Roof or Site Topography).  Note: Some constraints or family editor templates used may prevent elements from moving.";
                    RayCastMoveDownButton.LargeImage = LoadBitmap(Properties.Resources.RaytraceMoveDown32red);
                    RayCastMoveDownButton.Image = LoadBitmap(Properties.Resources.RaytraceMoveDown16red);
                    if (UseKeyboardShortcutForHelp)
                    {
                        RayCastMoveDownButton.SetContextualHelp(contexHelp);
                    }
                    PushButton RayCastMoveUpButton = ButtonPullDown1.AddPushButton(new PushButtonData("RayCasteMoveUp", "Ray Cast Move - Up", BridgeDLL, "Revit.GARRILOR.UpdateRaytraceMoveUp"));
                    RayCastMoveUpButton.ToolTip = "Move element up to nearest surface (e.g. Ceiling or Floor).  Note: Some constraints or family editor templates used may prevent elements from moving.";
                    RayCastMoveUpButton.LargeImage = LoadBitmap(Properties.Resources.RaytraceMoveUp32red);
                    RayCastMoveUpButton.Image = LoadBitmap(Properties.Resources.RaytraceMoveUp16red);
                    if (UseKeyboardShortcutForHelp)
                    {
                        RayCastMoveUpButton.SetContextualHelp(contexHelp);
                    }
                    PushButton RayCastMoveClosestWallButton = ButtonPullDown1.AddPushButton(new PushButtonData("RayCastMoveToClosestWall", "Ray Cast Move - Closest Wall", BridgeDLL, "Revit.GARRILOR.UpdateRaytraceMoveToClosestWall"));
                    RayCastMoveClosestWallButton.ToolTip = "Move element to nearest wall.";
                    RayCastMoveClosestWallButton.LargeImage = LoadBitmap(Properties.Resources.RaytraceMoveLeftRight32);
                    RayCastMoveClosestWallButton.Image = LoadBitmap(Properties.Resources.RaytraceMoveLeftRight16);
                    if (UseKeyboardShortcutForHelp)
                    {
                        RayCastMoveClosestWallButton.SetContextualHelp(contexHelp);
                    }
                    PushButton RayCastElementCopyButton = ButtonPullDown1.AddPushButton(new PushButtonData("RayCastElementCopy", "Ray Cast Element Copy: Windows", BridgeDLL, "Revit.GARRILOR.UpdateRaytraceCopyWindows"));
                    RayCastElementCopyButton.ToolTip = "Energy Modeling Tool: Copy windows from linked model to walls in current model.";
                    RayCastElementCopyButton.LargeImage = LoadBitmap(Properties.Resources.CopyWindows32);
                    RayCastElementCopyButton.Image = LoadBitmap(Properties.Resources.CopyWindows16);
                    if (UseKeyboardShortcutForHelp)
                    {
                        RayCastElementCopyButton.SetContextualHelp(contexHelp);
                    }

                }

            }

            string PanelTwo = "MEP Tools";
            RibbonPanel ribbonPanelTwo = null;

            // The MEP panel holds Circuiting (a pulldown), Free Move and Space And Zone Tools,
            // stacked the same way as the ray cast group: two or three visible tools go through
            // AddStackedItems, and a single one through AddItem.
            if (BtnCkt | BtnFreeMove | BtnSpaceAndZoneTools)
            {
                ribbonPanelTwo = application.CreateRibbonPanel(tab, PanelTwo);
            }

            if (BtnCkt | BtnFreeMove | BtnSpaceAndZoneTools)
            {

                PulldownButtonData MEPPullDownData = new PulldownButtonData("Circuiting", "Circuiting");
                MEPPullDownData.ToolTip = "Circuiting Tools";
                MEPPullDownData.Image = LoadBitmap(Properties.Resources.CktMove16);
                MEPPullDownData.LargeImage = LoadBitmap(Properties.Resources.CktMove32);
                if (UseKeyboardShortcutForHelp)
                {
                    MEPPullDownData.SetContextualHelp(contexHelp);
                }

                PushButtonData FreeMovePushButton = new PushButtonData("FreeMove", "Free Move", BridgeDLL, "Revit.GARRILOR.UpdateFreeMove");
                FreeMovePushButton.ToolTip = "Move elements freely without losing circuit information.  NOTE: Certain constraints set within the family editor may prevent some types of elements from being moved away from their host.";
                FreeMovePushButton.Image = LoadBitmap(Properties.Resources.move16);
                FreeMovePushButton.LargeImage = LoadBitmap(Properties.Resources.move32);
                if (UseKeyboardShortcutForHelp)
                {
                    FreeMovePushButton.SetContextualHelp(contexHelp);
                }

                PushButtonData SpaceAndZoneToolsPushButton = new PushButtonData("SpaceAndZoneTools", "Space And Zone Tools", BridgeDLL, "Revit.GARRILOR.UpdateSpaceAndZoneTools");
                SpaceAndZoneToolsPushButton.Image = LoadBitmap(Properties.Resources.RFLogo16);
                SpaceAndZoneToolsPushButton.LargeImage = LoadBitmap(Properties.Resources.RFLogo32);
                SpaceAndZoneToolsPushButton.ToolTip = "Tools for creating and naming spaces and zones.";
                if (UseKeyboardShortcutForHelp)
                {
                    SpaceAndZoneToolsPushButton.SetContextualHelp(contexHelp);
                }

                // MEPToolsPullDown is assigned in every branch where BtnCkt is true, and that is
                // the only case in which circuit commands are added to it below. Free Move and
                // Space And Zone Tools are plain buttons, so their stacked results are not kept.
                PulldownButton MEPToolsPullDown = null;

                if (BtnCkt & BtnFreeMove & BtnSpaceAndZoneTools)
                {
                    IList<RibbonItem> stackedItems = ribbonPanelTwo.AddStackedItems(MEPPullDownData, FreeMovePushButton, SpaceAndZoneToolsPushButton);
                    MEPToolsPullDown = stackedItems[0] as PulldownButton;
                }
                else if (BtnCkt & BtnFreeMove & !BtnSpaceAndZoneTools)
                {
                    IList<RibbonItem> stackedItems = ribbonPanelTwo.AddStackedItems(MEPPullDownData, FreeMovePushButton);
                    MEPToolsPullDown = stackedItems[0] as PulldownButton;

                }
                else if (BtnCkt & !BtnFreeMove & !BtnSpaceAndZoneTools)
                {
                    MEPToolsPullDown = ribbonPanelTwo.AddItem(MEPPullDownData) as PulldownButton;

                }
                else if (BtnCkt & !BtnFreeMove & BtnSpaceAndZoneTools)
                {
                    IList<RibbonItem> stackedItems = ribbonPanelTwo.AddStackedItems(MEPPullDownData, SpaceAndZoneToolsPushButton);
                    MEPToolsPullDown = stackedItems[0] as PulldownButton;

                }
                else if (!BtnCkt & BtnFreeMove & BtnSpaceAndZoneTools)
                {
                    IList<RibbonItem> stackedItems = ribbonPanelTwo.AddStackedItems(FreeMovePushButton, SpaceAndZoneToolsPushButton);
                }
                else if (!BtnCkt & BtnFreeMove & !BtnSpaceAndZoneTools)
                {
                    PushButton CktFreeMoveButton = ribbonPanelTwo.AddItem(FreeMovePushButton) as PushButton;
                }
                else if (!BtnCkt & !BtnFreeMove & BtnSpaceAndZoneTools)
                {

                    PushButton SpaceAndZoneToolsButton = ribbonPanelTwo.AddItem(SpaceAndZoneToolsPushButton) as PushButton;
                }
                else
                {
                }



                if (BtnCkt)
                {

                    // Four circuiting commands go into the Circuiting pulldown, each pointing at a
                    // class in the Bridge DLL.
                    PushButton CktRemoveButton = MEPToolsPullDown.AddPushButton(new PushButtonData("RemoveFromCkt", "Remove From Circuit", BridgeDLL, "Revit.GARRILOR.UpdateRemoveFromCkt"));
                    CktRemoveButton.ToolTip = "Remove selected elements from circuits";
                    CktRemoveButton.Image = LoadBitmap(Properties.Resources.Disconnect16);
                    CktRemoveButton.LargeImage = LoadBitmap(Properties.Resources.Disconnect32);
                    if (UseKeyboardShortcutForHelp)
                    {
                        CktRemoveButton.SetContextualHelp(contexHelp);
                    }

                    PushButton CktMergeMoveButton = MEPToolsPullDown.AddPushButton(new PushButtonData("MergeCkts", "Merge/Move Circuits", BridgeDLL, "Revit.GARRILOR.UpdateMergeCkts"));
                    CktMergeMoveButton.ToolTip = "Merge selected circuits or move all circuits to a new panel";
                    CktMergeMoveButton.Image = LoadBitmap(Properties.Resources.CktMove16);
                    CktMergeMoveButton.LargeImage = LoadBitmap(Properties.Resources.CktMove32);
                    if (UseKeyboardShortcutForHelp)
                    {
                        CktMergeMoveButton.SetContextualHelp(contexHelp);
                    }

                    PushButton CktNameRatingButton = MEPToolsPullDown.AddPushButton(new PushButtonData("CktNameAndRating", "SPARE Rating/Rename", BridgeDLL, "Revit.GARRILOR.UpdateCktNameAndRating"));
                    CktNameRatingButton.ToolTip = "Capitalize SPARE and SPACE names in schedules and set default breaker rating to 20A.";
                    CktNameRatingButton.Image = LoadBitmap(Properties.Resources.RFLogo16);
                    CktNameRatingButton.LargeImage = LoadBitmap(Properties.Resources.RFLogo32);
                    if (UseKeyboardShortcutForHelp)
                    {
                        CktNameRatingButton.SetContextualHelp(contexHelp);
                    }

                    PushButton CktCreateHomeRunsButton = MEPToolsPullDown.AddPushButton(new PushButtonData("CreateHomeRuns", "Create Home Runs", BridgeDLL, "Revit.GARRILOR.UpdateHomeRunCreator"));
                    CktCreateHomeRunsButton.ToolTip = "Create a home run for each circuit in the view.";
                    CktCreateHomeRunsButton.Image = LoadBitmap(Properties.Resources.HomeRunCreate16);
                    CktCreateHomeRunsButton.LargeImage = LoadBitmap(Properties.Resources.HomeRunCreate32);
                    if (UseKeyboardShortcutForHelp)
                    {
                        CktCreateHomeRunsButton.SetContextualHelp(contexHelp);
                    }


                }

            }

            // The Settings panel is created whenever help is enabled, so it appears even when
            // every tool flag is off. Its Customize and Documentation buttons have no ShowButton_
            // key and always appear.
            if (UseKeyboardShortcutForHelp)
            {


                string PanelThree = "Settings";
                RibbonPanel ribbonPanelThree = application.CreateRibbonPanel(tab, PanelThree);

                if (BtnGetUpdates)
                {
                    // Get Updates and Documentation load their commands from this ribbon assembly
                    // rather than the Bridge DLL, so picking a different Bridge DLL above does not
                    // change them.
                    ButtonData updateButtonData = new PushButtonData("Updates", "Get Updates", typeof(GARRILORRibbon).Assembly.Location, "Revit.GARRILOR.ManualUpdatesCheck");
                    PushButton updateButton = ribbonPanelThree.AddItem(updateButtonData) as PushButton;
                    updateButton.ToolTip = "Check for updates.";
                    updateButton.LargeImage = LoadBitmap(Properties.Resources.RF_Download32);
                    updateButton.Image = LoadBitmap(Properties.Resources.RF_Download16);
                    updateButton.SetContextualHelp(contexHelp);
                }

                // Customize Toolbar runs ConfigureToolbar from the Bridge DLL chosen above.
                ButtonData RibbonToolsButtonData = new PushButtonData("Customize", "Customize\nToolbar", BridgeDLL, "Revit.GARRILOR.ConfigureToolbar");
                PushButton ToolCustomButton = ribbonPanelThree.AddItem(RibbonToolsButtonData) as PushButton;
                ToolCustomButton.ToolTip = "Show/Hide Tools and Buttons.";
                ToolCustomButton.LargeImage = LoadBitmap(Properties.Resources.Survey32);
                ToolCustomButton.Image = LoadBitmap(Properties.Resources.Survey16);
                ToolCustomButton.SetContextualHelp(contexHelp);

                if (BtnGetLicense)
                {
                    ButtonData LicenseButtonData = new PushButtonData("License", "Licensing/\nActivation", BridgeDLL, "Revit.GARRILOR.UpdateLicenseInfo");
                    PushButton LicenseButton = ribbonPanelThree.AddItem(LicenseButtonData) as PushButton;
                    LicenseButton.ToolTip = "View or activate your license information.";
                    LicenseButton.LargeImage = LoadBitmap(Properties.Resources.key32);
                    LicenseButton.Image = LoadBitmap(Properties.Resources.key16);
                    LicenseButton.SetContextualHelp(contexHelp);
                }

                ButtonData DocumentationButtonData = new PushButtonData("Documentation", "Documentation", typeof(GARRILORRibbon).Assembly.Location, "Revit.GARRILOR.DocumentationOpen");
                PushButton DocumentationButton = ribbonPanelThree.AddItem(DocumentationButtonData) as PushButton;
                DocumentationButton.ToolTip = "Show/Hide Tools and Buttons.";
                DocumentationButton.LargeImage = LoadBitmap(Properties.Resources.book32);
                DocumentationButton.Image = LoadBitmap(Properties.Resources.RFLogo16);
                DocumentationButton.SetContextualHelp(contexHelp);

                // A test button is added only when the upper-cased domain name contains the string
                // tested here and the Windows user name matches exactly.
                if (Environment.UserDomainName.ToUpper().Contains("GARNETRA") && Environment.UserName == "tooldev")
                {
                    ButtonData TestButtonData = new PushButtonData("TestButton", "Test\nButton", BridgeDLL, "Revit.GARRILOR.UpdateOtherTool2");
                    PushButton TestButton = ribbonPanelThree.AddItem(TestButtonData) as PushButton;
                    TestButton.ToolTip = "Caution: Only press if you know what you are doing.";
                    TestButton.LargeImage = LoadBitmap(Properties.Resources.RFLogo32);
                    TestButton.Image = LoadBitmap(Properties.Resources.RFLogo16);
                    TestButton.SetContextualHelp(contexHelp);
                }


            }
        }

        /// <summary>
        /// Converts a resource bitmap into the WPF BitmapSource that Revit ribbon images take,
        /// going through a GDI HBITMAP. It passes no palette and Int32Rect.Empty, which selects the
        /// whole image.
        /// </summary>
        private System.Windows.Media.Imaging.BitmapSource LoadBitmap(System.Drawing.Bitmap source)
        {
            return System.Windows.Interop.Imaging.CreateBitmapSourceFromHBitmap(source.GetHbitmap(), IntPtr.Zero,
                System.Windows.Int32Rect.Empty, System.Windows.Media.Imaging.BitmapSizeOptions.FromEmptyOptions());
        }



        /// <summary>
        /// Network-based update path for the domain tested in OnShutdown. It picks a settings ini
        /// on a share and reads from it the network folder of the DLLs. It keeps the local updater
        /// .exe in the bundle's Contents folder no older than the network copy. It starts that
        /// updater when the local Ribbon DLL, or failing that the Bridge DLL, has an earlier write
        /// time than the network copy, so the updater starts at most once per call.
        /// </summary>
        public void CheckRibbonUpdates()
        {

            DateTime NewerApp;
            DateTime OlderApp;

            string ThisAppPath;
            string RemoteAppPath;

            string LocalUpdaterAppPath = null;
            string RemoteUpdaterAppFile = null;

            string Appdata = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData);
            // Per-user bundle folder under roaming AppData; the updater and the installed DLLs are
            // looked for in its Contents subfolder.
            string LocalAppdataPlugInFolder = Appdata + @"\Autodesk\Revit\Addins\" + VersionYear + @"\RushforthToolsForRevit" + VersionYear + @".bundle\";

            LocalUpdaterAppPath = LocalAppdataPlugInFolder + @"Contents\UpdateUI" + VersionYear + ".exe";

            RemoteUpdaterAppFile = "";
            string CorpNetworkSettingsLocation = null;

            // Domain names are compared upper-cased: one exact domain name picks the settings file
            // on the second share, and any other domain uses the first.
            if (Environment.UserDomainName.ToUpper() == "GLUMACSH")
            {
                CorpNetworkSettingsLocation = @"\\fileserver2.example\Data\Resources\Standards\Revit\Tools\AddIns\_Installer\BradeRiaShanghai.ini";
            }
            else
            {
                CorpNetworkSettingsLocation = @"\\fileserver1.example\Revit\Tools\AddIns\_Installer\BradeRia.ini";
            }

            if (System.IO.File.Exists(CorpNetworkSettingsLocation))
            {

                try
                {
                    // The share's settings file is copied to a fixed local path under
                    // C:\Revit\Common, overwriting any older copy. A failure there, such as a
                    // missing folder or a locked file, is ignored, and the share copy is still
                    // read.
                    System.IO.File.Copy(CorpNetworkSettingsLocation, @"C:\Revit\Common\BradeRia.ini", true);
                }
                catch
                {
                }

                // The share file is opened read-only and read line by line; StreamReader.Close
                // also closes the FileStream beneath it.
                System.IO.FileStream FileStream = new System.IO.FileStream(CorpNetworkSettingsLocation, System.IO.FileMode.Open, System.IO.FileAccess.Read);
                System.IO.StreamReader StreamReader = new System.IO.StreamReader(FileStream);
                string CropNetworkPath;
                string CorpNetworkDLLsPath = "";
                while ((CropNetworkPath = StreamReader.ReadLine()) is object)
                {

                    // Looks for "[2025AddinsNetworkPath]=". That prefix is 24 characters (1 + 4 +
                    // 17 + 2), so Substring(24) takes the rest of the line as the folder:
                    // "[2025AddinsNetworkPath]=\\srv\AddIns\" gives "\\srv\AddIns\". The folder
                    // has to end in a backslash because file names are appended to it directly.
                    // Substring(24) expects the key at the start of the line, and because the loop
                    // does not stop, the last matching line wins.
                    int i = CropNetworkPath.IndexOf("[" + VersionYear + "AddinsNetworkPath]=");
                    if (!(i == -1))
                    {
                        CorpNetworkDLLsPath = CropNetworkPath.Substring(24);
                        RemoteUpdaterAppFile = CorpNetworkDLLsPath + "UpdateUI" + VersionYear + ".exe";
                    }
                }

                StreamReader.Close();

                // The local updater is refreshed from the share when it is older than the network
                // copy (Compare gives -1), or when only the network copy exists. If the share copy
                // is missing, nothing is copied.
                if (System.IO.File.Exists(LocalUpdaterAppPath) && System.IO.File.Exists(RemoteUpdaterAppFile))
                {
                    NewerApp = System.IO.File.GetLastWriteTime(LocalUpdaterAppPath);
                    OlderApp = System.IO.File.GetLastWriteTime(RemoteUpdaterAppFile);
                    switch (DateTime.Compare(NewerApp, OlderApp))
                    {
                        case -1:
                            System.IO.File.Copy(RemoteUpdaterAppFile, LocalUpdaterAppPath, true);
                            break;

                        case 0:
                            break;

                        case 1:
                            break;
                    }
                }
                else
                {
                    if (System.IO.File.Exists(RemoteUpdaterAppFile))
                    {
                        System.IO.File.Copy(RemoteUpdaterAppFile, LocalUpdaterAppPath, true);
                    }
                }

                if (System.IO.File.Exists(LocalUpdaterAppPath))
                {
                    bool UpdaterStarted = false;

                    // Local DLLs are looked up in the bundle's Contents folder and network ones in
                    // the folder read from the ini, both named with the version prefix, such as
                    // "2025Ribbon.dll".
                    ThisAppPath = LocalAppdataPlugInFolder + @"Contents\" + VersionYear + @"Ribbon.dll";
                    RemoteAppPath = CorpNetworkDLLsPath + VersionYear + @"Ribbon.dll";

                    // File.GetLastWriteTime does not throw for a missing file but returns a fixed
                    // earliest time, so a missing local DLL compares as older and starts the
                    // updater when the network DLL exists. The Bridge DLL is checked only if the
                    // Ribbon check did not start the updater, which keeps it from being launched
                    // twice.
                    NewerApp = System.IO.File.GetLastWriteTime(ThisAppPath);
                    if (System.IO.File.Exists(RemoteAppPath))
                    {
                        OlderApp = System.IO.File.GetLastWriteTime(RemoteAppPath);
                        switch (DateTime.Compare(NewerApp, OlderApp))
                        {
                            case -1:
                                // Process.Start returns without waiting for the updater to exit.
                                System.Diagnostics.Process Proc1 = new System.Diagnostics.Process();
                                Proc1.StartInfo.FileName = LocalUpdaterAppPath;
                                Proc1.Start();
                                UpdaterStarted = true;
                                break;

                            case 0:
                                break;

                            case 1:
                                break;
                        }
                    }

                    if (!UpdaterStarted)
                    {
                        ThisAppPath = LocalAppdataPlugInFolder + @"Contents\" + VersionYear + @"Bridge.dll";
                        RemoteAppPath = CorpNetworkDLLsPath + VersionYear + @"Bridge.dll";

                        NewerApp = System.IO.File.GetLastWriteTime(ThisAppPath);

                        if (System.IO.File.Exists(RemoteAppPath))
                        {
                            OlderApp = System.IO.File.GetLastWriteTime(RemoteAppPath);

                            switch (DateTime.Compare(NewerApp, OlderApp))
                            {
                                case -1:
                                    System.Diagnostics.Process Proc1 = new System.Diagnostics.Process();
                                    Proc1.StartInfo.FileName = LocalUpdaterAppPath;
                                    Proc1.Start();
                                    break;

                                case 0:
                                    break;

                                case 1:
                                    break;
                            }
                        }
                    }
                }
            }
            else
            {
                string SaveDir = null;
                SaveDir = @"C:\Revit\Common\FilePaths.ini";
                if (System.IO.File.Exists(SaveDir))
                {
                    System.IO.File.WriteAllText(CorpNetworkSettingsLocation, Ribbon.Properties.Resources.BradeRia);
                }
            }
        }

        /// <summary>
        /// Returns the name part of a path, but only when that file exists, otherwise "". An
        /// existing "C:\Jobs\a.txt" gives "a.txt". A path ending in a backslash gives "" at once,
        /// and a bare name with no backslash is looked for in the current directory and returned
        /// unchanged when found. A null path throws.
        /// </summary>
        public static string ExtractFilename(string filepath)
        {
            // strip out path from C:\path\to\file.txt to return file.txt
            if (filepath.Trim().EndsWith(@"\"))
                return string.Empty;
            // the above test will break if we're not dealing with valid system.io.path/file.extension
            int index = filepath.LastIndexOf('\\');
            if (index == -1)
            {
                // no path in the filepath specified...
                // let's try to determine if this is a valid filename
                if (System.IO.File.Exists(System.Environment.CurrentDirectory + System.IO.Path.DirectorySeparatorChar + filepath))
                    return filepath;
                else
                    return string.Empty;
            }
            else
            {
                if (System.IO.File.Exists(filepath))
                    return filepath.Substring(index + 1);
                else
                    return string.Empty;
            }
        }
        /// <summary>
        /// Returns the text after the first line containing "[Name]=", or "" when the file is
        /// missing or no line matches. It does not return null, so callers can call ToLower on the
        /// result. The key match is case-sensitive (CompareMethod.Binary).
        /// </summary>
        public static string ReadValueFromIni(string ParameterName, string INIPathToRead)
        {
            string VariableValue = null;
            VariableValue = "";
            // FileSystem.Dir returns the matching file name, or "" when no normal file matches, so
            // here it serves as the existence test.
            if (!string.IsNullOrEmpty(Microsoft.VisualBasic.FileSystem.Dir(INIPathToRead, Microsoft.VisualBasic.FileAttribute.Normal)))
            {
                var ArrayOfTextFromFile = new object();
                var ArrayToList = new System.Collections.Generic.List<string>();
                ArrayOfTextFromFile = System.IO.File.ReadAllLines(INIPathToRead);
                var ListOfTextFromFile = ArrayOfTextFromFile as System.Collections.Generic.IEnumerable<string>;
                ArrayToList.AddRange(ListOfTextFromFile);
                // The lines have already been copied into the list, so clearing the original array
                // does not affect the search.
                Array.Clear((Array)ArrayOfTextFromFile, 0, ((Array)ArrayOfTextFromFile).Length);

                int X;
                for (X = 0; X <= ArrayToList.Count - 1; X++)
                {
                    if (Microsoft.VisualBasic.Strings.InStr(ArrayToList[X], "[" + ParameterName + "]=", Microsoft.VisualBasic.CompareMethod.Binary) > 0)
                    {
                        // Mid is 1-based and the key prefix "[" + name + "]=" is name length + 3
                        // characters, so the value starts at length + 4. For example,
                        // "[ToolBarName]=BradeRia" has an 11-character name, so Mid starts at 15
                        // and returns "BradeRia". This assumes the key sits at the very start of
                        // the line.
                        VariableValue = Microsoft.VisualBasic.Strings.Mid(ArrayToList[X], Microsoft.VisualBasic.Strings.Len(ParameterName) + 4);
                        break;
                    }
                }
            }

            return VariableValue;
        }

        /// <summary>
        /// Sets "[Name]=Value" in an ini file. The first line containing "[Name]="
        /// (case-insensitive, CompareMethod.Text) is replaced whole, otherwise the pair is
        /// appended; a missing file is created with just that line. The file is rewritten in UTF-16
        /// (Encoding.Unicode). It returns true whenever it returns, and I/O errors propagate to the
        /// caller.
        /// </summary>
        public static bool WriteorCreateValueAndIni(string IniFilePath, string ParameterName, string ValueToWrite)
        {
            var ArrayOfTextFromFile = new object();
            var ArrayToList = new System.Collections.Generic.List<string>();
            if (System.IO.File.Exists(IniFilePath))
            {
                ArrayOfTextFromFile = System.IO.File.ReadAllLines(IniFilePath);
                ArrayToList.AddRange(ArrayOfTextFromFile as System.Collections.Generic.IEnumerable<string>);
                Array.Clear((Array)ArrayOfTextFromFile, 0, ((Array)ArrayOfTextFromFile).Length);

                int ValueExists;
                int X;
                ValueExists = -1;

                for (X = 0; X <= ArrayToList.Count - 1; X++)
                {
                    if (Microsoft.VisualBasic.Strings.InStr(ArrayToList[X], "[" + ParameterName + "]=", Microsoft.VisualBasic.CompareMethod.Text) > 0)
                    {
                        ValueExists = X;
                        break;
                    }
                }

                if (ValueExists == -1)
                {
                    // For example, the lines "[A]=1" and "[b]=2", with name "B" and value 5,
                    // become "[A]=1" and "[B]=5": the match ignores case, and the new line uses
                    // the name as passed.
                    ArrayToList.Insert(ArrayToList.Count, "[" + ParameterName + "]=" + ValueToWrite);
                }
                else
                {
                    ArrayToList[ValueExists] = "[" + ParameterName + "]=" + ValueToWrite;
                }

                ArrayOfTextFromFile = ArrayToList.ToArray();
                System.Collections.Generic.IEnumerable<string> ListOfTextFromFile = null;
                ListOfTextFromFile = ArrayOfTextFromFile as System.Collections.Generic.IEnumerable<string>;
                System.IO.File.WriteAllLines(IniFilePath, ListOfTextFromFile, System.Text.Encoding.Unicode);
                return true;
            }
            else
            {
                ArrayToList.Add("[" + ParameterName + "]=" + ValueToWrite);
                ArrayOfTextFromFile = ArrayToList.ToArray();
                System.Collections.Generic.IEnumerable<string> ListOfTextFromFile = null;
                ListOfTextFromFile = ArrayOfTextFromFile as System.Collections.Generic.IEnumerable<string>;
                System.IO.File.WriteAllLines(IniFilePath, ListOfTextFromFile, System.Text.Encoding.Unicode);
                return true;
            }
        }

    }
}
