Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Events
#Region "Commands"

''' <summary>
''' Every command class here has the same three attributes. Manual transaction mode means Revit
''' opens no transaction around Execute, so any model change depends on the invoked command starting
''' its own. Regeneration is manual, and journaling goes through the command data. The class keeps
''' no state; its only work is forwarding to a type in a sibling assembly.
''' </summary>
<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.UsingCommandData)>
Public Class UpdateModelExport
    Implements IExternalCommand

    ''' <summary>
    ''' Forwards the call to the type named in ClassName inside the sibling assembly. The steps run
    ''' in a fixed order: gate check, local path, network update, load, instantiate, invoke. The
    ''' caller's message argument is never written here, because a fixed string is passed in its
    ''' place.
    ''' </summary>
    Public Function Execute(revit As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        ' GetInquiry runs before anything is loaded, and its result only decides whether the
        ' command continues.
        Dim Rflinecounter As Integer = FileRoutines.GetInquiry()
        ' A result of 3 stops the command before any file is touched or loaded. Exit Function then
        ' returns the default of Result, which is the enum value zero.
        If Rflinecounter = 3 Then
            Exit Function
        End If
        ' CreateInstance looks up this full type name, namespace included, in the loaded assembly.
        ' It must match exactly, or no instance is made.
        Dim ClassName As String = "Revit.GARRILOR.ModelExport"
        ' The sibling assembly is expected in the same folder as this one, so its path is made by
        ' renaming this assembly's own file. For example, a path ending "\2025Bridge.dll" becomes
        ' one ending "\2025AddIns.dll". String.Replace is case-sensitive, so a path that does not
        ' contain exactly "2025Bridge.dll" is left unchanged, and this assembly itself is then
        ' what gets loaded below.
        Dim Path2025 As String = GetType(UpdateModelExport).Assembly.Location.Replace("2025Bridge.dll", "2025AddIns.dll")
        Dim NetworkPathName As String
        Dim commonRoutines As New CommonRoutines()
        ' The network location is looked up by the same file name used to build the local path, so
        ' the two literals must be changed together.
        NetworkPathName = commonRoutines.GetNetworkPathForDll("2025AddIns.dll")
        ' This runs before LoadFrom, so whatever it does to the local file is finished before the
        ' file is read into the process.
        FileRoutines.GetFileUpdates(Path2025, NetworkPathName)
        ' A missing or unreadable file at the derived path throws here, and the exception leaves
        ' Execute.
        Dim assembly As Reflection.Assembly = Reflection.Assembly.LoadFrom(Path2025)
        ' CreateInstance uses the type's public parameterless constructor. If no type of that name
        ' exists it returns Nothing, and the GetType call on the next line then throws.
        Dim iExternalCommandObject = assembly.CreateInstance(ClassName)
        ' Execute is found by name through reflection, so this assembly needs no compile-time
        ' reference to the target type. The literal "RFProjects" fills the message slot, so the
        ' target reads it as its message. Anything the target writes back lands in the discarded
        ' array, not in the caller's message. The Object result is converted to Result on return.
        Return iExternalCommandObject.GetType().InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, iExternalCommandObject, New Object() {revit, "RFProjects", elements})
    End Function
End Class
'*************************************************************************************************************************************************
<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.UsingCommandData)>
Public Class UpdateElementTag
    Implements IExternalCommand

    ''' <summary>
    ''' Same flow as UpdateModelExport.Execute, differing only in the target type name. "RFProjects"
    ''' again goes in the message slot, and the caller's message stays as it was.
    ''' </summary>
    Public Function Execute(revit As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim Rflinecounter As Integer = FileRoutines.GetInquiry()
        ' As before, a result of 3 ends the command with Result's default value and loads nothing.
        If Rflinecounter = 3 Then
            Exit Function
        End If
        ' Type looked up in the sibling assembly; a misspelling surfaces only at run time, as a
        ' null instance.
        Dim ClassName As String = "Revit.GARRILOR.ElementTag"
        ' The path is built from this class's own assembly location, so it points beside the
        ' running bridge file.
        Dim Path2025 As String = GetType(UpdateElementTag).Assembly.Location.Replace("2025Bridge.dll", "2025AddIns.dll")
        Dim NetworkPathName As String
        Dim commonRoutines As New CommonRoutines()
        NetworkPathName = commonRoutines.GetNetworkPathForDll("2025AddIns.dll")
        FileRoutines.GetFileUpdates(Path2025, NetworkPathName)
        Dim assembly As Reflection.Assembly = Reflection.Assembly.LoadFrom(Path2025)
        Dim iExternalCommandObject = assembly.CreateInstance(ClassName)
        ' The target's return value passes straight through as this command's result.
        Return iExternalCommandObject.GetType().InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, iExternalCommandObject, New Object() {revit, "RFProjects", elements})
    End Function
