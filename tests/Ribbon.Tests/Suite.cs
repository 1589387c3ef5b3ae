using System;
using System.CodeDom.Compiler;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using RevitHost;
using Xunit;

// The tests share the user's settings files and one loaded Ribbon, so they run one at a time, on one thread
// (a window's messages go to the thread that made it).
[assembly: CollectionBehavior(DisableTestParallelization = true, MaxParallelThreads = 1)]

// The built Ribbon and Bridge installed as the per-user bundle with the suite's manifest (once: a process
// keeps the first Ribbon it loads, as Revit does). Beside them stand a 2025AddIns.dll and a
// 2025ParameterXfmr.dll whose DXL.ExecuteOnStartup and RFAutomation.Execute write what they were given
// to DXL.txt and RFAutomation.txt in the add-ins folder.
static class Suite
{
    public static readonly string Root = FindRoot();
    public static readonly string Documents = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments);
    public static readonly string Settings = Path.Combine(Documents, "BradeRia Files", "RFSettings.ini");
    public static readonly string Addins = Install();

    static string FindRoot()
    {
        var dir = AppDomain.CurrentDomain.BaseDirectory;
        while (!File.Exists(Path.Combine(dir, "GARRILOR.slnx"))) dir = Path.GetDirectoryName(dir);
        return dir;
    }

    static string Install()
    {
        var addins = Path.Combine(Path.GetTempPath(), "addins-" + Guid.NewGuid().ToString("N"));
        var contents = Path.Combine(addins, "RushforthToolsForRevit2025.bundle", "Contents");
        Directory.CreateDirectory(contents);
        foreach (var dll in new[] { "2025Ribbon.dll", "2025Bridge.dll" })
            File.Copy(Path.Combine(Root, "build", dll), Path.Combine(contents, dll));
        File.Copy(Path.Combine(Root, "008_Revit/src/RFInstallManager/Resources/ZenvarexToolsForRevit2025.addin"), Path.Combine(addins, "ZenvarexToolsForRevit2025.addin"));
        Compile(Path.Combine(contents, "2025AddIns.dll"), "DXL", "ExecuteOnStartup", "app.ActiveUIDocument.Document.Title", Path.Combine(addins, "DXL.txt"));
        Compile(Path.Combine(contents, "2025ParameterXfmr.dll"), "RFAutomation", "Execute", "app.Application.VersionNumber", Path.Combine(addins, "RFAutomation.txt"));
        return addins;
    }

    static void Compile(string dll, string className, string method, string what, string record)
    {
        var source = "namespace Revit.GARRILOR { public class " + className + " {" +
            " public Autodesk.Revit.UI.Result " + method + "(Autodesk.Revit.UI.UIApplication app) {" +
            " System.IO.File.WriteAllText(@\"" + record + "\", " + what + "); return Autodesk.Revit.UI.Result.Succeeded; } } }";
        var options = new CompilerParameters(new[] { typeof(Autodesk.Revit.UI.UIApplication).Assembly.Location }, dll);
        var compiled = new Microsoft.CSharp.CSharpCodeProvider().CompileAssemblyFromSource(options, source);
        Assert.DoesNotContain(compiled.Errors.Cast<CompilerError>(), e => !e.IsWarning);
    }

    // Writes the user's RFSettings.ini with these "[Key]=Value" lines.
    public static void WriteSettings(params string[] lines)
    {
        Directory.CreateDirectory(Path.GetDirectoryName(Settings));
        File.WriteAllLines(Settings, lines);
    }

    public static HostSession StartInstalled()
    {
        var host = new HostSession { ManifestFolders = new List<string> { Addins } };
        host.Start();
        return host;
    }
}
