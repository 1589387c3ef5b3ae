Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports System.Reflection

<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.NoCommandData)>
Public Class UpdatePowerSuite
    'pls note most common events are in instructions
    Implements IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute

        ' A GetInquiry value of 3 stops here, before any file is refreshed or loaded.
        If GetInquiry() = 3 Then Exit Function
        '' the class is the hidden type they want and i'm getting around trans scoping
        '' adding TransactionMode.Manual above allows me to create another one!!!!!!!!!!! woot

        Dim ClassName$ = "Revit.GARRILOR.PowerSuite"

        '' For AddIn:
        Dim MyPathName$ = GetType(UpdatePowerSuite).Assembly.Location
        ''must keep file lowercase
        Dim strNetworkPath As String
        ' String.Replace matches case exactly; on no match the path is left unchanged.
        MyPathName = MyPathName.Replace("2021Bridge.dll", "2021AddIns.dll")
        Dim cF As New CommonRoutines
        strNetworkPath = cF.GetNetworkPathForDll("2021AddIns.dll")

        ' Refresh before LoadFrom: once loaded, the file stays locked and the same copy is reused.
        GetFileUpdates(MyPathName$, strNetworkPath$)

        Dim C As Assembly
        C = Assembly.LoadFrom(MyPathName)
        ' Yields Nothing if the library lacks this class, and GetType below would then throw.
        Dim o = C.CreateInstance(ClassName)

        Dim pComm = o.GetType() 'the class is the hidden type they want and i'm getting around trans scoping
        Dim args As Object() = New Object() {revit, message, elements}
        Dim c1 = pComm.InvokeMember("Execute", System.Reflection.BindingFlags.InvokeMethod, Nothing, o, args)
        message = CStr(args(1))
        Return CType(c1, Result)

    End Function

End Class
