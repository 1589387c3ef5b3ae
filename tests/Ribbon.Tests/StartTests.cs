using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using RevitHost;
using Xunit;

// The start: the host stand-in reads the suite's manifest where the install manager puts it and calls
// GARRILORRibbon.OnStartup, which builds the tab whose buttons run the Bridge's commands.
public class StartTests
{
    [Fact]
    public void OnStartupBuildsTheTabWhoseButtonsRunTheBridgeBesideTheRibbon()
    {
        File.Delete(Suite.Settings);
        var host = Suite.StartInstalled();

        Assert.Equal(Autodesk.Revit.UI.Result.Succeeded, host.Applications.Single().StartupResult);
        Assert.Equal(new[] { "BradeRia" }, host.TabNames);
        Assert.Equal(new[] { "Shared Tools", "MEP Tools", "Settings" }, host.GetPanels("BradeRia").Select(p => p.Name));
        var ribbonDll = host.Applications.Single().Entry.Assembly;
        var bridgeDll = ribbonDll.Replace("2025Ribbon.dll", "2025Bridge.dll");
        var transformer = host.FindButton("ParameterTransformer");
        Assert.Equal("Revit.GARRILOR.Updateparametermodifier", transformer.ClassName);
        Assert.Equal(bridgeDll, transformer.AssemblyName);
        Assert.Equal("Revit.GARRILOR.UpdateCreate3DViewsDrawBox", host.FindButton("3DBox").ClassName);
        // Every command lives in the Bridge, but for Get Updates and Documentation, which the Ribbon runs itself.
        var buttons = host.AllPushButtons();
        Assert.All(buttons, b => Assert.Contains(b.AssemblyName, new[] { bridgeDll, ribbonDll }));
        Assert.All(buttons.Where(b => b.AssemblyName == bridgeDll), b => Assert.StartsWith("Revit.GARRILOR.", b.ClassName));
        Assert.Equal(2, buttons.Count(b => b.AssemblyName == ribbonDll));
    }

    [Fact]
    public void SettingsFileRenamesTheTabAndHidesOnlyButtonsSetToFalse()
    {
        Suite.WriteSettings("[ToolBarName]=My Tools", "[ShowButton_ParameterTransformer]=FALSE", "[ShowButton_DraftXL]=no");
        try
        {
            var host = Suite.StartInstalled();
            Assert.Equal(new[] { "My Tools" }, host.TabNames);
            Assert.Null(host.FindButton("ParameterTransformer"));
            Assert.NotNull(host.FindButton("DraftXL"));
        }
        finally { File.Delete(Suite.Settings); }
    }
}
