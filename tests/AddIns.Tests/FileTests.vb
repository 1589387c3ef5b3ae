Imports Autodesk.Revit.DB

' The small commands that write or open files: CADLineWeightFile, SetRevitIniValues, ReferenceDB,
' TrainingSurvey, OpenProjectFolder.
Public Class FileTests

    Private Shared ReadOnly Documents As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)

    <Fact>
    Public Sub CADLineWeightFileWritesTheLineWeightsOntoTheShare()
        Dim host = OpenModel(ModelXml())
        Dim missing = Answering(Sub() Run(host, "UpdateCADLineWeightFile"))
        ' Mono looks a drive folder up by its name as written ("X:\Revit 2012\Data") but writes files
        ' into the folder it maps it to ("X:/Revit 2012/Data"): the share is both here.
        Directory.CreateDirectory("X:\Revit 2012\Data")
        Directory.CreateDirectory(Path.Combine(Machine, "X:", "Revit 2012", "Data"))

        Dim written = Answering(Sub() Run(host, "UpdateCADLineWeightFile"))

        Assert.Equal({": Can't find network folder."}, missing.Select(Function(d) d.Substring(d.IndexOf(":"c))))
        Assert.Equal({": CAD LineWeight File has been Restored."}, written.Select(Function(d) d.Substring(d.IndexOf(":"c))))
        Assert.Equal(File.ReadAllText(Path.Combine(Root, "011_RevitGARRILOR/src/My Project/RGV_importlineweights-dwg-default.txt")),
                     File.ReadAllText(Path.Combine(Machine, "X:", "Revit 2012", "Data", "RGV_importlineweights-dwg-default.txt-migrated.txt"), Text.Encoding.Unicode))
    End Sub

    ' The values come from the network values file named in the settings; Cancel changes nothing.
    <Fact>
    Public Sub SetRevitIniValuesWritesTheRunningVersionsRevitIni()
        Dim network = NewFolder()
        WriteSettings("[2025AddinsNetworkPath]=" & network & "/")
        File.WriteAllLines(Path.Combine(network, "Revit ini Values.ini"), {"ImportLineweightsNameDWG=X:\Revit 2012\Data\RGV.txt"})
        Dim ini = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Autodesk", "Revit", "Autodesk Revit 2025", "Revit.ini")
        Directory.CreateDirectory(Path.GetDirectoryName(ini))
        File.WriteAllLines(ini, {"[Directories]", "ImportLineweightsNameDWG=old.txt", "[Colors]"})
        Dim host = OpenModel(ModelXml())
        Dim cancelled = Answering(Sub() Run(host, "UpdateSetRevitIniValues"))
        Dim unchanged = File.ReadAllLines(ini)

        Dim dialogs = Answering(Sub() Run(host, "UpdateSetRevitIniValues"),
                                Sub(form) If form.Text = "Update Ini Files" Then form.DialogResult = DialogResult.OK)

        Assert.Equal({"Update Ini Files"}, cancelled.Select(Function(d) d.Split(":"c)(0)))
        Assert.Equal({"[Directories]", "ImportLineweightsNameDWG=old.txt", "[Colors]"}, unchanged)
        Assert.Equal("Update Ini Files", dialogs(0).Split(":"c)(0))
        Assert.EndsWith("Done modifying the Revit.ini files.  Please close Revit and re-open to have the changes take affect in the interface.", dialogs(1))
        Assert.Equal({"[Directories]", "ImportLineweightsNameDWG=X:\Revit 2012\Data\RGV.txt", "[Colors]", "WorksharingDisplayFrequency=61"}, File.ReadAllLines(ini, Text.Encoding.Unicode))
    End Sub

    ' A network values file without the lineweights value leaves the user's setting as it is.
    <Fact>
    Public Sub SetRevitIniValuesKeepsTheLineweightsSettingTheNetworkLacks()
        WriteSettings("[2025AddinsNetworkPath]=" & NewFolder() & "/")
        Dim ini = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Autodesk", "Revit", "Autodesk Revit 2025", "Revit.ini")
        Directory.CreateDirectory(Path.GetDirectoryName(ini))
        File.WriteAllLines(ini, {"[Directories]", "ImportLineweightsNameDWG=old.txt", "[Colors]"})
        Dim host = OpenModel(ModelXml())

        Answering(Sub() Run(host, "UpdateSetRevitIniValues"), Sub(form) If form.Text = "Update Ini Files" Then form.DialogResult = DialogResult.OK)

        Assert.Equal({"[Directories]", "ImportLineweightsNameDWG=old.txt", "[Colors]", "WorksharingDisplayFrequency=61"}, File.ReadAllLines(ini, Text.Encoding.Unicode))
    End Sub

    ' The reference database is copied from the network folder into Documents\BradeRia Files, then opened.
    <Fact>
    Public Sub ReferenceDBCopiesTheDatabaseAndOpensTheCopy()
        Dim network = NewFolder()
        WriteSettings("[DatabasesNetworkPath]=" & network & "/")
        Dim record = Path.Combine(network, "opened.txt")
        WriteOpenableFile(Path.Combine(network, "RevitReferenceDB.accde"), record)
        Dim host = OpenModel(ModelXml())

        Dim failure As Exception = Nothing
        Dim dialogs = Answering(Sub() failure = Thrown(Sub() Run(host, "UpdateReferenceDB")))

        Dim copy = Path.Combine(Documents, "BradeRia Files", "RevitReferenceDB.accde")
        Assert.Equal(New String() {}, dialogs)
        Assert.Equal(File.ReadAllText(Path.Combine(network, "RevitReferenceDB.accde")), File.ReadAllText(copy))
        Assert.Equal("RevitRefDB", File.ReadAllText(Path.Combine(Documents, "BradeRia Files", "DBUpdate1.dat")).Trim())
        Assert.Equal(copy, Opened(record))
        Assert.Null(failure)
    End Sub

    ' The training survey is opened where it lies on the network; without it the user is told.
    <Fact>
    Public Sub TrainingSurveyOpensTheNetworkSurvey()
        Dim network = NewFolder()
        WriteSettings("[DatabasesNetworkPath]=" & network & "/")
        Dim host = OpenModel(ModelXml())
        Dim missing = Answering(Sub() Run(host, "UpdateTrainingSurvey"))
        Dim record = Path.Combine(network, "opened.txt")
        WriteOpenableFile(Path.Combine(network, "RevitTrainingSurvey.accde"), record)

        Dim failure As Exception = Nothing
        Dim dialogs = Answering(Sub() failure = Thrown(Sub() Run(host, "UpdateTrainingSurvey")))

        Assert.Equal({": Unable to connect to network survey."}, missing.Select(Function(d) d.Substring(d.IndexOf(":"c))))
        Assert.Equal(New String() {}, dialogs)
        Assert.Equal(network & "/RevitTrainingSurvey.accde", Opened(record))
        Assert.Null(failure)
    End Sub

    ' A workshared model whose central folder can't be reached opens the folder stored in the project, in
    ' Explorer, which this machine lacks.
    <Fact>
    Public Sub OpenProjectFolderOpensTheStoredSharedFolder()
        Dim host = OpenModel(ModelXml("<Element id=""40"" class=""ProjectInfo"" category=""OST_ProjectInformation"" name=""Project Information"">" &
            "<Entity schema=""DF0080CB-DA99-40DC-9415-E53F280AA1FD""><Field name=""RFSharedFilesPath"">" & Machine & "/Shared</Field></Entity></Element>",
            central:="\\server\projects\Tower.rvt"))
        Dim failure As Exception = Nothing

        Dim dialogs = Answering(Sub() failure = Thrown(Sub() Run(host, "UpdateOpenProjectFolder")))

        Assert.Equal(New String() {}, dialogs)
        Assert.IsType(Of FileNotFoundException)(failure)
    End Sub

End Class