End Class
'*************************************************************************************************************************************************
<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.UsingCommandData)>
Public Class UpdateFreeMove
    Implements IExternalCommand

    ''' <summary>
    ''' This version relays the message argument both ways: the caller's message goes in, and
    ''' whatever the target leaves in it comes back. That requires keeping the argument array in a
    ''' variable, because reflection writes ByRef results back into the array rather than into the
    ''' original variable.
    ''' </summary>
    Public Function Execute(revit As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        ' The gate check comes first here too, so a result of 3 skips both the file update and the
        ' load.
        Dim Rflinecounter As Integer = FileRoutines.GetInquiry()
        If Rflinecounter = 3 Then
            Exit Function
        End If
        ' The type must have a public Execute method taking three arguments in the order built
        ' below.
        Dim ClassName As String = "Revit.GARRILOR.FreeMove"
        Dim Path2025 As String = GetType(UpdateFreeMove).Assembly.Location.Replace("2025Bridge.dll", "2025AddIns.dll")
        Dim NetworkPathName As String
        Dim commonRoutines As New CommonRoutines()
        NetworkPathName = commonRoutines.GetNetworkPathForDll("2025AddIns.dll")
        ' The local path and the network path use the same file name, so the update step works on
        ' exactly the file that is then loaded.
        FileRoutines.GetFileUpdates(Path2025, NetworkPathName)
        Dim assembly As Reflection.Assembly = Reflection.Assembly.LoadFrom(Path2025)
        Dim iExternalCommandObject = assembly.CreateInstance(ClassName)
        ' The slot order matches the Execute signature: command data, message, element set. Index
        ' 1 is the message, which is read back after the call.
        Dim invokeArgs As Object() = New Object() {revit, message, elements}
        ' For ByRef parameters, InvokeMember updates invokeArgs in place, so after this call
        ' invokeArgs(1) holds the target's final message.
        Dim commandResult As Object = iExternalCommandObject.GetType().InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, iExternalCommandObject, invokeArgs)
        ' Copied back so the message the target set reaches Revit through this command's own ByRef
        ' parameter.
        message = CStr(invokeArgs(1))
        ' The boxed value returned by the target is unboxed to Result, the type Revit expects from
        ' Execute.
        Return CType(commandResult, Result)
    End Function
