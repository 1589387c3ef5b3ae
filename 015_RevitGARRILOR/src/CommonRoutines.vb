Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.Attributes

''' <summary>
''' Bridges Revit ribbon commands to implementations kept in separate assemblies in the same folder
''' as this one. Each command class first asks FileRoutines.GetInquiry. Unless that returns Abort,
''' it derives a sibling DLL path from this assembly's own location and gets a source path from
''' CommonRoutines.GetNetworkPathForDll. It hands both to FileRoutines.GetFileUpdates so the local
''' copy can be refreshed, and only then loads the DLL by reflection, creates the named class and
''' calls its Execute with the same arguments. The ByRef message is read back from the argument
''' array afterwards. Commands share no state, and each run builds a fresh CommonRoutines and loads
''' by path.
''' </summary>
Public Class CommonRoutines

    ''' <summary>
    ''' Returns an empty string for any DLL name; every command here passes that result to
    ''' GetFileUpdates as the source to copy from.
    ''' </summary>
    Public Function GetNetworkPathForDll(ByVal myDllName As String) As String
        GetNetworkPathForDll = ""
    End Function

    ''' <summary>
    ''' Shows a message box, then returns True whatever ParameterName holds.
    ''' </summary>
    Public Function CheckVersionUpdate(ByVal ParameterName As String) As Boolean
        Dim retVal As Boolean

        MsgBox("Entering check version.")

        retVal = True
        Return retVal
    End Function


End Class

''' <summary>
''' With manual transaction mode Revit opens no transaction for the command, so any model change
''' must happen in transactions the loaded target opens itself; NoCommandData keeps the command's
''' data out of the journal.
''' </summary>
<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.NoCommandData)> _
Public Class UpdateOpenProjectFolder
    Implements IExternalCommand
    ''' <summary>
    ''' Does no Revit work itself and forwards all three arguments to
    ''' Revit.GARRILOR.OpenProjectFolder in 2023AddIns.dll.
    ''' </summary>
    Function Execute(ByVal revit As ExternalCommandData,
        ByRef message As String,
        ByVal elements As ElementSet) As _
        Autodesk.Revit.UI.Result Implements IExternalCommand.Execute
        Dim iResults As Integer

        ' Only an exact Abort stops the command; any other returned value goes on to update, load
        ' and run. On Abort, Execute is never assigned, so the default Result value is returned
        ' and message is unchanged.
        iResults = FileRoutines.GetInquiry()
        If iResults = MsgBoxResult.Abort Then
        Else
            ' Must name a public type with a parameterless constructor in the loaded assembly;
            ' otherwise CreateInstance returns Nothing and the GetType call below throws.
            Dim className As String = "Revit.GARRILOR.OpenProjectFolder"
            ' Maps folder\2023Bridge.dll to folder\2023AddIns.dll, so the target must sit beside
            ' the bridge. String.Replace is case-sensitive, so a bridge file named any other way
            ' leaves the path unchanged and it points at the bridge itself.
            Dim passedPath As String = GetType(UpdateOpenProjectFolder).Assembly.Location.Replace("2023Bridge.dll", "2023AddIns.dll")
            Dim networkPath As String = New CommonRoutines().GetNetworkPathForDll("2023AddIns.dll")
            ' Runs before LoadFrom so a refreshed file is already in place when the assembly is
            ' read.
            FileRoutines.GetFileUpdates(passedPath, networkPath)

            Dim myDll As System.Reflection.Assembly
            ' Within one process, loading a path that is already loaded returns the same assembly,
            ' so a file replaced after the first load takes effect only after Revit restarts.
            myDll = System.Reflection.Assembly.LoadFrom(passedPath)
            ' Bracketed because MyClass is a Visual Basic keyword; with no As clause it is a
            ' late-bound Object.
            Dim [myClass] = myDll.CreateInstance(className)
            ' Positional order must match the target's Execute signature: command data, message,
            ' elements.
            Dim args As Object() = {revit, message, elements}
            ' Binds to the public instance Execute at run time; the Object it returns is converted
            ' to Result on assignment, and exceptions thrown by the target arrive wrapped in
            ' TargetInvocationException.
            Execute = [myClass].GetType().InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, [myClass], args)
            ' Because the target's message parameter is ByRef, reflection writes its new value
            ' into args(1), not into the local; copying it out passes the target's message back to
            ' Revit.
            message = CStr(args(1))
        End If

    End Function

End Class

