' Revit command that runs the PLinker type from the shared 2021Addins library whatever GetInquiry
' reports. Instead of stopping on status 3, it passes "UpdateOnly" in the message slot; any other
' status passes "RFProjects". The library goes through GetFileUpdates, is loaded and instantiated
' by name, and its Execute is invoked through reflection.
Imports System.Reflection
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection

<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)> _
<Journaling(JournalingMode.UsingCommandData)> _
Public Class UpdatePLinker
    Implements IExternalCommand
    Public Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        ' The status is kept rather than checked here, because it later chooses the message
        ' argument.
        Dim realInq As Integer = GetInquiry()

        Dim NameSpaceAndCommand As String = "Revit.GARRILOR.PLinker"
        ' The shared library path comes from this assembly's path with the bridge file name
        ' swapped.
        Dim AddinsPath As String = GetType(UpdatePLinker).Assembly.Location.Replace("2021Bridge.dll", "2021Addins.dll")
        Dim NetworkPath As String
        Dim XCR As New CommonRoutines
        NetworkPath = XCR.GetNetworkPathForDll("2021Addins.dll")

        GetFileUpdates(AddinsPath, NetworkPath)

        ' Create the assembly instance
        Dim pAssembly As Assembly = Assembly.LoadFrom(AddinsPath)
        Dim commandName As Object = pAssembly.CreateInstance(NameSpaceAndCommand)

        ' Execute the command
        Dim args(2) As Object
        args(0) = revit
        ' For example, status 3 sends "UpdateOnly" and status 0 sends "RFProjects". The caller's
        ' own message text is never forwarded.
        If realInq = 3 Then
            args(1) = "UpdateOnly"
        Else
            args(1) = "RFProjects"
        End If
        args(2) = elements
        ' args(1) is not copied back, so Revit's message is left as the caller supplied it.
        Execute = CInt(commandName.GetType.InvokeMember("Execute", BindingFlags.InvokeMethod, Nothing, commandName, args))
    End Function
End Class