End Class
'*************************************************************************************************************************************************
<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.UsingCommandData)>
Public Class UpdateCircuitTagForSchedule
    Implements IExternalCommand

    ''' <summary>
    ''' Same relaying flow as UpdateFreeMove.Execute, aimed at a different target type.
    ''' </summary>
    Public Function Execute(revit As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim Rflinecounter As Integer = FileRoutines.GetInquiry()
        If Rflinecounter = 3 Then
            Exit Function
        End If
        ' This is the only line that sets which target runs; the remaining lines of this method
        ' match the other relaying commands.
        Dim ClassName As String = "Revit.GARRILOR.CircuitTagForSchedule"
        Dim Path2025 As String = GetType(UpdateCircuitTagForSchedule).Assembly.Location.Replace("2025Bridge.dll", "2025AddIns.dll")
        Dim NetworkPathName As String
        Dim commonRoutines As New CommonRoutines()
        NetworkPathName = commonRoutines.GetNetworkPathForDll("2025AddIns.dll")
        FileRoutines.GetFileUpdates(Path2025, NetworkPathName)
        Dim assembly As Reflection.Assembly = Reflection.Assembly.LoadFrom(Path2025)
        Dim iExternalCommandObject = assembly.CreateInstance(ClassName)
        ' The array is kept so the message slot can be read after the call.
        Dim invokeArgs As Object() = New Object() {revit, message, elements}
        Dim commandResult As Object = iExternalCommandObject.GetType().InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, iExternalCommandObject, invokeArgs)
        message = CStr(invokeArgs(1))
        ' Returns the target's own result, so success, failure or cancel in the target becomes
        ' this command's outcome.
        Return CType(commandResult, Result)
    End Function
End Class
'*************************************************************************************************************************************************
<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.UsingCommandData)>
Public Class UpdateRaytraceMoveToClosestWall
    Implements IExternalCommand

    ''' <summary>
    ''' Forwards to the RaytraceMoveToClosestWall type with the caller's message relayed both ways,
    ''' after the same gate and update steps.
    ''' </summary>
    Public Function Execute(revit As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim Rflinecounter As Integer = FileRoutines.GetInquiry()
        If Rflinecounter = 3 Then
            Exit Function
        End If
        ' The type name must match a class in the sibling assembly, or the instance on the line
        ' below is Nothing.
        Dim ClassName As String = "Revit.GARRILOR.RaytraceMoveToClosestWall"
        Dim Path2025 As String = GetType(UpdateRaytraceMoveToClosestWall).Assembly.Location.Replace("2025Bridge.dll", "2025AddIns.dll")
        Dim NetworkPathName As String
        Dim commonRoutines As New CommonRoutines()
        NetworkPathName = commonRoutines.GetNetworkPathForDll("2025AddIns.dll")
        FileRoutines.GetFileUpdates(Path2025, NetworkPathName)
        Dim assembly As Reflection.Assembly = Reflection.Assembly.LoadFrom(Path2025)
        Dim iExternalCommandObject = assembly.CreateInstance(ClassName)
        Dim invokeArgs As Object() = New Object() {revit, message, elements}
        ' The target's ByRef message ends up in invokeArgs(1), which the next line copies out.
        Dim commandResult As Object = iExternalCommandObject.GetType().InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, iExternalCommandObject, invokeArgs)
        message = CStr(invokeArgs(1))
        Return CType(commandResult, Result)
    End Function
End Class
'*************************************************************************************************************************************************
<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.UsingCommandData)>
Public Class UpdateRaytraceElementCreatorSub
    Implements IExternalCommand

    ''' <summary>
    ''' Forwards to RaytraceElementCreatorSub using the same gate, update, load and relay sequence
    ''' as the commands above.
    ''' </summary>
    Public Function Execute(revit As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim Rflinecounter As Integer = FileRoutines.GetInquiry()
        If Rflinecounter = 3 Then
            Exit Function
        End If
        ' Each command differs from its neighbours only in this name and in which type supplies
        ' the path.
        Dim ClassName As String = "Revit.GARRILOR.RaytraceElementCreatorSub"
        Dim Path2025 As String = GetType(UpdateRaytraceElementCreatorSub).Assembly.Location.Replace("2025Bridge.dll", "2025AddIns.dll")
        Dim NetworkPathName As String
        Dim commonRoutines As New CommonRoutines()
        NetworkPathName = commonRoutines.GetNetworkPathForDll("2025AddIns.dll")
        FileRoutines.GetFileUpdates(Path2025, NetworkPathName)
        Dim assembly As Reflection.Assembly = Reflection.Assembly.LoadFrom(Path2025)
        ' A fresh instance is created on every run, so no state carries over between runs through
        ' this object.
        Dim iExternalCommandObject = assembly.CreateInstance(ClassName)
        Dim invokeArgs As Object() = New Object() {revit, message, elements}
        Dim commandResult As Object = iExternalCommandObject.GetType().InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, iExternalCommandObject, invokeArgs)
        message = CStr(invokeArgs(1))
        Return CType(commandResult, Result)
    End Function
End Class
'*************************************************************************************************************************************************
<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.UsingCommandData)>
Public Class UpdateOpenSelectedLink
    Implements IExternalCommand

    ''' <summary>
    ''' Forwards to OpenSelectedLink and relays the message both ways.
    ''' </summary>
    Public Function Execute(revit As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim Rflinecounter As Integer = FileRoutines.GetInquiry()
        If Rflinecounter = 3 Then
            Exit Function
        End If
        Dim ClassName As String = "Revit.GARRILOR.OpenSelectedLink"
        ' From here on, the sibling file name is spelled "2025Addins.dll". Windows file names
        ' ignore case, so this is the same file on disk as the "2025AddIns.dll" used above, while
        ' the "2025Bridge.dll" search text still has to match exactly.
        Dim Path2025 As String = GetType(UpdateOpenSelectedLink).Assembly.Location.Replace("2025Bridge.dll", "2025Addins.dll")
        Dim NetworkPathName As String
        Dim commonRoutines As New CommonRoutines()
        ' This literal must stay in step with the one on the path line, since both name the file
        ' that is updated and loaded.
        NetworkPathName = commonRoutines.GetNetworkPathForDll("2025Addins.dll")
        FileRoutines.GetFileUpdates(Path2025, NetworkPathName)
        Dim assembly As Reflection.Assembly = Reflection.Assembly.LoadFrom(Path2025)
        Dim iExternalCommandObject = assembly.CreateInstance(ClassName)
        Dim invokeArgs As Object() = New Object() {revit, message, elements}
        Dim commandResult As Object = iExternalCommandObject.GetType().InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, iExternalCommandObject, invokeArgs)
        message = CStr(invokeArgs(1))
        Return CType(commandResult, Result)
    End Function
