using System;
using System.CodeDom.Compiler;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using RevitHost;
using Xunit;

// The tests share the user's folders and one loaded install manager, so they run one at a time, on one thread.
[assembly: CollectionBehavior(DisableTestParallelization = true, MaxParallelThreads = 1)]

// The install manager as a user installs it: its bundle (build/ZenvaRexToolsInstallManager2025.dll and its
// manifest) in %ProgramData%\Autodesk\ApplicationPlugins, where the host reads it and the Ribbon looks for it
// (CommonApplicationData: /usr/share under Mono). The host stand-in starts from the places it reads by default.
public class InstallTests
{
    static readonly string Build = Path.Combine(FindRoot(), "build");
    static readonly string Plugin = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Autodesk", "ApplicationPlugins", "ZenvaRexToolsInstallManager2025.bundle");
    static readonly string Addins = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Autodesk", "Revit", "Addins", "2025");
    static readonly string Contents = Path.Combine(Addins, "RushforthToolsForRevit2025.bundle", "Contents");
    static readonly string Files = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "BradeRia Files");
    static readonly string UpdatesIni = Path.Combine(Files, "Updates", "Updates2025.ini");

    static string FindRoot()
    {
        var dir = AppDomain.CurrentDomain.BaseDirectory;
        while (!File.Exists(Path.Combine(dir, "GARRILOR.slnx"))) dir = Path.GetDirectoryName(dir);
        return dir;
    }

    // Only the install manager's bundle in place: no suite, no settings.
    static void InstallManagerAlone()
    {
        Directory.CreateDirectory(Plugin);
        foreach (var f in new[] { "ZenvaRexToolsInstallManager2025.dll", "ZenvaRexToolsInstallManager2025.addin" })
            File.Copy(Path.Combine(Build, f), Path.Combine(Plugin, f), true);
        if (Directory.Exists(Path.GetDirectoryName(Contents))) Directory.Delete(Path.GetDirectoryName(Contents), true);
        File.Delete(Path.Combine(Addins, "ZenvarexToolsForRevit2025.addin"));
        File.Delete(Path.Combine(Files, "RFSettings.ini"));
    }

    // Starts the host; a message box shown meanwhile (the install manager's error) is closed and fails the test.
    static HostSession Start()
    {
        var boxes = new List<string>();
        var timer = new Timer { Interval = 100 };
        timer.Tick += (s, e) =>
        {
            foreach (var box in Application.OpenForms.Cast<Form>().Where(f => f.GetType().Name == "MessageBoxForm" && f.Visible).ToList()) { boxes.Add(box.Text); box.Close(); }
        };
        timer.Start();
        var host = new HostSession();
        try { host.Start(); }
        finally { timer.Dispose(); }
        Assert.Empty(boxes);
        return host;
    }

    static void AssertInstalled(string dll) => Assert.Equal(File.ReadAllBytes(Path.Combine(Build, dll)), File.ReadAllBytes(Path.Combine(Contents, dll)));

    [Fact]
    public void FirstStartInstallsTheSuiteAndTheNextStartShowsItsRibbon()
    {
        InstallManagerAlone();
        try
        {
            var first = Start();
            Assert.Equal(Autodesk.Revit.UI.Result.Succeeded, first.Applications.Single().StartupResult);
            Assert.Empty(first.TabNames);
            foreach (var dll in new[] { "2025AddIns.dll", "2025Bridge.dll", "2025ParameterXfmr.dll", "2025Ribbon.dll", "Microsoft.CodeAnalysis.dll", "Microsoft.CodeAnalysis.CSharp.dll" })
                AssertInstalled(dll);
            foreach (var help in new[] { "ZenvarexToolsForRevit2025Help.htm", "Resources/ZenvarexToolsForRevitUserGuide.pdf", "Resources/ZenvaRexLogo 256.png" })
                Assert.True(File.Exists(Path.Combine(Contents, "Help", help)), help);
            Assert.Contains("[CreatedByInstallManager2025]=True", File.ReadAllLines(Path.Combine(Files, "RFSettings.ini")));

            var second = Start();
            Assert.Equal(new[] { "BradeRia" }, second.TabNames);
            Assert.Equal(Path.Combine(Contents, "2025Ribbon.dll"), second.Applications.Single(a => a.Entry.FullClassName == "Revit.GARRILOR.GARRILORRibbon").Entry.Assembly);
        }
        finally { Directory.Delete(Plugin, true); }
    }

    // Only what is below the embedded version is written again and recorded: here the C# compiler (an older Roslyn)
    // and the compiler core (a build number with fewer digits), recorded with their versions. The AddIns at the SDK's
    // default file version 1.0.0.0 is the embedded 1.0.0.00 and stays as it is.
    [Fact]
    public void AStaleLibraryInTheBundleIsReplacedAtStartAndRecordedWithItsVersion()
    {
        InstallManagerAlone();
        try
        {
            Start();
            Stale(Path.Combine(Contents, "2025AddIns.dll"), "1.0.0.0");
            Stale(Path.Combine(Contents, "Microsoft.CodeAnalysis.CSharp.dll"), "4.700.0.0");
            Stale(Path.Combine(Contents, "Microsoft.CodeAnalysis.dll"), "4.800.23.9999");
            var current = File.ReadAllBytes(Path.Combine(Contents, "2025AddIns.dll"));
            File.Delete(UpdatesIni);

            Start();

            Assert.Equal(current, File.ReadAllBytes(Path.Combine(Contents, "2025AddIns.dll")));
            AssertInstalled("Microsoft.CodeAnalysis.CSharp.dll");
            AssertInstalled("Microsoft.CodeAnalysis.dll");
            Assert.Equal(new[] { "[CodeAnalysis_CSharp]=4.800.23.55801", "[CodeAnalysis]=4.800.23.55801" }, File.ReadAllLines(UpdatesIni));
        }
        finally { Directory.Delete(Plugin, true); }
    }

    // An assembly with this file version.
    static void Stale(string dll, string fileVersion)
    {
        File.Delete(dll);
        var source = "[assembly: System.Reflection.AssemblyFileVersion(\"" + fileVersion + "\")] class Stale { }";
        var compiled = new Microsoft.CSharp.CSharpCodeProvider().CompileAssemblyFromSource(new CompilerParameters { OutputAssembly = dll }, source);
        Assert.DoesNotContain(compiled.Errors.Cast<CompilerError>(), e => !e.IsWarning);
    }
}
