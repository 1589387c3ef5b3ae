Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

''' <summary>
''' This class implements no Revit command interface: its Execute takes a UIApplication from its
''' caller and forwards that single object to the FamilyParamScheduler2 class in the 2025 add-ins
''' assembly.
''' </summary>
<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual)> _
<Journaling(JournalingMode.NoCommandData)> _
Public Class UpdateFamilyParamScheduler2
    'Entry Point
    Public Function Execute(ByVal revitApp As UIApplication) As Result
        ' Get Notimod Inquiry
        Dim NotimodNumber As Integer = FileRoutines.GetInquiry()

        'not Notimod
        If NotimodNumber = 3 Then
            ' Returning without a value gives Result 0, Result.Succeeded.
            Exit Function
        End If

        'Set assembly data
        Const AppName As String = "Revit.GARRILOR.FamilyParamScheduler2"
        Dim BridgeFileName As String = GetType(UpdateFamilyParamScheduler2).Assembly.Location()
        Dim AddinsFileName As String = BridgeFileName
        ' Here the swap is "2025Bridge.dll" to "2025AddIns.dll", matched exactly and
        ' case-sensitively; a location without that text is left as is.
        AddinsFileName = (AddinsFileName.Replace("2025Bridge.dll", "2025AddIns.dll"))
        Dim strEndPath As String
        Dim CR As New CommonRoutines
        strEndPath = CR.GetNetworkPathForDll("2025AddIns.dll")

        'Check to make sure DLL is current on SERVER. 
        'If so DLL GetFileUpdates() will copy them to the client
        FileRoutines.GetFileUpdates(AddinsFileName, strEndPath)

        'Set up assemblies
        Dim BridgeAssembly As System.Reflection.Assembly
        Dim ObjAddins As Object

        BridgeAssembly = System.Reflection.Assembly.LoadFrom(AddinsFileName)
        ' AppName must be the exact full type name, or CreateInstance returns Nothing and the call
        ' below fails.
        ObjAddins = BridgeAssembly.CreateInstance(AppName)

        Dim intSuccess As Autodesk.Revit.UI.Result

        ' The target's Execute must accept a single argument, since revitApp is the only element
        ' passed; there is no message to copy back.
        intSuccess = ObjAddins.GetType().InvokeMember("Execute", _
                                                      System.Reflection.BindingFlags.InvokeMethod, _
                                                      Nothing, _
                                                      ObjAddins, _
                                                      New Object() {revitApp})

        ' The Object returned by reflection is converted to Result; exceptions from the add-in
        ' surface here wrapped in a TargetInvocationException.
        Return intSuccess

    End Function
End Class
