#Const Release2025 = True
Imports System.Reflection
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.UI

<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class UpdateAshraeViewer
    Implements Autodesk.Revit.UI.IExternalCommand

    Public Function Execute(revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        Dim ClassName As String = "ADNPlugin.Revit.RMEAshraeViewer.AshraeGraphicsCommand"
        ' The target sits beside this bridge assembly: a path ending in 2025Bridge.dll becomes the
        ' same folder ending in ADNPlugin-RMEAshraeViewer.dll. Replace is case-sensitive, so any
        ' other file name leaves the path unchanged.
        Dim CurrentUpdateDLLPath As String = GetType(UpdateAshraeViewer).Assembly.Location.Replace("2025Bridge.dll", "ADNPlugin-RMEAshraeViewer.dll")
        Dim NetworkDLLPath As String = New CommonRoutines().GetNetworkPathForDll("ADNPlugin-RMEAshraeViewer.dll")
        ' A missing local copy is fetched once from the network path. A failed copy is ignored
        ' here and handled by the next existence check.
        If IO.File.Exists(CurrentUpdateDLLPath) = False Then
            Try
                FileSystem.FileCopy(NetworkDLLPath, CurrentUpdateDLLPath)
            Catch ex As Exception
            End Try
        End If
        ' If the file is still absent, Execute is never assigned and returns the zero value of
        ' Result, with message left untouched.
        If IO.File.Exists(CurrentUpdateDLLPath) Then
            GetFileUpdates(CurrentUpdateDLLPath, NetworkDLLPath)
            Dim dll As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(CurrentUpdateDLLPath)
            Dim myobj As Object = dll.CreateInstance(ClassName)
            Dim myargs(2) As Object
            myargs(0) = revit
            myargs(1) = message
            myargs(2) = elements
            Execute = CType(myobj.GetType.InvokeMember("Execute", BindingFlags.InvokeMethod, Nothing, myobj, myargs), Result)
            message = CStr(myargs(1))
        End If
    End Function

End Class
