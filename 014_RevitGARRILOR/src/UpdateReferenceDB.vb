''' <summary>
''' Forwards the Revit command to Revit.GARRILOR.ReferenceDB inside 2024AddIns.dll, located by
''' renaming this assembly's own file path. A GetInquiry value of 3 returns Succeeded at once;
''' otherwise GetFileUpdates, LoadFrom, CreateInstance and a by-name Execute call follow in that
''' order. The caller's message is passed through and read back after the call.
''' </summary>
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)> _
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)> _
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)> _
Public Class UpdateReferenceDB : Implements Autodesk.Revit.UI.IExternalCommand
    Public Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        Dim intInquiry As Integer = GetInquiry()
        If intInquiry = 3 Then
            Return Autodesk.Revit.UI.Result.Succeeded
        End If

        Dim strClassName As String = "Revit.GARRILOR.ReferenceDB"
        Dim strSourceFileName As String = GetType(UpdateReferenceDB).Assembly.Location
        strSourceFileName = strSourceFileName.Replace("2024Bridge.dll", "2024AddIns.dll")

        Dim oReportServerFileName As String
        Dim oCommonRoutines As New CommonRoutines
        oReportServerFileName = oCommonRoutines.GetNetworkPathForDll("2024AddIns.dll")
        GetFileUpdates(strSourceFileName, oReportServerFileName)

        Dim objAssembly As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(strSourceFileName)

        Dim obj As Object = objAssembly.CreateInstance(strClassName)

        Dim objArgs(2) As Object

        objArgs(0) = revit
        objArgs(1) = message
        objArgs(2) = elements

        Dim result As Autodesk.Revit.UI.Result = obj.GetType().InvokeMember("Execute", System.Reflection.BindingFlags.InvokeMethod, Nothing, obj, objArgs)
        ' Reads the message as the target left it, because InvokeMember stores ByRef results back
        ' into the argument array.
        message = CStr(objArgs(1))

        Return result
    End Function
End Class
