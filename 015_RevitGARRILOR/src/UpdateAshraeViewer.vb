Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.Reflection

''' <summary>
''' This is an updater command
''' </summary>
<Regeneration(RegenerationOption.Manual)>
<Transaction(TransactionMode.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class UpdateAshraeViewer
    Implements IExternalCommand

    ''' <summary>
    ''' Unlike the other updater commands, this one runs no GetInquiry check; it makes sure a local
    ''' copy of the viewer DLL exists, then loads it and forwards the Revit call to its command
    ''' class.
    ''' </summary>
    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute

        Dim command As String = "ADNPlugin.Revit.RMEAshraeViewer.AshraeGraphicsCommand"  'command class name

        Dim fileName As String = "ADNPlugin-RMEAshraeViewer.dll"
        Dim updaterPath As String = ""
        Dim networkdllPath As String = ""

        ' The DLL is expected beside this assembly: a path containing 2023Bridge.dll gets
        ' ADNPlugin-RMEAshraeViewer.dll in its place; any other name leaves the path unchanged.
        updaterPath = GetType(UpdateAshraeViewer).Assembly.Location.Replace("2023Bridge.dll", fileName)
        Dim routines As New CommonRoutines
        networkdllPath = routines.GetNetworkPathForDll(fileName)
        Dim existsingFile As Boolean
        existsingFile = IO.File.Exists(updaterPath)

        If Not existsingFile Then
            Try
                ' Copy failures are swallowed; the existence check below decides whether to
                ' continue.
                FileCopy(networkdllPath, updaterPath)
            Catch ex As Exception
            End Try
        End If

        If IO.File.Exists(updaterPath) Then

            Call GetFileUpdates(updaterPath, networkdllPath)

            Dim tool As Assembly = Assembly.LoadFrom(updaterPath)   'tool to be used object
            Dim term = tool.CreateInstance(command)

            Const ArgCount = 3
            Dim params(ArgCount - 1) As [Object]
            params(0) = revit
            params(1) = message
            params(2) = elements
            ' InvokeMember writes the tool's ByRef message back into params(1), which is copied
            ' out next.
            Execute = term.GetType().InvokeMember("Execute", BindingFlags.InvokeMethod, Nothing, term, params)
            message = CStr(params(1))
        Else
            Exit Function
        End If
    End Function
End Class
