Imports System.Reflection
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

'    Purpose: This is an updater command for Bridge Design Model made in Revit 2023

<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.UsingCommandData)>
Public Class UpdateQuickClash
    Implements IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim inquiry As Integer = GetInquiry()

        If inquiry = 3 Then
            Exit Function
        End If

        Dim updaterPath As String = ""      'local dll path
        Dim networkdllPath As String = ""   'nas path
        Dim command As String = "Revit.GARRILOR.QuickClash"  'command class name
        Dim updaterPath1 As String = ""      'local dll path
        Dim networkdllPath1 As String = ""   'nas path

        updaterPath = GetType(UpdateQuickClash).Assembly.Location.Replace("2023Bridge.dll", "2023ParameterXfmr.dll") '(this updater dll path)
        updaterPath1 = GetType(UpdateQuickClash).Assembly.Location.Replace("2023Bridge.dll", "2023FormGraph.dll") '(this updater dll path)
        Dim routines As New CommonRoutines
        networkdllPath = routines.GetNetworkPathForDll("2023ParameterXfmr.dll") 'nas path for aps file
        networkdllPath1 = routines.GetNetworkPathForDll("2023FormGraph.dll") 'nas path for aps file

        Call GetFileUpdates(updaterPath, networkdllPath)
        Call GetFileUpdates(updaterPath1, networkdllPath1)

        Dim tool As Assembly = Assembly.LoadFrom(updaterPath)   'tool to be used object
        Dim term = tool.CreateInstance(command)

        Const ArgCount = 3
        Dim params(ArgCount - 1) As [Object]
        params(0) = revit
        params(1) = "RFProjects"
        params(2) = elements
        Return term.GetType().InvokeMember("Execute", BindingFlags.InvokeMethod, Nothing, term, params)
    End Function
End Class
