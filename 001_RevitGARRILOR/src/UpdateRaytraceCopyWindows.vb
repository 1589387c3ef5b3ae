Imports System.Reflection

Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.NoCommandData)>
Public Class UpdateRaytraceCopyWindows
    Implements IExternalCommand

    Public Function Execute(revit As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim ver As Integer = FileRoutines.GetInquiry
        ' An inquiry value of 3 ends the command before any update or load, returning the default
        ' Result.
        If ver = 3 Then Exit Function
        Dim strNamespace As String = "Revit.GARRILOR.RaytraceCopyWindows"
        Dim utilityFullNamespace As String
        Dim sAddInFileName As String = "2021AddIns.dll"
        ' Add-in path next to this assembly, e.g. C:\A\2021Bridge.dll becomes C:\A\2021AddIns.dll;
        ' the path is unchanged if the bridge name is absent.
        utilityFullNamespace = GetType(UpdateRaytraceCopyWindows).Assembly.Location.Replace("2021Bridge.dll", "2021AddIns.dll")
        Dim sNetworkDir As String
        Dim x As New CommonRoutines ' I must be first before referencing routine below
        sNetworkDir = x.GetNetworkPathForDll(sAddInFileName)

        ' Must come before LoadFrom, because once loaded, the same path returns the copy already
        ' in the session and a newer file is not used.
        FileRoutines.GetFileUpdates(utilityFullNamespace, sNetworkDir)
        Dim dll = Assembly.LoadFrom(utilityFullNamespace)
        Dim utilityCmdInstanceObject = dll.CreateInstance(strNamespace)
        Dim args(2) As Object
        args(0) = revit
        ' Unlike the mode-text commands, Revit's own message is passed in here, so the target can
        ' read it and replace it.
        args(1) = message
        args(2) = elements
        Execute = utilityCmdInstanceObject.GetType().InvokeMember("Execute", BindingFlags.InvokeMethod, Nothing, utilityCmdInstanceObject, args)
        ' InvokeMember writes by-reference argument values back into args, so this hands the
        ' target's message to Revit, which can show it when the command fails.
        message = CStr(args(1))

    End Function
End Class
