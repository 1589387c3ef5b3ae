' Revit command that forwards to the FamilyLoadForm type inside the shared 2021Addins library,
' after the usual GetInquiry status check. If no local copy of the library exists, the user sees a
' message box and nothing is loaded. Otherwise the library is passed to GetFileUpdates, loaded,
' instantiated by name and its Execute is invoked through reflection.
Imports System.Reflection
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection

<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)> _
<Journaling(JournalingMode.UsingCommandData)> _
Public Class UpdateFamilyLoadForm
    Implements IExternalCommand
    Public Function Execute(revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute

        Dim realInq As Integer = GetInquiry()
        ' Status 3 returns here, after the licence dialog, with Execute at its default.
        If realInq = 3 Then Exit Function


        Dim NameSpaceAndCommand As String = "Revit.GARRILOR.FamilyLoadForm"
        Dim AddinsPath As String = GetType(UpdateFamilyLoadForm).Assembly.Location.Replace("2021Bridge.dll", "2021Addins.dll")
        Dim NetworkPath As String
        Dim XCR As New CommonRoutines
        NetworkPath = XCR.GetNetworkPathForDll("2021Addins.dll")

        ' Dir finds no file at the derived path, so only the notice is shown and Execute keeps its
        ' default value.
        If Dir(AddinsPath) = "" Then
            MsgBox("This tool has not been completed yet and will be updated at a later time.")
        Else


            GetFileUpdates(AddinsPath, NetworkPath)

            ' Create the assembly instance
            Dim pAssembly As Assembly = Assembly.LoadFrom(AddinsPath)
            Dim commandName As Object = pAssembly.CreateInstance(NameSpaceAndCommand)

            ' Execute the command
            Dim args(2) As Object
            args(0) = revit
            args(1) = message
            args(2) = elements

            Execute = CInt(commandName.GetType.InvokeMember("Execute", BindingFlags.InvokeMethod, Nothing, commandName, args))
            ' The message written by the invoked command into the ByRef slot args(1) is passed
            ' back to Revit.
            message = CStr(args(1))
        End If
    End Function
End Class
