Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports RevitHost

' The tests share the licence state (Mono's registry), the current directory and the host's pick answers,
' so they run one at a time, on one thread (a window's messages, and those Mono's synchronization context posts,
' go to the thread that made it).
<Assembly: CollectionBehavior(DisableTestParallelization:=True, MaxParallelThreads:=1)>

' The small commands run as the ribbon runs them: the Bridge's Update<X> command in build/, which passes the
' licence gate and hands over to the tool in the 2025AddIns.dll beside it, on a model opened in the host.
Module Suite

    Public ReadOnly Bridge As String = Path.Combine(Root, "build", "2025Bridge.dll")
    Public ReadOnly User As String = Environment.UserName

    ''' <summary>Writes the company settings (C:\Revit\Common\BradeRia.ini) with these "[Key]=Value" lines.</summary>
    Public Sub WriteSettings(ParamArray lines As String())
        Directory.CreateDirectory(Path.Combine(Machine, "C:", "Revit", "Common"))
        File.WriteAllLines(Path.Combine(Machine, "C:", "Revit", "Common", "BradeRia.ini"), lines)
    End Sub

    ''' <summary>
    ''' A model with two levels (0 and 10 ft), the plan of Level 1 shown, a 3D view type, and a receptacle
    ''' (11) and a light (12) with their boxes; more elements may be added.
    ''' </summary>
    Public Function ModelXml(Optional more As String = "", Optional central As String = "") As String
        Return "<Model title=""Tower"" activeView=""3""" & If(central = "", "", " central=""" & central & """") & ">" &
            "<Element id=""1"" class=""Level"" category=""OST_Levels"" name=""Level 1"" elevation=""0""/>" &
            "<Element id=""2"" class=""Level"" category=""OST_Levels"" name=""Level 2"" elevation=""10""/>" &
            "<Element id=""3"" class=""ViewPlan"" category=""OST_Views"" name=""Level 1"" level=""1"" viewType=""FloorPlan""/>" &
            "<Element id=""4"" class=""ViewFamilyType"" name=""3D View"" viewFamily=""ThreeDimensional""/>" &
            "<Element id=""10"" class=""FamilySymbol"" category=""OST_ElectricalFixtures"" name=""Duplex"" family=""Receptacle""/>" &
            "<Element id=""11"" class=""FamilyInstance"" category=""OST_ElectricalFixtures"" name=""Duplex"" type=""10"" level=""1"">" &
            "<Location point=""1 2 0""/><BoundingBox min=""0.5 1.5 0"" max=""1.5 2.5 1""/></Element>" &
            "<Element id=""12"" class=""FamilyInstance"" category=""OST_LightingFixtures"" name=""Troffer"" level=""2"">" &
            "<Location point=""41 30 12""/><BoundingBox min=""40 29 11"" max=""42 31 13""/></Element>" &
            more & "</Model>"
    End Function

    ''' <summary>A started host (no add-ins installed: the tests run the Bridge's commands) with this model open.</summary>
    Public Function OpenModel(xml As String) As HostSession
        Dim host = NewHost()
        Dim file = Path.Combine(NewFolder(), "Tower.xml")
        IO.File.WriteAllText(file, xml)
        host.OpenDocument(file)
        Return host
    End Function

    ''' <summary>Runs the Bridge's Update&lt;command&gt; on the open model; closes the trial countdown it shows.</summary>
    Public Function Run(host As HostSession, command As String) As Result
        Try
            Return host.RunCommand(Bridge, "Revit.GARRILOR." & command)
        Finally
            CloseCountdowns()
        End Try
    End Function

    ''' <summary>
    ''' Makes a file that the shell open starts here: Mono's shell open runs an executable file itself (a data
    ''' file with no program for it fails), so the file is a script that writes the path it was opened from.
    ''' </summary>
    Public Sub WriteOpenableFile(file As String, record As String)
        IO.File.WriteAllText(file, "#!/bin/sh" & vbLf & "echo ""$0"" > '" & record & "'" & vbLf)
        Diagnostics.Process.Start("chmod", "+x '" & file & "'").WaitForExit()
    End Sub

    ''' <summary>What a file made by WriteOpenableFile recorded (waiting a while for it), or "" when it was not opened.</summary>
    Public Function Opened(record As String) As String
        For i = 1 To 50
            If IO.File.Exists(record) AndAlso IO.File.ReadAllText(record) <> "" Then Return IO.File.ReadAllText(record).Trim()
            Threading.Thread.Sleep(100)
        Next
        Return ""
    End Function

    ''' <summary>The exception a command threw, unwrapped from the Bridge's late-bound call.</summary>
    Public Function Thrown(run As Action) As Exception
        Try
            run()
        Catch ex As Exception
            Do While TypeOf ex Is Reflection.TargetInvocationException AndAlso ex.InnerException IsNot Nothing
                ex = ex.InnerException
            Loop
            Return ex
        End Try
        Return Nothing
    End Function

    ''' <summary>An element's point (its location point).</summary>
    Public Function PointOf(doc As Document, id As Integer) As XYZ
        Return DirectCast(doc.GetElement(New ElementId(id)).Location, LocationPoint).Point
    End Function

End Module
