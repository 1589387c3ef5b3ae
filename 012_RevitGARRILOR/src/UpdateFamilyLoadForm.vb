#Const Release2025 = True
Imports System.Reflection
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.UI

<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class UpdateFamilyLoadForm
    Implements Autodesk.Revit.UI.IExternalCommand
    Public Function Execute(revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        Dim inquiry As Integer = GetInquiry()
        ' Any inquiry value other than 3 continues, while 3 ends the command with the default
        ' Result.
        If inquiry = 3 Then Return Nothing
        Dim ClassName As String = "Revit.GARRILOR.FamilyLoadForm"
        ' Swapping 2025Bridge.dll for 2025AddIns.dll keeps the folder, so the add-in must sit next
        ' to this bridge assembly.
        Dim CurrentUpdateDLLPath As String = GetType(UpdateFamilyLoadForm).Assembly.Location.Replace("2025Bridge.dll", "2025AddIns.dll")
        Dim NetworkDLLPath As String = New CommonRoutines().GetNetworkPathForDll("2025Addins.dll")
        ' Dir returns an empty string when no file matches, so a missing local assembly ends the
        ' command with a notice instead of a network fetch.
        If Dir(CurrentUpdateDLLPath) = "" Then
            MsgBox("This tool has not been completed yet and will be updated at a later time.")
            Return Nothing
        End If
        GetFileUpdates(CurrentUpdateDLLPath, NetworkDLLPath)
        Dim dll As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(CurrentUpdateDLLPath)
        Dim myobj As Object = dll.CreateInstance(ClassName)
        Dim myargs(2) As Object
        myargs(0) = revit
        myargs(1) = message
        myargs(2) = elements
        ' InvokeMember writes ByRef results back into myargs, which is why the message is read
        ' from myargs(1) after the call.
        Execute = CType(myobj.GetType.InvokeMember("Execute", BindingFlags.InvokeMethod, Nothing, myobj, myargs), Result)
        message = CStr(myargs(1))
    End Function

End Class
