Imports Autodesk.Revit.DB

' OpenSelectedLink and ReloadCADLink: the CAD link of the one selected element (an import is in the category
' named after its file).
Public Class LinkTests

    ''' <summary>
    ''' Builds a model holding two CAD link types, Plan.dwg (30) and Site.dwg (32), each with an
    ''' import instance (31, 33) whose type attribute points back at it; both link paths lie in the
    ''' given folder.
    ''' </summary>
    Private Shared Function LinkedModel(folder As String) As String
        Return ModelXml("<Element id=""30"" class=""CADLinkType"" name=""Plan.dwg"" path=""" & folder & "/Plan.dwg""/>" &
            "<Element id=""31"" class=""ImportInstance"" name=""Plan.dwg"" type=""30"" view=""3""/>" &
            "<Element id=""32"" class=""CADLinkType"" name=""Site.dwg"" path=""" & folder & "/Site.dwg""/>" &
            "<Element id=""33"" class=""ImportInstance"" name=""Site.dwg"" type=""32"" view=""3""/>")
    End Function

    <Fact>
    Public Sub OpenSelectedLinkOpensTheLinkedFileThroughTheShell()
        Dim folder = NewFolder()
        Dim record = Path.Combine(folder, "opened.txt")
        ' Only Plan.dwg is written, so the Site.dwg link points at a missing file; the path the
        ' shell opens is read back from record by Opened.
        WriteOpenableFile(Path.Combine(folder, "Plan.dwg"), record)
        Dim host = OpenModel(LinkedModel(folder))
        ' Instance 31 has type 30, so the link found is Plan.dwg.
        host.SelectElements({New ElementId(31)})

        Dim dialogs = Answering(Sub() Run(host, "UpdateOpenSelectedLink"))

        Assert.Equal(New String() {}, dialogs)
        Assert.Equal(Path.Combine(folder, "Plan.dwg"), Opened(record))
    End Sub

    ' Two elements, an element of no link, a link whose file is gone: the user is told which.
    <Fact>
    Public Sub OpenSelectedLinkNeedsOneLinkedElementWithItsFile()
        Dim folder = NewFolder()
        Dim host = OpenModel(LinkedModel(folder))
        Dim dialogs As New List(Of String)
        ' Three runs in turn: both imports, element 11 (which belongs to no link), then 33, whose
        ' Site.dwg was never written; each run's dialogs are appended, giving the three messages
        ' in that order.
        For Each selection In {({31, 33}), ({11}), ({33})}
            host.SelectElements(selection.Select(Function(i) New ElementId(i)))
            dialogs.AddRange(Answering(Sub() Run(host, "UpdateOpenSelectedLink")))
        Next

        ' The missing-path message puts a CRLF before the path, which keeps the forward slash used
        ' in the model XML.
        Assert.Equal({"Open Link: More than one element selected.  Please select only one element.",
                      "Open Link: Could not find link associated with selected element.",
                      "Open Link: Could not find linked path: " & vbCrLf & folder & "/Site.dwg"}, dialogs)
    End Sub

    <Fact>
    Public Sub ReloadCADLinkReloadsTheLinkOfTheSelectedElementOnly()
        ' The new folder holds no dwg files, yet the reload still reports success.
        Dim host = OpenModel(LinkedModel(NewFolder()))
        host.SelectElements({New ElementId(31)})
        Dim reloaded = Answering(Sub() Run(host, "UpdateReloadCADLink"))
        ' Element 11 has no link type, so the second run gets the not-found message, whose title
        ' differs from the success title.
        host.SelectElements({New ElementId(11)})

        Dim notLinked = Answering(Sub() Run(host, "UpdateReloadCADLink"))

        Assert.Equal({"Reload Link: Done Reloading Link."}, reloaded)
        Assert.Equal({"Reload CAD Link: Could not find link associated with selected element."}, notLinked)
    End Sub

End Class
