using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Threading.Tasks;
using System.Windows.Forms;
using Xunit;

// The Ribbon's jobs beyond the ribbon: the model-open log and the DraftXL notice when a model opens, the
// RF Automation notice at start, the clean-up after an uninstall, the update check at exit, Get Updates
// and the updater's downloader.
public class JobTests
{
    /// <summary>
    /// This sits in the user's real Documents folder, so tests delete the files they check there
    /// before the action they test.
    /// </summary>
    static readonly string RFAutomationFolder = Path.Combine(Suite.Documents, "BradeRia Files", "RFAutomation");
    /// <summary>
    /// This is the versions file that the update check reads and writes; deleting or rewriting it
    /// sets what the check treats as already installed.
    /// </summary>
    static readonly string UpdatesIni = Path.Combine(Suite.Documents, "BradeRia Files", "Updates", "Updates2025.ini");

    static string NewFolder()
    {
        // The GUID in "N" form (32 hex digits, no dashes) gives each call its own folder, so a
        // test never sees another test's models or web files.
        var folder = Path.Combine(Path.GetTempPath(), "ribbon-" + Guid.NewGuid().ToString("N"));
        Directory.CreateDirectory(folder);
        return folder;
    }

    // A model file Tower.xml (the host stand-in's format) in a folder of its own.
    static string NewModel()
    {
        var model = Path.Combine(NewFolder(), "Tower.xml");
        File.WriteAllText(model, "<Model title=\"Tower\"/>");
        return model;
    }

    /// <summary>
    /// SingleOrDefault returns null when no such notice is open and throws when two are, so a
    /// notice left open would break a later lookup.
    /// </summary>
    static Form Notice(string className) => Application.OpenForms.Cast<Form>().SingleOrDefault(f => f.GetType().Name == className);

    /// <summary>
    /// Single() requires the notice to hold exactly one button; PerformClick runs its Click handler
    /// as a user's click would.
    /// </summary>
    static void ClickItsButton(Form notice) => notice.Controls.OfType<Button>().Single().PerformClick();

    // Settings that point the update check at this folder (file://) instead of the vendor's address.
    static void PointUpdatesAt(string folder)
    {
        Suite.WriteSettings("[WebUpdatesAddress]=" + new Uri(folder + "/").AbsoluteUri);
    }