End Class
'*************************************************************************************************************************************************
'*************************************************************************************************************************************************
<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.UsingCommandData)>
Public Class UpdateReloadCADLink
    Implements IExternalCommand

    ''' <summary>
    ''' Forwards to ReloadCADLink after the gate check, with the message relayed in and out.
    ''' </summary>
    Public Function Execute(revit As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim Rflinecounter As Integer = FileRoutines.GetInquiry()
        If Rflinecounter = 3 Then
            Exit Function
        End If
        ' The full name includes the namespace; CreateInstance does not search by short name.
        Dim ClassName As String = "Revit.GARRILOR.ReloadCADLink"
        Dim Path2025 As String = GetType(UpdateReloadCADLink).Assembly.Location.Replace("2025Bridge.dll", "2025Addins.dll")
        Dim NetworkPathName As String
        Dim commonRoutines As New CommonRoutines()
        NetworkPathName = commonRoutines.GetNetworkPathForDll("2025Addins.dll")
        ' This must come before LoadFrom so that any refreshed file is what gets read.
        FileRoutines.GetFileUpdates(Path2025, NetworkPathName)
        Dim assembly As Reflection.Assembly = Reflection.Assembly.LoadFrom(Path2025)
        Dim iExternalCommandObject = assembly.CreateInstance(ClassName)
        Dim invokeArgs As Object() = New Object() {revit, message, elements}
        Dim commandResult As Object = iExternalCommandObject.GetType().InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, iExternalCommandObject, invokeArgs)
        message = CStr(invokeArgs(1))
        Return CType(commandResult, Result)
    End Function
End Class
'*************************************************************************************************************************************************
<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.UsingCommandData)>
Public Class UpdateOtherTool2
    Implements IExternalCommand

    ''' <summary>
    ''' Forwards to OtherTool2 in the sibling assembly, using the same relaying sequence.
    ''' </summary>
    Public Function Execute(revit As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim Rflinecounter As Integer = FileRoutines.GetInquiry()
        If Rflinecounter = 3 Then
            Exit Function
        End If
        ' Target type for this command. Two other commands below also use this class's type to
        ' find the assembly path.
        Dim ClassName As String = "Revit.GARRILOR.OtherTool2"
        Dim Path2025 As String = GetType(UpdateOtherTool2).Assembly.Location.Replace("2025Bridge.dll", "2025Addins.dll")
        Dim NetworkPathName As String
        Dim commonRoutines As New CommonRoutines()
        NetworkPathName = commonRoutines.GetNetworkPathForDll("2025Addins.dll")
        FileRoutines.GetFileUpdates(Path2025, NetworkPathName)
        Dim assembly As Reflection.Assembly = Reflection.Assembly.LoadFrom(Path2025)
        Dim iExternalCommandObject = assembly.CreateInstance(ClassName)
        Dim invokeArgs As Object() = New Object() {revit, message, elements}
        ' The call is late bound; an argument count or type mismatch with the target's Execute
        ' throws here rather than at build time.
        Dim commandResult As Object = iExternalCommandObject.GetType().InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, iExternalCommandObject, invokeArgs)
        message = CStr(invokeArgs(1))
        Return CType(commandResult, Result)
    End Function
