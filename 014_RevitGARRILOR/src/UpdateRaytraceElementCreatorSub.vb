Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.Attributes
Imports System.Reflection

''' <summary>
''' Relays Revit.GARRILOR.RaytraceElementCreatorSub from an add-in DLL next to this bridge. If the
''' inquiry does not stop it, the code passes the DLL paths to GetFileUpdates, loads the DLL,
''' creates the command and invokes its Execute with Revit's arguments. It then copies the target's
''' message back.
''' </summary>
<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.UsingCommandData)>
Public Class UpdateRaytraceElementCreatorSub
    Implements Autodesk.Revit.UI.IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim inquiry As Integer = FileRoutines.GetInquiry()
        If inquiry = 3 Then Return Nothing
        Dim revcmd As String = "Revit.GARRILOR.RaytraceElementCreatorSub"
        Dim remfile As String = GetType(UpdateRaytraceElementCreatorSub).Assembly.Location
        remfile = remfile.Replace("2024Bridge.dll", "2024AddIns.dll")
        Dim netfile As String = New CommonRoutines().GetNetworkPathForDll("2024AddIns.dll")
        FileRoutines.GetFileUpdates(remfile, netfile)
        Dim targetAssembly As Assembly = Assembly.LoadFrom(remfile)
        Dim targetClass As Object = targetAssembly.CreateInstance(revcmd)
        Dim args As Object() = New Object(2) {revit, message, elements}
        ' The Object from InvokeMember is converted to Result when it is assigned to the function
        ' name, so a return value of another type fails here.
        Execute = targetClass.GetType().InvokeMember("Execute", BindingFlags.InvokeMethod, Nothing, targetClass, args)
        message = CStr(args(1))
    End Function
End Class