    // Runs the action, answering the message boxes it shows with these answers in turn (Cancel after them);
    // gives back their captions.
    static List<string> Answering(Action run, params DialogResult[] answers)
    {
        var captions = new List<string>();
        var answered = new HashSet<Form>();
        // A Windows Forms timer ticks through this thread's message loop, which keeps running
        // while a message box is modal inside run(), so the tick can answer that box.
        var timer = new Timer { Interval = 100 };
        timer.Tick += (s, e) =>
        {
            // The answered set stops a box from being answered a second time while it is still
            // visible and closing.
            var box = Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.GetType().Name == "MessageBoxForm" && f.Visible && !answered.Contains(f));
            if (box == null) return;
            answered.Add(box);
            captions.Add(box.Text);
            // captions.Count has already been incremented, so the nth box gets answers[n-1]; with
            // answers No, Yes, OK, a fourth box would get Cancel. Setting DialogResult closes the
            // modal box.
            box.DialogResult = captions.Count <= answers.Length ? answers[captions.Count - 1] : DialogResult.Cancel;
        };
        timer.Start();
        // The finally block disposes the timer even when run throws, so no tick fires during a
        // later test.
        try { run(); }
        finally { timer.Dispose(); }
        return captions;
    }

    [Fact]
    public void OpeningAModelAppendsItsLineToTheOpenHistory()
    {
        var history = Path.Combine(RFAutomationFolder, "ModelOpenHistory.txt");
        File.Delete(history);
        var model = NewModel();

        Suite.StartInstalled().OpenDocument(model);

        // The log is read as UTF-16 (Encoding.Unicode), and Single() requires that this one open
        // wrote exactly one line after the delete.
        var line = File.ReadAllLines(history, Encoding.Unicode).Single().Split('\t');
        Assert.Equal(new[] { "Tower.xml", model, "2025", "", "", "", "25.0.0.0", Environment.MachineName, Environment.UserName, Environment.UserName }, line.Skip(1));
    }

    // A model opened through the API while another is active is the one logged.
    [Fact]
    public void AModelOpenedInTheBackgroundIsLoggedNotTheActiveOne()
    {
        var history = Path.Combine(RFAutomationFolder, "ModelOpenHistory.txt");
        var host = Suite.StartInstalled();
        host.OpenDocument(NewModel());
        // The history is deleted after the first open, so the only line left comes from the Annex
        // open.
        File.Delete(history);
        var annex = Path.Combine(NewFolder(), "Annex.xml");
        File.WriteAllText(annex, "<Model title=\"Annex\"/>");

        // OpenDocumentFile opens Annex through the API while Tower stays active, and the logged
        // name and path must still be Annex's.
        host.Application.OpenDocumentFile(annex);

        Assert.Equal(new[] { "Annex.xml", annex }, File.ReadAllLines(history, Encoding.Unicode).Single().Split('\t').Skip(1).Take(2));
    }

    [Fact]
    public void DraftXLNoticeForAMissingExcelFileOpensDraftXLOnTheModel()
    {
        var model = NewModel();
        var folder = Path.GetDirectoryName(model);
        // A list line holds the Excel path, four empty tab-separated fields, then the recorded
        // check time as year_month_day_hour_minute_second; Gone.xlsx is never created, so it
        // counts as missing.
        File.WriteAllText(Path.Combine(folder, "DraftXLProjectFiles_Tower.txt"), Path.Combine(folder, "Gone.xlsx") + "\t\t\t\t2024_03_05_14_30_00\r\n");
        var host = Suite.StartInstalled();

        host.OpenDocument(model);

        var notice = Notice("ModelessDraftXLNotice");
        var area = Screen.GetWorkingArea(notice);
        // The notice must sit in the bottom-right corner of the working area of the screen it is
        // on.
        Assert.Equal(new System.Drawing.Point(area.Right - notice.Width, area.Bottom - notice.Height), notice.Location);
        ClickItsButton(notice);
        // The click closes the notice and only raises the event; the handler waits until
        // RunExternalEvents, which must report one run.
        Assert.Null(Notice("ModelessDraftXLNotice"));
        Assert.Equal(1, host.RunExternalEvents());
        Assert.Equal("Tower", File.ReadAllText(Path.Combine(Suite.Addins, "DXL.txt")));
    }

    // The list records when each Excel file was last checked; only a file written after that is news.
    [Fact]
    public void DraftXLNoticeOnlyWhenAListedFileWasWrittenAfterItsRecordedCheck()
    {
        var model = NewModel();
        var folder = Path.GetDirectoryName(model);
        var excel = Path.Combine(folder, "Sheets.xlsx");
        File.WriteAllText(excel, "");
        File.WriteAllText(Path.Combine(folder, "DraftXLProjectFiles_Tower.txt"), excel + "\t\t\t\t2024_03_05_14_30_00\r\n");

        // A last-write time equal to the recorded check is not news, so no notice appears.
        File.SetLastWriteTime(excel, new DateTime(2024, 3, 5, 14, 30, 0));
        Suite.StartInstalled().OpenDocument(model);
        Assert.Null(Notice("ModelessDraftXLNotice"));

        // One minute after the recorded check counts as written later, so this open shows the
        // notice.
        File.SetLastWriteTime(excel, new DateTime(2024, 3, 5, 14, 31, 0));
        Suite.StartInstalled().OpenDocument(model);
        var notice = Notice("ModelessDraftXLNotice");
        Assert.NotNull(notice);
        // The notice is closed so a later test's Notice lookup does not find it.
        notice.Close();
    }

    [Fact]
    public void RFAutomationNoticeForATaskOfThisVersionStartsRFAutomationThroughTheBridge()
    {
        var tasks = Path.Combine(RFAutomationFolder, "RFAutomationTaskList.txt");
        Directory.CreateDirectory(RFAutomationFolder);
        // Task fields are tab-separated with the Revit version last; the second line names 2025,
        // this host's version.
        File.WriteAllLines(tasks, new[] { "Export\tTower.rvt\t2024", "Export\tTower.rvt\t2025" });
        try
        {
            var host = Suite.StartInstalled();

            // The notice is already open right after start-up, before any model is opened.
            ClickItsButton(Notice("ModelessRFAutomationNotice"));

            Assert.Equal(1, host.RunExternalEvents());
            Assert.Equal("2025", File.ReadAllText(Path.Combine(Suite.Addins, "RFAutomation.txt")));
        }
        finally { File.Delete(tasks); }
    }

    [Fact]
    public void WithTheInstallManagerGoneItsSettingsAndTheSuitesManifestAreRemovedAndNoRibbonIsBuilt()
    {
        var manifest = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Autodesk", "Revit", "Addins", "2025", "ZenvarexToolsForRevit2025.addin");
        Directory.CreateDirectory(Path.GetDirectoryName(manifest));
        // The suite's manifest and the install manager's flag are put in place while no install
        // manager bundle exists.
        File.Copy(Path.Combine(Suite.Addins, "ZenvarexToolsForRevit2025.addin"), manifest, true);
        Suite.WriteSettings("[CreatedByInstallManager2025]=True");

        var host = Suite.StartInstalled();

        // Start-up still reports success, but it builds no tab and deletes both the settings file
        // and the manifest.
        Assert.Equal(Autodesk.Revit.UI.Result.Succeeded, host.Applications.Single().StartupResult);
        Assert.Empty(host.TabNames);
        Assert.False(File.Exists(Suite.Settings));
        Assert.False(File.Exists(manifest));
    }

    [Fact]
    public void ExitWithANewerVersionOnTheWebAsksAndASkippedUpdateIsNotAskedAgain()
    {
        var web = NewFolder();
        File.WriteAllLines(Path.Combine(web, "WebUpdates2025.ini"), new[] { "[2025ParameterXfmr]=1.0.0.04", "[2025AddIns]=1.0.0.05", "[2025Bridge]=1.0.0.02", "[2025Ribbon]=1.0.0.01", "[CodeAnalysis_CSharp]=1.0.0.00", "[CodeAnalysis]=1.0.0.00" });
        PointUpdatesAt(web);
        // Without a versions file, the check starts from the versions it records on this machine.
        File.Delete(UpdatesIni);

        var host = Suite.StartInstalled();
        // Answering No, Yes, then OK gives two update prompts followed by a Skipped notice.
        Assert.Equal(new[] { "BradeRia Update", "BradeRia Update", "BradeRia Update Skipped" }, Answering(host.Shutdown, DialogResult.No, DialogResult.Yes, DialogResult.OK));
        Assert.Contains("[2025UpdateVersionToSkip]=1.0.0.041.0.0.051.0.0.021.0.0.011.0.0.001.0.0.00", File.ReadAllLines(Suite.Settings));

        // A later start with the same web versions asks nothing at exit, because they match the
        // skipped value.
        Assert.Empty(Answering(Suite.StartInstalled().Shutdown));
        File.Delete(Suite.Settings);
    }

    [Fact]
    public void ExitAsksWhenAVersionPartGrowsFromNineToTen()
    {
        var web = NewFolder();
        File.WriteAllLines(Path.Combine(web, "WebUpdates2025.ini"), new[] { "[2025ParameterXfmr]=1.0.0.00", "[2025AddIns]=1.0.0.00", "[2025Bridge]=1.0.0.10", "[2025Ribbon]=1.0.0.00", "[CodeAnalysis_CSharp]=1.0.0.00", "[CodeAnalysis]=1.0.0.00" });
        PointUpdatesAt(web);
        Directory.CreateDirectory(Path.GetDirectoryName(UpdatesIni));
        File.WriteAllLines(UpdatesIni, new[] { "[2025ParameterXfmr]=1.0.0.00", "[2025AddIns]=1.0.0.00", "[2025Bridge]=1.0.0.9", "[2025Ribbon]=1.0.0.00", "[CodeAnalysis_CSharp]=1.0.0.00", "[CodeAnalysis]=1.0.0.00" });

        Assert.Equal(new[] { "BradeRia Update", "BradeRia Update" }, Answering(Suite.StartInstalled().Shutdown, DialogResult.No, DialogResult.No));
        File.Delete(UpdatesIni);
        File.Delete(Suite.Settings);
    }

    // The versions file that the check writes on a new machine holds every version it reads, so with nothing
    // newer to be had no exit asks.
    [Fact]
    public void ExitOnANewMachineWithNoUpdateToBeHadAsksNothing()
    {
        PointUpdatesAt(NewFolder());
        File.Delete(UpdatesIni);

        // The web folder holds no version list, so exit asks nothing, and the check still writes
        // the versions file.
        Assert.Empty(Answering(Suite.StartInstalled().Shutdown));
        Assert.True(File.Exists(UpdatesIni));
        File.Delete(Suite.Settings);
    }

    [Fact]
    public void GetUpdatesWritesTheUpdaterAndStartsIt()
    {
        var updater = Path.Combine(Path.GetTempPath(), "2025BradeRiaWebUpdtr.exe");
        // Deleting the updater first proves that this click wrote it.
        File.Delete(updater);
        PointUpdatesAt(NewFolder());
        try
        {
            Assert.Equal(Autodesk.Revit.UI.Result.Succeeded, Suite.StartInstalled().ClickButton("Updates"));
            // The written updater must match build/DaltaZa.exe byte for byte.
            Assert.Equal(File.ReadAllBytes(Path.Combine(Suite.Root, "build", "DaltaZa.exe")), File.ReadAllBytes(updater));
        }
        finally { File.Delete(Suite.Settings); }
    }

    // The updater downloads each newer library with progress; a failed download reports and leaves no file.
    [Fact]
    public void UpdaterDownloadReportsProgressAndAFailedOneLeavesNoFile()
    {
        // Port 0 lets the system choose a free loopback port; the listener is stopped so
        // HttpListener can bind that port.
        var port = new System.Net.Sockets.TcpListener(IPAddress.Loopback, 0);
        port.Start();
        var address = "http://127.0.0.1:" + ((IPEndPoint)port.LocalEndpoint).Port + "/";
        port.Stop();
        // The byte cast makes 20000 bytes that cycle through 0 to 255, so a truncated or reordered
        // download fails the comparison.
        var library = Enumerable.Range(0, 20000).Select(i => (byte)i).ToArray();
        var server = new HttpListener();
        server.Prefixes.Add(address);
        server.Start();
        var serving = Task.Run(() =>
        {
            // Exactly two requests are served: the Bridge library in full, and a 404 for any other
            // path.
            for (var i = 0; i < 2; i++)
            {
                var context = server.GetContext();
                if (context.Request.Url.AbsolutePath == "/2025Bridge.dll")
                {
                    // The Content-Length of 20000 is the size that the size event reports, as
                    // checked below.
                    context.Response.ContentLength64 = library.Length;
                    context.Response.OutputStream.Write(library, 0, library.Length);
                }
                else context.Response.StatusCode = 404;
                context.Response.Close();
            }
        });
        var folder = NewFolder();
        var downloader = new DaltaZa.WebFileDownloader();
        long size = 0, downloaded = 0;
        var completed = 0;
        Exception failure = null;
        downloader.FileDownloadSizeObtained += s => size = s;
        downloader.AmountDownloadedChanged += n => downloaded = n;
        downloader.FileDownloadComplete += () => completed++;
        downloader.FileDownloadFailed += ex => failure = ex;
        try
        {
            Assert.True(downloader.DownloadFileWithProgress(address + "2025Bridge.dll", Path.Combine(folder, "2025Bridge.dll")));
            Assert.Equal(library, File.ReadAllBytes(Path.Combine(folder, "2025Bridge.dll")));
            // The size comes from the header, the last progress amount equals the whole file, and
            // completion fired once.
            Assert.Equal(new long[] { 20000, 20000, 1 }, new[] { size, downloaded, completed });

            // The 404 reaches FileDownloadFailed as a WebException; the call returns false, no
            // partial file remains, and the completion count stays at 1.
            Assert.False(downloader.DownloadFileWithProgress(address + "2025AddIns.dll", Path.Combine(folder, "2025AddIns.dll")));
            Assert.IsType<WebException>(failure);
            Assert.False(File.Exists(Path.Combine(folder, "2025AddIns.dll")));
            Assert.Equal(1, completed);
        }
        finally { server.Close(); }
    }
}