End Class
'*************************************************************************************************************************************************
<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.UsingCommandData)>
Public Class UpdateSetRevitIniValues
    Implements IExternalCommand

    ''' <summary>
    ''' Forwards to SetRevitIniValues, returning the target's result and message to Revit.
    ''' </summary>
    Public Function Execute(revit As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim Rflinecounter As Integer = FileRoutines.GetInquiry()
        If Rflinecounter = 3 Then
            Exit Function
        End If
        ' Type created in the sibling assembly by name.
        Dim ClassName As String = "Revit.GARRILOR.SetRevitIniValues"
        Dim Path2025 As String = GetType(UpdateSetRevitIniValues).Assembly.Location.Replace("2025Bridge.dll", "2025Addins.dll")
        Dim NetworkPathName As String
        Dim commonRoutines As New CommonRoutines()
        NetworkPathName = commonRoutines.GetNetworkPathForDll("2025Addins.dll")
        FileRoutines.GetFileUpdates(Path2025, NetworkPathName)
        Dim assembly As Reflection.Assembly = Reflection.Assembly.LoadFrom(Path2025)
        Dim iExternalCommandObject = assembly.CreateInstance(ClassName)
        Dim invokeArgs As Object() = New Object() {revit, message, elements}
        ' After the call, invokeArgs(1) holds whatever the target assigned to its message
        ' parameter.
        Dim commandResult As Object = iExternalCommandObject.GetType().InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, iExternalCommandObject, invokeArgs)
        message = CStr(invokeArgs(1))
        Return CType(commandResult, Result)
    End Function
End Class
'*************************************************************************************************************************************************
<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.UsingCommandData)>
Public Class UpdateCreateViewsAndSheets
    Implements IExternalCommand

    ''' <summary>
    ''' Forwards to CreateViewsAndSheets and passes the fixed string "DLRUD" in the message slot
    ''' instead of the caller's message, so nothing is relayed back.
    ''' </summary>
    Public Function Execute(revit As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim Rflinecounter As Integer = FileRoutines.GetInquiry()
        If Rflinecounter = 3 Then
            Exit Function
        End If
        Dim ClassName As String = "Revit.GARRILOR.CreateViewsAndSheets"
        ' The path comes from UpdateOtherTool2's assembly location. Both classes are declared in
        ' this one assembly, so the result is the same as using this class's own type.
        Dim Path2025 As String = GetType(UpdateOtherTool2).Assembly.Location.Replace("2025Bridge.dll", "2025Addins.dll")
        Dim NetworkPathName As String
        Dim commonRoutines As New CommonRoutines()
        NetworkPathName = commonRoutines.GetNetworkPathForDll("2025Addins.dll")
        FileRoutines.GetFileUpdates(Path2025, NetworkPathName)
        Dim assembly As Reflection.Assembly = Reflection.Assembly.LoadFrom(Path2025)
        Dim iExternalCommandObject = assembly.CreateInstance(ClassName)
        ' The target receives "DLRUD" as its message argument. Any message it writes back goes
        ' into the discarded array.
        Return iExternalCommandObject.GetType().InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, iExternalCommandObject, New Object() {revit, "DLRUD", elements})
    End Function
End Class
'*************************************************************************************************************************************************
<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.UsingCommandData)>
Public Class UpdateDXL
    Implements IExternalCommand

    ''' <summary>
    ''' Forwards to DXL with the fixed "DLRUD" string in the message slot, after the usual gate and
    ''' update steps.
    ''' </summary>
    Public Function Execute(revit As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim Rflinecounter As Integer = FileRoutines.GetInquiry()
        If Rflinecounter = 3 Then
            Exit Function
        End If
        ' Target type name in the sibling assembly.
        Dim ClassName As String = "Revit.GARRILOR.DXL"
        Dim Path2025 As String = GetType(UpdateDXL).Assembly.Location.Replace("2025Bridge.dll", "2025Addins.dll")
        Dim NetworkPathName As String
        Dim commonRoutines As New CommonRoutines()
        NetworkPathName = commonRoutines.GetNetworkPathForDll("2025Addins.dll")
        FileRoutines.GetFileUpdates(Path2025, NetworkPathName)
        Dim assembly As Reflection.Assembly = Reflection.Assembly.LoadFrom(Path2025)
        Dim iExternalCommandObject = assembly.CreateInstance(ClassName)
        ' The caller's message is left as it was, and the target's return value becomes the
        ' result.
        Return iExternalCommandObject.GetType().InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, iExternalCommandObject, New Object() {revit, "DLRUD", elements})
    End Function
End Class
'*************************************************************************************************************************************************
<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.UsingCommandData)>
Public Class UpdatePLinker
    Implements IExternalCommand

    ''' <summary>
    ''' Unlike the other commands, a GetInquiry result of 3 does not end this one. The update, load
    ''' and instantiation always run, and the result only chooses which string the target receives
    ''' in its message slot.
    ''' </summary>
    Public Function Execute(revit As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        ' This value is read before the update and load but is used only after the instance
        ' exists.
        Dim Rflinecounter As Integer = FileRoutines.GetInquiry()
        Dim ClassName As String = "Revit.GARRILOR.PLinker"
        Dim Path2025 As String = GetType(UpdatePLinker).Assembly.Location.Replace("2025Bridge.dll", "2025Addins.dll")
        Dim NetworkPathName As String
        Dim commonRoutines As New CommonRoutines()
        NetworkPathName = commonRoutines.GetNetworkPathForDll("2025Addins.dll")
        ' This runs on every call, including when the inquiry result is 3.
        FileRoutines.GetFileUpdates(Path2025, NetworkPathName)
        Dim assembly As Reflection.Assembly = Reflection.Assembly.LoadFrom(Path2025)
        ' Created before the branch so that both branches invoke the same instance.
        Dim iExternalCommandObject = assembly.CreateInstance(ClassName)
        ' A result of 3 sends "UpdateOnly" and any other value sends "RFProjects". Neither branch
        ' relays the caller's message.
        If Rflinecounter = 3 Then
            Return iExternalCommandObject.GetType().InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, iExternalCommandObject, New Object() {revit, "UpdateOnly", elements})
        Else
            ' Reached for every inquiry result other than 3.
            Return iExternalCommandObject.GetType().InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, iExternalCommandObject, New Object() {revit, "RFProjects", elements})
        End If
    End Function
