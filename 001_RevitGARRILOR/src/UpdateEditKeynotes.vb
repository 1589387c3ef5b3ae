' Forwards a Revit command to a class in a sibling assembly. It derives that file's path from its
' own location, lets GetFileUpdates refresh the file, loads it with LoadFrom, then calls the
' class's Execute by reflection and hands back its message and Result.
Imports System.Reflection
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

<Transaction(TransactionMode.Manual)>
<Journaling(JournalingMode.NoCommandData)>
<Regeneration(RegenerationOption.Manual)>
Public Class UpdateEditKeynotes
    Implements IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        ' A value of 3 ends the command before anything is loaded, returning the default Result
        ' value.
        If GetInquiry() = 3 Then Exit Function
        Dim ClassName$ = "Revit.GARRILOR.EditKeynotes"
        Dim strNetworkPath As String
        Dim LocalPathAddIns$ = GetType(UpdateEditKeynotes).Assembly.Location
        ''must keep file lowercase

        LocalPathAddIns = LocalPathAddIns.Replace("2021Bridge.dll", "2021AddIns.dll")

        Dim cF As New CommonRoutines
        strNetworkPath = cF.GetNetworkPathForDll("2021AddIns.dll")
        GetFileUpdates(LocalPathAddIns$, strNetworkPath$)
        Dim C As Assembly
        C = Assembly.LoadFrom(LocalPathAddIns)
        Dim o = C.CreateInstance(ClassName)
        Dim pComm = o.GetType() 'the class is the hidden type they want and i'm getting around trans scoping
        Dim args As Object() = New Object() {revit, message, elements}
        Dim c1 = pComm.InvokeMember("Execute", System.Reflection.BindingFlags.InvokeMethod, Nothing, o, args)
        ' InvokeMember writes ByRef results back into args, so slot 1 now holds the message that
        ' the loaded command set.
        message = CStr(args(1))
        Return CType(c1, Result)
    End Function
End Class
