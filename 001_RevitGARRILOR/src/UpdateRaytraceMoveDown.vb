' Revit command that forwards to the RaytraceMoveDown type in the shared 2021Addins library. It
' returns early when GetInquiry reports 3. Otherwise the library beside this bridge assembly goes
' through GetFileUpdates and is loaded and instantiated by name. Its Execute then runs through
' reflection with Revit's arguments, and the message is copied back.
Imports System.Reflection
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection

<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)> _
<Journaling(JournalingMode.UsingCommandData)> _
Public Class UpdateRaytraceMoveDown
    Implements IExternalCommand
    Public Function Execute(revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute

        Dim realInq As Integer = GetInquiry()
        ' On status 3 the licence dialog has already run, and Execute keeps its default value.
        If realInq = 3 Then Exit Function


        Dim NameSpaceAndCommand As String = "Revit.GARRILOR.RaytraceMoveDown"
        ' The bridge file name is swapped for 2021Addins.dll within the same folder.
        Dim AddinsPath As String = GetType(UpdateRaytraceMoveDown).Assembly.Location.Replace("2021Bridge.dll", "2021Addins.dll")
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
        args(1) = message
        args(2) = elements

        ' Because message is ByRef on the target, reflection updates args(1), and the next line
        ' hands it back to Revit.
        Execute = CInt(commandName.GetType.InvokeMember("Execute", BindingFlags.InvokeMethod, Nothing, commandName, args))
        message = CStr(args(1))
    End Function
End Class