<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.NoCommandData)> _
Public Class UpdateRefreshKeynoteDB
    Implements IExternalCommand
    ''' <summary>
    ''' Same bridge sequence, targeting Revit.GARRILOR.RefreshKeynoteDB in 2023AddIns.dll.
    ''' </summary>
    Function Execute(ByVal revit As ExternalCommandData,
        ByRef message As String,
        ByVal elements As ElementSet) As _
        Autodesk.Revit.UI.Result Implements IExternalCommand.Execute
        Dim iResults As Integer

        iResults = FileRoutines.GetInquiry()
        If iResults = MsgBoxResult.Abort Then
        Else
            Dim className As String = "Revit.GARRILOR.RefreshKeynoteDB"
            Dim passedPath As String = GetType(UpdateRefreshKeynoteDB).Assembly.Location.Replace("2023Bridge.dll", "2023AddIns.dll")
            Dim networkPath As String = New CommonRoutines().GetNetworkPathForDll("2023AddIns.dll")
            FileRoutines.GetFileUpdates(passedPath, networkPath)

            Dim myDll As System.Reflection.Assembly
            myDll = System.Reflection.Assembly.LoadFrom(passedPath)
            Dim [myClass] = myDll.CreateInstance(className)
            Dim args As Object() = {revit, message, elements}
            Execute = [myClass].GetType().InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, [myClass], args)
            message = CStr(args(1))
        End If

    End Function

End Class

Public Class UpdateRFAutomation

    ''' <summary>
    ''' Not an IExternalCommand: it takes a UIApplication and returns Object, passing the
    ''' application as the target's only argument. On Abort no Return runs, so the caller gets
    ''' Nothing.
    ''' </summary>
    Function Execute(ByVal ReceivedApp As Autodesk.Revit.UI.UIApplication) As Object
        Dim iResults As Integer

        iResults = FileRoutines.GetInquiry()
        If iResults = MsgBoxResult.Abort Then
        Else
            Dim className As String = "Revit.GARRILOR.RFAutomation"
            ' Unlike most bridges here, the target is 2023ParameterXfmr.dll in the same folder.
            Dim passedPath As String = GetType(UpdateRFAutomation).Assembly.Location.Replace("2023Bridge.dll", "2023ParameterXfmr.dll")
            Dim networkPath As String = New CommonRoutines().GetNetworkPathForDll("2023ParameterXfmr.dll")
            FileRoutines.GetFileUpdates(passedPath, networkPath)

            Dim myDll As System.Reflection.Assembly
            myDll = System.Reflection.Assembly.LoadFrom(passedPath)
            Dim [myClass] = myDll.CreateInstance(className)
            ' The late-bound result is converted to Result before being returned as Object; a
            ' return value the conversion cannot handle throws InvalidCastException.
            Return CType([myClass].GetType().InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, [myClass], {ReceivedApp}), Autodesk.Revit.UI.Result)
        End If

    End Function

End Class

<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.NoCommandData)> _
Public Class UpdateRunRFAutomator
    Implements IExternalCommand
    ''' <summary>
    ''' Forwards to Revit.GARRILOR.RunRFAutomator, also in 2023ParameterXfmr.dll, with the full
    ''' command arguments.
    ''' </summary>
    Function Execute(ByVal revit As ExternalCommandData,
        ByRef message As String,
        ByVal elements As ElementSet) As _
        Autodesk.Revit.UI.Result Implements IExternalCommand.Execute
        Dim iResults As Integer

        iResults = FileRoutines.GetInquiry()
        If iResults = MsgBoxResult.Abort Then
        Else
            Dim className As String = "Revit.GARRILOR.RunRFAutomator"
            Dim passedPath As String = GetType(UpdateRunRFAutomator).Assembly.Location.Replace("2023Bridge.dll", "2023ParameterXfmr.dll")
            Dim networkPath As String = New CommonRoutines().GetNetworkPathForDll("2023ParameterXfmr.dll")
            FileRoutines.GetFileUpdates(passedPath, networkPath)

            Dim myDll As System.Reflection.Assembly
            myDll = System.Reflection.Assembly.LoadFrom(passedPath)
            Dim [myClass] = myDll.CreateInstance(className)
            Dim args As Object() = {revit, message, elements}
            Execute = [myClass].GetType().InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, [myClass], args)
            message = CStr(args(1))
        End If

    End Function

End Class

