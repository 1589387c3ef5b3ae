Imports System.CodeDom.Compiler
Imports Autodesk.Revit.UI
Imports RevitHost

' The tests share the licence state (Mono's registry), the settings file and one loaded Bridge, so they
' run one at a time, on one thread (a window's messages go to the thread that made it).
<Assembly: CollectionBehavior(DisableTestParallelization:=True, MaxParallelThreads:=1)>

' The built Ribbon and Bridge installed as the per-user bundle with the suite's manifest (once: a process
' keeps the first Bridge it loads). Beside them stand a 2025AddIns.dll and a 2025ParameterXfmr.dll with
' every class the Bridge forwards to; each Execute writes its library, class and mode to calls.txt and
' gives back Cancelled when it got the command data and elements (or the UIApplication).
Module Suite

    ' Bridge command, library, target class, mode (the text the target gets as its message).
    Public ReadOnly Forwards As String() = {
        "UpdateModelExport AddIns ModelExport RFProjects", "UpdateElementTag AddIns ElementTag RFProjects",
        "UpdateFreeMove AddIns FreeMove ", "UpdateCircuitTagForSchedule AddIns CircuitTagForSchedule ",
        "UpdateRaytraceMoveToClosestWall AddIns RaytraceMoveToClosestWall ", "UpdateRaytraceElementCreatorSub AddIns RaytraceElementCreatorSub ",
        "UpdateOpenSelectedLink AddIns OpenSelectedLink ", "UpdateReloadCADLink AddIns ReloadCADLink ",
        "UpdateOtherTool2 AddIns OtherTool2 ", "UpdateSetRevitIniValues AddIns SetRevitIniValues ",
        "UpdateCreateViewsAndSheets AddIns CreateViewsAndSheets DLRUD", "UpdateDXL AddIns DXL DLRUD",
        "UpdatePLinker AddIns PLinker RFProjects", "UpdateRaytraceMoveDown AddIns RaytraceMoveDown ",
        "UpdateRaytraceMoveUp AddIns RaytraceMoveUp ", "UpdateCADLineWeightFile AddIns CADLineWeightFile ",
        "UpdateEditKeynotes AddIns EditKeynotes ", "UpdateRefreshKeynoteDB AddIns RefreshKeynoteDB ",
        "UpdateOpenProjectFolder AddIns OpenProjectFolder ", "UpdateCSRunner AddIns CSRunner ",
        "UpdatePowerSuite AddIns PowerSuite ", "UpdateRetrieveDBChanges AddIns RetrieveDBChanges ",
        "UpdateRemoveFromCkt AddIns RemoveFromCkt ", "UpdateMergeCkts AddIns MergeCkts ",
        "UpdateWorksetMerge AddIns WorksetMerge ", "UpdateSpaceAndZoneTools AddIns SpaceAndZoneTools ",
        "UpdateRaytraceCopyWindows AddIns RaytraceCopyWindows ", "UpdateReferenceDB AddIns ReferenceDB ",
        "UpdateMultiTagMechHex AddIns MultiTag MechHex", "UpdateMultiTagMechKey AddIns MultiTag MechKey",
        "UpdateMultiTagLight2 AddIns MultiTag Light2", "UpdateMultiTagLight3 AddIns MultiTag Light3",
        "UpdateMultiTagLightTypeSwitch AddIns MultiTag LightTypeSwitch", "UpdateMultiTagLightCktSwitch AddIns MultiTag LightCktSwitch",
        "UpdateMultiTagLightType AddIns MultiTag LightType", "UpdateCreate3DViews AddIns Create3DViews ",
        "UpdateCreate3DViewsLevelOnly AddIns Create3DViews LevelOnly", "UpdateCreate3DViewsDrawBoxShowCutPlane AddIns Create3DViews DrawBox - ShowCutPlane",
        "UpdateCreate3DViewsDrawBox AddIns Create3DViews DrawBox", "UpdateCreate3DViewsSelectedItems AddIns Create3DViews SelectedItems",
        "UpdateCreate3DViewsCeiling AddIns Create3DViews Ceiling", "UpdateShowSelection AddIns ShowSelection ",
        "UpdateCktNameAndRating AddIns CktNameAndRating ", "UpdateFamilyParamScheduler AddIns FamilyParamScheduler RFProjects",
        "UpdateElecFixtureCktTagger AddIns ElecFixtureCktTagger ", "UpdateFamilyLoadForm AddIns FamilyLoadForm ",
        "UpdateHomeRunCreator AddIns HomeRunCreator ", "UpdateTrainingSurvey AddIns TrainingSurvey ",
        "Updateparametermodifier ParameterXfmr parametermodifier RFProjects", "UpdateQuickClash ParameterXfmr QuickClash RFProjects",
        "UpdateRunRFAutomator ParameterXfmr RunRFAutomator "}
    ' Not commands: the Ribbon's StartRFAutomationHandler calls UpdateRFAutomation.Execute with the UIApplication.
    Public ReadOnly AppForwards As String() = {"UpdateRFAutomation ParameterXfmr RFAutomation", "UpdateFamilyParamScheduler2 AddIns FamilyParamScheduler2"}

    Public ReadOnly Settings As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "BradeRia Files", "RFSettings.ini")
    Public ReadOnly Addins As String = Path.Combine(Path.GetTempPath(), "bridge-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly Contents As String = Path.Combine(Addins, "RushforthToolsForRevit2025.bundle", "Contents")
    Public ReadOnly Calls As String = Path.Combine(Addins, "calls.txt")
    Public ReadOnly Bridge As String = Install()

    Private Function Install() As String
        Directory.CreateDirectory(Contents)
        For Each dll In {"2025Ribbon.dll", "2025Bridge.dll"}
            File.Copy(Path.Combine(Root, "build", dll), Path.Combine(Contents, dll))
        Next
        File.Copy(Path.Combine(Root, "008_Revit/src/RFInstallManager/Resources/ZenvarexToolsForRevit2025.addin"), Path.Combine(Addins, "ZenvarexToolsForRevit2025.addin"))
        For Each library In {"AddIns", "ParameterXfmr"}
            Dim source = "namespace Revit.GARRILOR {"
            For Each target In Forwards.Select(Function(f) f.Split(" "c)).Where(Function(f) f(1) = library).Select(Function(f) f(2)).Distinct()
                source &= " public class " & target & " { public Autodesk.Revit.UI.Result Execute(Autodesk.Revit.UI.ExternalCommandData revit, ref string message, Autodesk.Revit.DB.ElementSet elements) {" &
                    " System.IO.File.AppendAllText(@""" & Calls & """, ""2025" & library & " " & target & " "" + message);" &
                    " return revit != null && elements != null ? Autodesk.Revit.UI.Result.Cancelled : Autodesk.Revit.UI.Result.Failed; } }"
            Next
            For Each target In AppForwards.Select(Function(f) f.Split(" "c)).Where(Function(f) f(1) = library).Select(Function(f) f(2))
                source &= " public class " & target & " { public Autodesk.Revit.UI.Result Execute(Autodesk.Revit.UI.UIApplication app) {" &
                    " System.IO.File.AppendAllText(@""" & Calls & """, ""2025" & library & " " & target & """);" &
                    " return app != null ? Autodesk.Revit.UI.Result.Cancelled : Autodesk.Revit.UI.Result.Failed; } }"
            Next
            Dim options As New CompilerParameters({GetType(ExternalCommandData).Assembly.Location}, Path.Combine(Contents, "2025" & library & ".dll"))
            Dim compiled = New Microsoft.CSharp.CSharpCodeProvider().CompileAssemblyFromSource(options, source & " }")
            Assert.Empty(compiled.Errors.Cast(Of CompilerError).Where(Function(e) Not e.IsWarning))
        Next
        Return Path.Combine(Contents, "2025Bridge.dll")
    End Function

    ''' <summary>Runs a Bridge command (its trial countdown stays open); gives back its result and what the libraries beside it recorded.</summary>
    Public Function Forward(host As HostSession, command As String) As Tuple(Of Result, String)
        File.Delete(Calls)
        Dim r = host.RunCommand(Bridge, "Revit.GARRILOR." & command)
        Return Tuple.Create(r, If(File.Exists(Calls), File.ReadAllText(Calls), ""))
    End Function

End Module
