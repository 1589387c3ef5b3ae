' Revit command that runs the HomeRunCreator type from the shared 2021Addins library. A GetInquiry
' result of 3 ends it early. Otherwise the library beside this bridge assembly goes through
' GetFileUpdates and Assembly.LoadFrom. The type is then created by full name and its Execute is
' called through reflection.
Imports System.Reflection
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection

<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)> _
<Journaling(JournalingMode.UsingCommandData)> _
Public Class UpdateHomeRunCreator
    Implements IExternalCommand
    Public Function Execute(revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute

        Dim realInq As Integer = GetInquiry()
        ' Code 3 means the licence dialog has already been shown, and nothing more is done.
        If realInq = 3 Then Exit Function


        Dim NameSpaceAndCommand As String = "Revit.GARRILOR.HomeRunCreator"
        ' The bridge file name in this assembly's location is replaced to reach the shared
        ' library.
        Dim AddinsPath As String = GetType(UpdateHomeRunCreator).Assembly.Location.Replace("2021Bridge.dll", "2021Addins.dll")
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

        ' The reflected Execute gets the same three arguments Revit passed in, and its ByRef
        ' message is read back from args(1).
        Execute = CInt(commandName.GetType.InvokeMember("Execute", BindingFlags.InvokeMethod, Nothing, commandName, args))
        message = CStr(args(1))
    End Function
End Class
