Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.Attributes

<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.NoCommandData)> _
Public Class UpdateEditKeynotes
    Implements IExternalCommand
    ''' <summary>
    ''' Bridges to Revit.GARRILOR.EditKeynotes in 2023AddIns.dll with the same inquiry, update, load
    ''' and invoke order as the commands in CommonRoutines.vb.
    ''' </summary>
    Function Execute(ByVal revit As ExternalCommandData,
        ByRef message As String,
        ByVal elements As ElementSet) As _
        Result Implements IExternalCommand.Execute
        Dim iResults As Integer

        ' On Abort nothing runs and Execute keeps its default Result.
        iResults = FileRoutines.GetInquiry()
        If iResults = MsgBoxResult.Abort Then
        Else
            Dim className As String = "Revit.GARRILOR.EditKeynotes"
            ' Only a location ending in 2023Bridge.dll, matching case, is rewritten; otherwise the
            ' bridge's own path is loaded.
            Dim passedPath As String = GetType(UpdateEditKeynotes).Assembly.Location.Replace("2023Bridge.dll", "2023AddIns.dll")
            Dim networkPath As String = New CommonRoutines().GetNetworkPathForDll("2023AddIns.dll")
            FileRoutines.GetFileUpdates(passedPath, networkPath)

            Dim myDll As System.Reflection.Assembly
            myDll = System.Reflection.Assembly.LoadFrom(passedPath)
            Dim [myClass] = myDll.CreateInstance(className)
            Dim args As Object() = {revit, message, elements}
            Execute = [myClass].GetType().InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, [myClass], args)
            ' Reflection wrote the target's ByRef message into args(1), so it is copied from
            ' there.
            message = CStr(args(1))
        End If

    End Function

End Class
