' Hands a Revit command to Revit.GARRILOR.WorksetMerge, loaded at run time from 2021AddIns.dll in
' this assembly's folder after GetFileUpdates has had the chance to refresh it. Execute is reached
' through reflection, and its message and Result pass back to Revit.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports System.Reflection

<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.NoCommandData)>
Public Class UpdateWorksetMerge
    Implements IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute

        ' A 3 from GetInquiry stops the command before the update and load steps, returning the
        ' default Result value.
        If GetInquiry() = 3 Then Exit Function
        Dim ClassName$ = "Revit.GARRILOR.WorksetMerge"

        Dim MyPathName$ = GetType(UpdateWorksetMerge).Assembly.Location
        ''must keep file lowercase
        MyPathName = MyPathName.Replace("2021Bridge.dll", "2021AddIns.dll")
        Dim strNetworkPath As String
        Dim cF As New CommonRoutines
        strNetworkPath = cF.GetNetworkPathForDll("2021AddIns.dll")

        ' Must come before LoadFrom so the loaded file is the one GetFileUpdates has just handled.
        GetFileUpdates(MyPathName$, strNetworkPath$)

        Dim C As Assembly
        C = Assembly.LoadFrom(MyPathName)
        Dim o = C.CreateInstance(ClassName)
        Dim pComm = o.GetType() 'the class is the hidden type they want and i'm getting around trans scoping
        Dim args = New Object() {revit, message, elements}
        Dim c1 = pComm.InvokeMember("Execute", System.Reflection.BindingFlags.InvokeMethod, Nothing, o, args)
        ' args(1) holds the message as the callee left it, since InvokeMember copies ByRef values
        ' back into the array.
        message = CType(args(1), String)
        Return CType(c1, Result)

    End Function

End Class
