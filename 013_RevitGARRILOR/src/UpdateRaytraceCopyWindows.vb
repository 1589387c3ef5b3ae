#Region "Imports"
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
#End Region

<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.NoCommandData)>
Public Class UpdateRaytraceCopyWindows
    Implements IExternalCommand

    ''' <summary>
    ''' The DLL refresh and loading follow the same steps as the other bridge commands, but here the
    ''' message parameter makes a round trip through the add-in.
    ''' </summary>
    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim inquiry As Integer = FileRoutines.GetInquiry() : If inquiry = 3 Then Exit Function
        Dim methodName As String = "Revit.GARRILOR.RaytraceCopyWindows"
        Dim addinDll As String = GetType(UpdateRaytraceCopyWindows).Assembly.Location.Replace("2022Bridge.dll", "2022AddIns.dll")
        Dim networkFileName As String
        Dim network = New CommonRoutines
        networkFileName = network.GetNetworkPathForDll("2022AddIns.dll")
        FileRoutines.GetFileUpdates(addinDll, networkFileName)
        Dim addinAsm As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(addinDll)
        Dim membersAreRoutines As Object = addinAsm.CreateInstance(methodName)
        ' Instead of a mode string, the caller's own message is forwarded, so the add-in's Execute
        ' sees the same three arguments Revit supplied.
        Dim oParams() As Object = {revit, message, elements}
        ' Assigning to Execute rather than returning lets the copy-back on the next line run
        ' before the function exits.
        Execute = membersAreRoutines.GetType.InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod,
                                                          Nothing, membersAreRoutines, oParams)
        ' Reflection writes a ByRef argument's final value back into the array. Copying oParams(1)
        ' therefore hands the add-in's message text to Revit, which displays it when the result is
        ' Failed.
        message = CStr(oParams(1))
    End Function
End Class