End Class
'*************************************************************************************************************************************************
<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.UsingCommandData)>
Public Class UpdateRaytraceMoveDown
    Implements IExternalCommand

    ''' <summary>
    ''' Forwards to RaytraceMoveDown with the message relayed both ways, after the gate and update
    ''' steps.
    ''' </summary>
    Public Function Execute(revit As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim Rflinecounter As Integer = FileRoutines.GetInquiry()
        If Rflinecounter = 3 Then
            Exit Function
        End If
        ' Target type name; it must exist in the sibling assembly.
        Dim ClassName As String = "Revit.GARRILOR.RaytraceMoveDown"
        Dim Path2025 As String = GetType(UpdateRaytraceMoveDown).Assembly.Location.Replace("2025Bridge.dll", "2025Addins.dll")
        Dim NetworkPathName As String
        Dim commonRoutines As New CommonRoutines()
        NetworkPathName = commonRoutines.GetNetworkPathForDll("2025Addins.dll")
        FileRoutines.GetFileUpdates(Path2025, NetworkPathName)
        Dim assembly As Reflection.Assembly = Reflection.Assembly.LoadFrom(Path2025)
        Dim iExternalCommandObject = assembly.CreateInstance(ClassName)
        Dim invokeArgs As Object() = New Object() {revit, message, elements}
        Dim commandResult As Object = iExternalCommandObject.GetType().InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, iExternalCommandObject, invokeArgs)
        ' Copies the target's message back before the result is returned.
        message = CStr(invokeArgs(1))
        Return CType(commandResult, Result)
    End Function
