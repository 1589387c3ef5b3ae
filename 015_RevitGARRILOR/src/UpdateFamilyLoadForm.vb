Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.Reflection
''' <summary>
''' This is an updater command
''' </summary>
<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.UsingCommandData)>
Public Class UpdateFamilyLoadForm
    Implements IExternalCommand

    ''' <summary>
    ''' After the status check, this command also confirms the local 2023Addins.dll exists before
    ''' loading it and passing the call to Revit.GARRILOR.FamilyLoadForm.
    ''' </summary>
    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute

        Dim inquiry As Integer = GetInquiry()

        If inquiry = 3 Then
            Exit Function
        End If

        Dim updaterPath As String = ""      'local dll path
        Dim networkdllPath As String = ""   'nas path
        Dim command As String = "Revit.GARRILOR.FamilyLoadForm"  'command class name
        ' Taken from this class's own assembly, so the target must sit in the same folder as the
        ' bridge DLL.
        updaterPath = GetType(UpdateFamilyLoadForm).Assembly.Location '(this updater dll path)
        updaterPath = updaterPath.Replace("2023Bridge.dll", "2023Addins.dll")
        Dim routines As New CommonRoutines
        networkdllPath = routines.GetNetworkPathForDll("2023Addins.dll") 'nas path for aps file

        ' Dir returns an empty string when no file matches, so a missing DLL shows a notice and
        ' stops before Assembly.LoadFrom is reached.
        If Dir(updaterPath) = "" Then
            MsgBox("This tool has not been completed yet and will be updated at a later time.")
            Exit Function
        End If

        Call GetFileUpdates(updaterPath, networkdllPath)

        Dim tool As Assembly = Assembly.LoadFrom(updaterPath)   'tool to be used object
        Dim term = tool.CreateInstance(command)

        Const ArgCount = 3
        Dim params(ArgCount - 1) As [Object]
        params(0) = revit
        params(1) = message
        params(2) = elements
        ' params(1) carries message in and, after the tool's ByRef write, back out on the next
        ' line.
        Execute = term.GetType().InvokeMember("Execute", BindingFlags.InvokeMethod, Nothing, term, params)
        message = CStr(params(1))
    End Function
End Class