<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.NoCommandData)> _
Public Class UpdateCSRunner
    Implements IExternalCommand
    Function Execute(ByVal revit As ExternalCommandData,
        ByRef message As String,
        ByVal elements As ElementSet) As _
        Autodesk.Revit.UI.Result Implements IExternalCommand.Execute
        Dim iResults As Integer

        iResults = FileRoutines.GetInquiry()
        If iResults = MsgBoxResult.Abort Then
        Else
            Dim className As String = "Revit.GARRILOR.CSRunner"
            Dim passedPath As String = GetType(UpdateCSRunner).Assembly.Location.Replace("2023Bridge.dll", "2023AddIns.dll")
            Dim networkPath As String = New CommonRoutines().GetNetworkPathForDll("2023AddIns.dll")
            FileRoutines.GetFileUpdates(passedPath, networkPath)

            Dim myDll As System.Reflection.Assembly
            myDll = System.Reflection.Assembly.LoadFrom(passedPath)
            Dim [myClass] = myDll.CreateInstance(className)
            Dim args As Object() = {revit, message, elements}
            Execute = [myClass].GetType().InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, [myClass], args)
            message = CStr(args(1))
        End If

    End Function

End Class

<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.NoCommandData)> _
Public Class UpdatePowerSuite
    Implements IExternalCommand
    ''' <summary>
    ''' The target receives the same ExternalCommandData, so it works on the document that was
    ''' active when the button was pressed.
    ''' </summary>
    Function Execute(ByVal revit As ExternalCommandData,
        ByRef message As String,
        ByVal elements As ElementSet) As _
        Autodesk.Revit.UI.Result Implements IExternalCommand.Execute
        Dim iResults As Integer

        iResults = FileRoutines.GetInquiry()
        If iResults = MsgBoxResult.Abort Then
        Else
            Dim className As String = "Revit.GARRILOR.PowerSuite"
            Dim passedPath As String = GetType(UpdatePowerSuite).Assembly.Location.Replace("2023Bridge.dll", "2023AddIns.dll")
            Dim networkPath As String = New CommonRoutines().GetNetworkPathForDll("2023AddIns.dll")
            FileRoutines.GetFileUpdates(passedPath, networkPath)

            Dim myDll As System.Reflection.Assembly
            myDll = System.Reflection.Assembly.LoadFrom(passedPath)
            Dim [myClass] = myDll.CreateInstance(className)
            Dim args As Object() = {revit, message, elements}
            Execute = [myClass].GetType().InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, [myClass], args)
            message = CStr(args(1))
        End If

    End Function

End Class

<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.NoCommandData)> _
Public Class UpdateRetrieveDBChanges
    Implements IExternalCommand
    Function Execute(ByVal revit As ExternalCommandData,
        ByRef message As String,
        ByVal elements As ElementSet) As _
        Autodesk.Revit.UI.Result Implements IExternalCommand.Execute
        Dim iResults As Integer

        iResults = FileRoutines.GetInquiry()
        If iResults = MsgBoxResult.Abort Then
        Else

            ' To point this command at another class, this string and the two DLL names below
            ' change; the rest of the sequence is shared.
            Dim className As String = "Revit.GARRILOR.RetrieveDBChanges"
            Dim passedPath As String = GetType(UpdateRetrieveDBChanges).Assembly.Location.Replace("2023Bridge.dll", "2023AddIns.dll")
            Dim networkPath As String = New CommonRoutines().GetNetworkPathForDll("2023AddIns.dll")
            FileRoutines.GetFileUpdates(passedPath, networkPath)

            Dim myDll As System.Reflection.Assembly
            myDll = System.Reflection.Assembly.LoadFrom(passedPath)
            Dim [myClass] = myDll.CreateInstance(className)
            Dim args As Object() = {revit, message, elements}
            Execute = [myClass].GetType().InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, [myClass], args)
            message = CStr(args(1))
        End If

    End Function

End Class

<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.NoCommandData)> _
Public Class UpdateRemoveFromCkt
    Implements IExternalCommand
    Function Execute(ByVal revit As ExternalCommandData,
        ByRef message As String,
        ByVal elements As ElementSet) As _
        Autodesk.Revit.UI.Result Implements IExternalCommand.Execute
        Dim iResults As Integer

        iResults = FileRoutines.GetInquiry()
        If iResults = MsgBoxResult.Abort Then
        Else
            Dim className As String = "Revit.GARRILOR.RemoveFromCkt"
            Dim passedPath As String = GetType(UpdateRemoveFromCkt).Assembly.Location.Replace("2023Bridge.dll", "2023AddIns.dll")
            Dim networkPath As String = New CommonRoutines().GetNetworkPathForDll("2023AddIns.dll")
            FileRoutines.GetFileUpdates(passedPath, networkPath)

            Dim myDll As System.Reflection.Assembly
            myDll = System.Reflection.Assembly.LoadFrom(passedPath)
            Dim [myClass] = myDll.CreateInstance(className)
            Dim args As Object() = {revit, message, elements}
            ' The target's Result becomes this command's Result, so Failed or Cancelled from the
            ' target is what Revit sees.
            Execute = [myClass].GetType().InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, [myClass], args)
            message = CStr(args(1))
        End If

    End Function

