' Revit command that runs the parametermodifier type from the 2021ParameterXfmr library after the
' GetInquiry status check. Both 2021ParameterXfmr.dll and 2021FormGraph.dll beside this bridge
' assembly are passed to GetFileUpdates with their share paths. Only ParameterXfmr is loaded
' explicitly. Its Execute is invoked through reflection with "RFProjects" in place of the caller's
' message.
Imports System.Reflection
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection

<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)> _
<Journaling(JournalingMode.UsingCommandData)> _
Public Class Updateparametermodifier
    Implements IExternalCommand
    Public Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute

        Dim realInq As Integer = GetInquiry()
        ' Status 3 returns before either library is updated or loaded.
        If realInq = 3 Then Exit Function


        Dim NameSpaceAndCommand As String = "Revit.GARRILOR.parametermodifier"
        Dim ParamaterXFMRSPath As String = GetType(Updateparametermodifier).Assembly.Location.Replace("2021Bridge.dll", "2021ParameterXfmr.dll")
        ' FormGraph is refreshed alongside ParameterXfmr but is not loaded directly here.
        Dim GraphPath As String = GetType(Updateparametermodifier).Assembly.Location.Replace("2021Bridge.dll", "2021FormGraph.dll")
        Dim PTNetworkPath As String
        Dim FGNetworkPath As String

        Dim XCR As New CommonRoutines
        PTNetworkPath = XCR.GetNetworkPathForDll("2021ParameterXfmr.dll")
        FGNetworkPath = XCR.GetNetworkPathForDll("2021FormGraph.dll")

        GetFileUpdates(ParamaterXFMRSPath, PTNetworkPath)
        ' Both updates finish before LoadFrom, so each library is in place when it is loaded.
        GetFileUpdates(GraphPath, FGNetworkPath)

        ' Create the assembly instance
        Dim pAssembly As Assembly = Assembly.LoadFrom(ParamaterXFMRSPath)
        Dim commandName As Object = pAssembly.CreateInstance(NameSpaceAndCommand)

        ' Execute the command
        Dim args(2) As Object
        args(0) = revit
        ' The fixed text replaces the caller's message, and args(1) is not read back, so Revit's
        ' message stays as passed in.
        args(1) = "RFProjects"
        args(2) = elements

        Execute = CInt(commandName.GetType.InvokeMember("Execute", BindingFlags.InvokeMethod, Nothing, commandName, args))
    End Function
End Class