End Class
'*************************************************************************************************************************************************
<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.UsingCommandData)>
Public Class UpdateRaytraceMoveUp
    Implements IExternalCommand

    ''' <summary>
    ''' Forwards to RaytraceMoveUp using the same sequence as RaytraceMoveDown, differing only in
    ''' the target type.
    ''' </summary>
    Public Function Execute(revit As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim Rflinecounter As Integer = FileRoutines.GetInquiry()
        If Rflinecounter = 3 Then
            Exit Function
        End If
        ' Target type name in the sibling assembly.
        Dim ClassName As String = "Revit.GARRILOR.RaytraceMoveUp"
        Dim Path2025 As String = GetType(UpdateRaytraceMoveUp).Assembly.Location.Replace("2025Bridge.dll", "2025Addins.dll")
        Dim NetworkPathName As String
        Dim commonRoutines As New CommonRoutines()
        NetworkPathName = commonRoutines.GetNetworkPathForDll("2025Addins.dll")
        FileRoutines.GetFileUpdates(Path2025, NetworkPathName)
        Dim assembly As Reflection.Assembly = Reflection.Assembly.LoadFrom(Path2025)
        Dim iExternalCommandObject = assembly.CreateInstance(ClassName)
        Dim invokeArgs As Object() = New Object() {revit, message, elements}
        Dim commandResult As Object = iExternalCommandObject.GetType().InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, iExternalCommandObject, invokeArgs)
        ' The boxed return value becomes this command's Result.
        message = CStr(invokeArgs(1))
        Return CType(commandResult, Result)
    End Function
End Class
'*************************************************************************************************************************************************
<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.UsingCommandData)>
Public Class UpdateCADLineWeightFile
    Implements IExternalCommand

    ''' <summary>
    ''' Forwards to CADLineWeightFile with the message relayed in and out.
    ''' </summary>
    Public Function Execute(revit As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim Rflinecounter As Integer = FileRoutines.GetInquiry()
        If Rflinecounter = 3 Then
            Exit Function
        End If
        ' Target type for this command.
        Dim ClassName As String = "Revit.GARRILOR.CADLineWeightFile"
        ' Like the views-and-sheets command, this takes the path from UpdateOtherTool2's type,
        ' which is declared in this same assembly, so the path is unchanged.
        Dim Path2025 As String = GetType(UpdateOtherTool2).Assembly.Location.Replace("2025Bridge.dll", "2025Addins.dll")
        Dim NetworkPathName As String
        Dim commonRoutines As New CommonRoutines()
        NetworkPathName = commonRoutines.GetNetworkPathForDll("2025Addins.dll")
        FileRoutines.GetFileUpdates(Path2025, NetworkPathName)
        Dim assembly As Reflection.Assembly = Reflection.Assembly.LoadFrom(Path2025)
        Dim iExternalCommandObject = assembly.CreateInstance(ClassName)
        Dim invokeArgs As Object() = New Object() {revit, message, elements}
        Dim commandResult As Object = iExternalCommandObject.GetType().InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, iExternalCommandObject, invokeArgs)
        ' Gives the host the message the target set, through this command's ByRef parameter.
        message = CStr(invokeArgs(1))
        Return CType(commandResult, Result)
    End Function
End Class
#End Region
