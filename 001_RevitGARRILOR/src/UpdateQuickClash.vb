' Revit command that runs the QuickClash type from the 2021ParameterXfmr library after the usual
' GetInquiry status check. Both 2021ParameterXfmr.dll and 2021FormGraph.dll, located beside this
' bridge assembly, go through GetFileUpdates with their share paths. Only ParameterXfmr is loaded
' explicitly. Its Execute is invoked through reflection with a fixed "RFProjects" message instead
' of the caller's.
Imports System.Reflection
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection

<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)> _
<Journaling(JournalingMode.UsingCommandData)> _
Public Class UpdateQuickClash
    Implements IExternalCommand
    Public Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute

        Dim realInq As Integer = GetInquiry()
        ' Status 3 returns before either library is touched.
        If realInq = 3 Then Exit Function


        Dim NameSpaceAndCommand As String = "Revit.GARRILOR.QuickClash"
        Dim ParamaterXFMRSPath As String = GetType(UpdateQuickClash).Assembly.Location.Replace("2021Bridge.dll", "2021ParameterXfmr.dll")
        ' The FormGraph library is refreshed here but never loaded directly by this command.
        Dim GraphPath As String = GetType(UpdateQuickClash).Assembly.Location.Replace("2021Bridge.dll", "2021FormGraph.dll")
        Dim PTNetworkPath As String
        Dim FGNetworkPath As String

        Dim XCR As New CommonRoutines
        PTNetworkPath = XCR.GetNetworkPathForDll("2021ParameterXfmr.dll")
        FGNetworkPath = XCR.GetNetworkPathForDll("2021FormGraph.dll")

        GetFileUpdates(ParamaterXFMRSPath, PTNetworkPath)
        ' Both updates run before LoadFrom, so each library is in place when the assembly is
        ' loaded.
        GetFileUpdates(GraphPath, FGNetworkPath)

        ' Create the assembly instance
        Dim pAssembly As Assembly = Assembly.LoadFrom(ParamaterXFMRSPath)
        Dim commandName As Object = pAssembly.CreateInstance(NameSpaceAndCommand)

        ' Execute the command
        Dim args(2) As Object
        args(0) = revit
        ' The fixed text replaces the caller's message, and the slot is not read back afterwards.
        args(1) = "RFProjects"
        args(2) = elements

        Execute = CInt(commandName.GetType.InvokeMember("Execute", BindingFlags.InvokeMethod, Nothing, commandName, args))
    End Function
End Class
