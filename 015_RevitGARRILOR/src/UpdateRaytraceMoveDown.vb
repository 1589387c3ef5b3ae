Imports System.Reflection
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

'    Purpose:    Moves Boundary border(shading box) down

<Regeneration(RegenerationOption.Manual), Transaction(TransactionMode.Manual), Journaling(JournalingMode.UsingCommandData)>
Public Class UpdateRaytraceMoveDown
    Implements IExternalCommand

    ''' <summary>
    ''' Runs the status check, then loads 2023Addins.dll from this assembly's folder and hands the
    ''' call to Revit.GARRILOR.RaytraceMoveDown through reflection.
    ''' </summary>
    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute

        Dim inquiry As Integer = GetInquiry()

        ' A status of 3 ends the command with the default Result and no DLL load.
        If inquiry = 3 Then
            Exit Function
        End If

        Dim updaterPath As String = ""      'local dll path
        Dim networkdllPath As String = ""   'nas path
        Dim command As String = "Revit.GARRILOR.RaytraceMoveDown"  'command class name
        updaterPath = GetType(UpdateRaytraceMoveDown).Assembly.Location '(this updater dll path)
        ' For example …\2023Bridge.dll becomes …\2023Addins.dll; the local file must already exist
        ' when LoadFrom runs.
        updaterPath = updaterPath.Replace("2023Bridge.dll", "2023Addins.dll")
        Dim routines As New CommonRoutines
        networkdllPath = routines.GetNetworkPathForDll("2023Addins.dll") 'nas path for aps file

        Call GetFileUpdates(updaterPath, networkdllPath)

        Dim tool As Assembly = Assembly.LoadFrom(updaterPath)   'tool to be used object
        Dim term = tool.CreateInstance(command)

        Const ArgCount = 3
        ' The array size and order match the tool's Execute signature: command data, message,
        ' element set.
        Dim params(ArgCount - 1) As [Object]
        params(0) = revit
        params(1) = message
        params(2) = elements
        Execute = term.GetType().InvokeMember("Execute", BindingFlags.InvokeMethod, Nothing, term, params)
        ' Copies back the message the tool may have set through its ByRef parameter.
        message = CStr(params(1))
    End Function
End Class
