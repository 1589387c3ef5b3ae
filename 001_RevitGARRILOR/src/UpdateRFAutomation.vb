Imports System.Reflection
Imports Autodesk.Revit.UI

Public Class UpdateRFAutomation

    ''' <summary>
    ''' Not a Revit command: takes the UIApplication and hands back the target's result boxed as
    ''' Object.
    ''' </summary>
    Public Function Execute(ByVal ReceivedApp As UIApplication)    'args variable in 2017, current is commandData
        ' A GetInquiry value of 3 returns Nothing before anything is loaded.
        If GetInquiry() = 3 Then Exit Function

        Dim ClassName$ = "Revit.GARRILOR.RFAutomation"
        Dim strNetworkPath As String
        ' The replace below maps a name ending Bridge.dll, such as 2021Bridge.dll, to
        ' 2021ParameterXfmr.dll.
        Dim LocalPathAddIns$ = GetType(UpdateOpenProjectFolder).Assembly.Location
        ''must keep file lowercase

        LocalPathAddIns = LocalPathAddIns.Replace("Bridge.dll", "ParameterXfmr.dll")

        Dim cF As New CommonRoutines
        strNetworkPath = cF.GetNetworkPathForDll("2021ParameterXfmr.dll")
        GetFileUpdates(LocalPathAddIns$, strNetworkPath$)
        Dim C As Assembly
        C = Assembly.LoadFrom(LocalPathAddIns)
        Dim o = C.CreateInstance(ClassName)
        Dim pComm = o.GetType() 'the class is the hidden type they want and i'm getting around trans scoping
        Dim c1 = pComm.InvokeMember("Execute", System.Reflection.BindingFlags.InvokeMethod, Nothing, o, New Object() {ReceivedApp})

        Return CType(c1, Result)

    End Function
End Class