End Class

<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.NoCommandData)> _
Public Class UpdateMergeCkts
    Implements IExternalCommand
    Function Execute(ByVal revit As ExternalCommandData,
        ByRef message As String,
        ByVal elements As ElementSet) As _
        Autodesk.Revit.UI.Result Implements IExternalCommand.Execute
        Dim iResults As Integer

        iResults = FileRoutines.GetInquiry()
        If iResults = MsgBoxResult.Abort Then
        Else
            ' Most commands here load their target class from the same 2023AddIns.dll.
            Dim className As String = "Revit.GARRILOR.MergeCkts"
            Dim passedPath As String = GetType(UpdateMergeCkts).Assembly.Location.Replace("2023Bridge.dll", "2023AddIns.dll")
            Dim networkPath As String = New CommonRoutines().GetNetworkPathForDll("2023AddIns.dll")
            FileRoutines.GetFileUpdates(passedPath, networkPath)

            Dim myDll As System.Reflection.Assembly
            myDll = System.Reflection.Assembly.LoadFrom(passedPath)
            Dim [myClass] = myDll.CreateInstance(className)
            Dim args As Object() = {revit, message, elements}
            Execute = [myClass].GetType().InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, [myClass], args)
            message = CStr(args(1))
        End If

    End Function

End Class

<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.NoCommandData)> _
Public Class UpdateWorksetMerge
    Implements IExternalCommand
    Function Execute(ByVal revit As ExternalCommandData,
        ByRef message As String,
        ByVal elements As ElementSet) As _
        Autodesk.Revit.UI.Result Implements IExternalCommand.Execute
        Dim iResults As Integer

        iResults = FileRoutines.GetInquiry()
        If iResults = MsgBoxResult.Abort Then
        Else
            Dim className As String = "Revit.GARRILOR.WorksetMerge"
            Dim passedPath As String = GetType(UpdateWorksetMerge).Assembly.Location.Replace("2023Bridge.dll", "2023AddIns.dll")
            Dim networkPath As String = New CommonRoutines().GetNetworkPathForDll("2023AddIns.dll")
            ' The update step runs on every click, not once per session.
            FileRoutines.GetFileUpdates(passedPath, networkPath)

            Dim myDll As System.Reflection.Assembly
            myDll = System.Reflection.Assembly.LoadFrom(passedPath)
            Dim [myClass] = myDll.CreateInstance(className)
            Dim args As Object() = {revit, message, elements}
            Execute = [myClass].GetType().InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, [myClass], args)
            message = CStr(args(1))
        End If

    End Function

End Class

<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.NoCommandData)> _
Public Class UpdateSpaceAndZoneTools
    Implements IExternalCommand
    Function Execute(ByVal revit As ExternalCommandData,
        ByRef message As String,
        ByVal elements As ElementSet) As _
        Autodesk.Revit.UI.Result Implements IExternalCommand.Execute
        Dim iResults As Integer

        iResults = FileRoutines.GetInquiry()
        If iResults = MsgBoxResult.Abort Then
        Else
            Dim className As String = "Revit.GARRILOR.SpaceAndZoneTools"
            Dim passedPath As String = GetType(UpdateSpaceAndZoneTools).Assembly.Location.Replace("2023Bridge.dll", "2023AddIns.dll")
            Dim networkPath As String = New CommonRoutines().GetNetworkPathForDll("2023AddIns.dll")
            FileRoutines.GetFileUpdates(passedPath, networkPath)

            Dim myDll As System.Reflection.Assembly
            myDll = System.Reflection.Assembly.LoadFrom(passedPath)
            ' A new instance is created on every click, so the target keeps no instance state
            ' between runs.
            Dim [myClass] = myDll.CreateInstance(className)
            Dim args As Object() = {revit, message, elements}
            Execute = [myClass].GetType().InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, [myClass], args)
            message = CStr(args(1))
        End If

    End Function

End Class
