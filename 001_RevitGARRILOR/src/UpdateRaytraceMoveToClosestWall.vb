Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

''' <summary>
''' Revit command that refreshes the add-ins assembly sitting next to its own file, then relays its
''' arguments to the RaytraceMoveToClosestWall class's Execute and hands back its Result and
''' message.
''' </summary>
<Transaction(TransactionMode.Manual)> _
<Journaling(JournalingMode.NoCommandData)> _
<Regeneration(RegenerationOption.Manual)> _
Public Class UpdateRaytraceMoveToClosestWall
    Implements IExternalCommand
    ' Entry point
    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        ' Get Notimod Inquiry
        Dim NotimodNumber As Integer = FileRoutines.GetInquiry()

        'not Notimod
        If NotimodNumber = 3 Then
            ' Exit Function returns Result 0, which is Result.Succeeded, and does not touch
            ' message.
            Exit Function
        End If

        'Set assembly data
        Const AppName As String = "Revit.GARRILOR.RaytraceMoveToClosestWall"
        Dim BridgeFileName As String = GetType(UpdateRaytraceMoveToClosestWall).Assembly.Location()
        Dim AddinsFileName As String = BridgeFileName
        ' Given ...\Tools2021Bridge.dll this yields ...\Tools2021AddIns.dll; if that exact,
        ' case-matching text is missing, the bridge path is kept.
        AddinsFileName = (AddinsFileName.Replace("2021Bridge.dll", "2021AddIns.dll"))
        Dim strEndPath As String
        Dim CR As New CommonRoutines
        strEndPath = CR.GetNetworkPathForDll("2021AddIns.dll")

        'Check to make sure DLL is current on SERVER. 
        'If so DLL GetFileUpdates() will copy them to the client
        FileRoutines.GetFileUpdates(AddinsFileName, strEndPath)

        'Set up assemblies
        Dim BridgeAssembly As System.Reflection.Assembly
        Dim ObjAddins As Object

        BridgeAssembly = System.Reflection.Assembly.LoadFrom(AddinsFileName)
        ' AppName must match a full type name exactly, or CreateInstance returns Nothing and
        ' GetType below throws.
        ObjAddins = BridgeAssembly.CreateInstance(AppName)

        Dim intSuccess As Autodesk.Revit.UI.Result

        ' The argument array stays in a variable so the ByRef message the add-in writes can be
        ' read back after the call.
        Dim args As Object() = New Object() {revit, message, elements}
        intSuccess = ObjAddins.GetType().InvokeMember("Execute", _
                                                      System.Reflection.BindingFlags.InvokeMethod, _
                                                      Nothing, _
                                                      ObjAddins, _
                                                      args)
        ' Slot 1 has been overwritten by reflection with the add-in's message, which is copied
        ' back to Revit here.
        message = CStr(args(1))

        Return intSuccess

    End Function
End Class
