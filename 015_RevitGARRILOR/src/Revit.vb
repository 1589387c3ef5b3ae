Imports System.Reflection
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

''' <summary>
''' Revit command that runs the ShowSelection type found in the sibling add-in file, hands Revit's
''' arguments to it and returns its result. With TransactionMode.Manual Revit opens no transaction,
''' so any model change must happen inside a transaction that the loaded command opens itself.
''' </summary>
<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class UpdateShowSelection
    Implements IExternalCommand

    ''' <summary>
    ''' Each run repeats the whole sequence and nothing is kept between runs: check the inquiry
    ''' value, refresh the target file, load it, create the target object, then call its Execute
    ''' through reflection.
    ''' </summary>
    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) _
        As Result Implements IExternalCommand.Execute

        Dim inquiry As Integer = GetInquiry()
        ' When the value is 3, the function leaves before any Return statement. Revit then gets
        ' the default value of the Result enum, message stays as Revit passed it, and no file is
        ' refreshed or loaded.
        If inquiry = 3 Then Exit Function    'client has purchased RF Ultimate, quit


        ' Full type name, namespace included, that CreateInstance looks up in the loaded assembly.
        ' If the assembly has no public type of that name, CreateInstance returns Nothing and the
        ' GetType call below throws a NullReferenceException.
        Dim strClassName As String = "Revit.GARRILOR.ShowSelection"
        Dim strAssy As String = GetType(UpdateShowSelection).Assembly.Location
        ' The target path comes from this assembly's own location, so both files must sit in the
        ' same folder. Replace matches the search text exactly and with case: ...\2023Bridge.dll
        ' becomes ...\2023AddIns.dll. A location without that exact text comes back unchanged, and
        ' LoadFrom would then open this same assembly.
        Dim strFileToLookFor As String = strAssy.Replace("2023Bridge.dll", "2023AddIns.dll")

        Dim commonRoutines As CommonRoutines = New CommonRoutines()
        ' Only the file name goes in here. Whatever path comes back is handed, together with the
        ' local path, to GetFileUpdates.
        Dim networkPathForDll As String = commonRoutines.GetNetworkPathForDll("2023AddIns.dll")

        ' Runs before LoadFrom so the file on disk is in its final state when it is loaded. A
        ' loaded assembly stays in the process, and a later LoadFrom of the same path returns the
        ' assembly already loaded. Changes to the file after its first load in a session therefore
        ' do not take effect in that session.
        GetFileUpdates(strFileToLookFor, networkPathForDll)

        Dim assy As Assembly = Assembly.LoadFrom(strFileToLookFor)
        Dim myObj As Object = assy.CreateInstance(strClassName)
        ' New Object(2) declares an upper bound of 2, so the array has three slots in the order of
        ' IExternalCommand.Execute on the target. Slot 0 holds the command data, slot 1 the
        ' message and slot 2 the element set.
        Dim myRet As Object() = New Object(2) {revit, message, elements}

        'Typename, BindingFlags.InvokeMethod, Nothing, myObj, values
        Dim myReturnValue = CType(myObj.GetType().InvokeMember("Execute", _
                             BindingFlags.InvokeMethod, Nothing, myObj, myRet), Result)
        ' InvokeMember writes the final values of ByRef parameters back into the argument array,
        ' so slot 1 now holds whatever message the target set. Example: the target sets its
        ' message to "Nothing selected" and returns Failed; this line hands that text to Revit
        ' along with the Failed result.
        message = CStr(myRet(1))

        ' The Result returned by the target, unboxed by the CType above. An exception thrown
        ' inside the target arrives wrapped in a TargetInvocationException and is not caught in
        ' this method.
        Return myReturnValue

    End Function

End Class


''' <summary>
''' Forwarding command for the CktNameAndRating type in the same target file. It is identical to
''' UpdateShowSelection apart from the type name and the class used to find the assembly location.
''' </summary>
<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class UpdateCktNameAndRating
    Implements IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) _
        As Result Implements IExternalCommand.Execute

        Dim inquiry As Integer = GetInquiry()
        ' A value of 3 ends the command with the default Result before any file work, as in the
        ' other commands here.
        If inquiry = 3 Then Exit Function    'client has purchased RF Ultimate, quit


        ' If this type name is missing from the loaded file, myObj is Nothing and the reflection
        ' call below fails.
        Dim strClassName As String = "Revit.GARRILOR.CktNameAndRating"
        Dim strAssy As String = GetType(UpdateCktNameAndRating).Assembly.Location
        ' The derived path depends on this class being compiled into the file whose name ends in
        ' 2023Bridge.dll.
        Dim strFileToLookFor As String = strAssy.Replace("2023Bridge.dll", "2023AddIns.dll")

        Dim commonRoutines As CommonRoutines = New CommonRoutines()
        Dim networkPathForDll As String = commonRoutines.GetNetworkPathForDll("2023AddIns.dll")

        ' Must stay ahead of LoadFrom. In the reverse order the file would be loaded before it is
        ' refreshed.
        GetFileUpdates(strFileToLookFor, networkPathForDll)

        Dim assy As Assembly = Assembly.LoadFrom(strFileToLookFor)
        Dim myObj As Object = assy.CreateInstance(strClassName)
        ' Revit's own message goes into slot 1, so the target sees it and may overwrite it.
        Dim myRet As Object() = New Object(2) {revit, message, elements}

        'Typename, BindingFlags.InvokeMethod, Nothing, myObj, values
        Dim myReturnValue = CType(myObj.GetType().InvokeMember("Execute", _
                             BindingFlags.InvokeMethod, Nothing, myObj, myRet), Result)
        ' Reads back the ByRef value that the reflection call stored in slot 1.
        message = CStr(myRet(1))

        Return myReturnValue

    End Function

End Class


''' <summary>
''' Forwarding command for the FamilyParamScheduler type. Unlike the commands that forward the
''' message, it puts fixed text in the message slot and never passes a message back to Revit.
''' </summary>
<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class UpdateFamilyParamScheduler
    Implements IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) _
        As Result Implements IExternalCommand.Execute

        Dim inquiry As Integer = GetInquiry()
        ' A value of 3 returns the default Result with nothing refreshed or loaded.
        If inquiry = 3 Then Exit Function    'client has purchased RF Ultimate, quit


        Dim strClassName As String = "Revit.GARRILOR.FamilyParamScheduler"
        Dim strAssy As String = GetType(UpdateFamilyParamScheduler).Assembly.Location
        Dim strFileToLookFor As String = strAssy.Replace("2023Bridge.dll", "2023AddIns.dll")

        Dim commonRoutines As CommonRoutines = New CommonRoutines()
        Dim networkPathForDll As String = commonRoutines.GetNetworkPathForDll("2023AddIns.dll")

        ' Refresh comes before load, the same order every command here keeps.
        GetFileUpdates(strFileToLookFor, networkPathForDll)

        Dim assy As Assembly = Assembly.LoadFrom(strFileToLookFor)
        Dim myObj As Object = assy.CreateInstance(strClassName)
        ' Slot 1 carries the fixed text "RFProjects" instead of Revit's message, and the target
        ' receives it as its ByRef message argument. Anything the target writes there stays in the
        ' array and is dropped.
        Dim myRet As Object() = New Object(2) {revit, "RFProjects", elements}

        'Typename, BindingFlags.InvokeMethod, Nothing, myObj, values
        Dim myReturnValue = CType(myObj.GetType().InvokeMember("Execute", _
                             BindingFlags.InvokeMethod, Nothing, myObj, myRet), Result)

        ' Only the target's Result reaches Revit. The message Revit passed in goes back unchanged.
        Return myReturnValue

    End Function

End Class

''' <summary>
''' Forwarding command for the ModelExport type. It is built like UpdateFamilyParamScheduler, with
''' "RFProjects" in the message slot and no message copied back.
''' </summary>
<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class UpdateModelExport
    Implements IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) _
        As Result Implements IExternalCommand.Execute

        Dim inquiry As Integer = GetInquiry()
        ' A value of 3 returns the default Result before the target file is refreshed or loaded.
        If inquiry = 3 Then Exit Function    'client has purchased RF Ultimate, quit

        Dim strClassName As String = "Revit.GARRILOR.ModelExport"
        Dim strAssy As String = GetType(UpdateModelExport).Assembly.Location
        Dim strFileToLookFor As String = strAssy.Replace("2023Bridge.dll", "2023AddIns.dll")

        Dim commonRoutines As CommonRoutines = New CommonRoutines()
        Dim networkPathForDll As String = commonRoutines.GetNetworkPathForDll("2023AddIns.dll")

        ' Keeps the refresh-then-load order shared by all the commands here.
        GetFileUpdates(strFileToLookFor, networkPathForDll)

        Dim assy As Assembly = Assembly.LoadFrom(strFileToLookFor)
        Dim myObj As Object = assy.CreateInstance(strClassName)
        ' The same fixed text as in the other "RFProjects" commands. Changing it changes what the
        ' target sees as its message argument.
        Dim myRet As Object() = New Object(2) {revit, "RFProjects", elements}

        'Typename, BindingFlags.InvokeMethod, Nothing, myObj, values
        Dim myReturnValue = CType(myObj.GetType().InvokeMember("Execute", _
                             BindingFlags.InvokeMethod, Nothing, myObj, myRet), Result)

        ' Slot 1 is not read back, so any message the target set is discarded.
        Return myReturnValue

    End Function

End Class

''' <summary>
''' Forwarding command for the ElementTag type, which also passes "RFProjects" in the message slot.
''' </summary>
<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class UpdateElementTag
    Implements IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) _
        As Result Implements IExternalCommand.Execute

        Dim inquiry As Integer = GetInquiry()
        ' A value of 3 stops the command with the default Result and no file work.
        If inquiry = 3 Then Exit Function    'client has purchased RF Ultimate, quit


        Dim strClassName As String = "Revit.GARRILOR.ElementTag"
        Dim strAssy As String = GetType(UpdateElementTag).Assembly.Location
        Dim strFileToLookFor As String = strAssy.Replace("2023Bridge.dll", "2023AddIns.dll")

        Dim commonRoutines As CommonRoutines = New CommonRoutines()
        Dim networkPathForDll As String = commonRoutines.GetNetworkPathForDll("2023AddIns.dll")

        ' Must precede LoadFrom so the refreshed file is the one that gets loaded.
        GetFileUpdates(strFileToLookFor, networkPathForDll)

        Dim assy As Assembly = Assembly.LoadFrom(strFileToLookFor)
        Dim myObj As Object = assy.CreateInstance(strClassName)
        ' Fixed text rather than Revit's message is what the target receives in slot 1.
        Dim myRet As Object() = New Object(2) {revit, "RFProjects", elements}

        'Typename, BindingFlags.InvokeMethod, Nothing, myObj, values
        Dim myReturnValue = CType(myObj.GetType().InvokeMember("Execute", _
                             BindingFlags.InvokeMethod, Nothing, myObj, myRet), Result)

        ' Only the Result crosses back. Revit's message is left as it came in.
        Return myReturnValue

    End Function

End Class

''' <summary>
''' Forwarding command for the FreeMove type. Like UpdateShowSelection, it passes Revit's message in
''' and copies the target's value back out.
''' </summary>
<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class UpdateFreeMove
    Implements IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) _
        As Result Implements IExternalCommand.Execute

        Dim inquiry As Integer = GetInquiry()
        ' A value of 3 returns the default Result without touching the target file.
        If inquiry = 3 Then Exit Function    'client has purchased RF Ultimate, quit


        Dim strClassName As String = "Revit.GARRILOR.FreeMove"
        Dim strAssy As String = GetType(UpdateFreeMove).Assembly.Location
        Dim strFileToLookFor As String = strAssy.Replace("2023Bridge.dll", "2023AddIns.dll")

        Dim commonRoutines As CommonRoutines = New CommonRoutines()
        Dim networkPathForDll As String = commonRoutines.GetNetworkPathForDll("2023AddIns.dll")

        ' Refresh before load, so the loaded code is the refreshed code for the rest of the
        ' session.
        GetFileUpdates(strFileToLookFor, networkPathForDll)

        Dim assy As Assembly = Assembly.LoadFrom(strFileToLookFor)
        Dim myObj As Object = assy.CreateInstance(strClassName)
        ' The three slots must stay in the target Execute's parameter order, or the reflection
        ' call fails to bind.
        Dim myRet As Object() = New Object(2) {revit, message, elements}

        'Typename, BindingFlags.InvokeMethod, Nothing, myObj, values
        Dim myReturnValue = CType(myObj.GetType().InvokeMember("Execute", _
                             BindingFlags.InvokeMethod, Nothing, myObj, myRet), Result)
        ' The message set by the target reaches Revit only through this copy from slot 1.
        message = CStr(myRet(1))

        ' Returned as the target produced it, with no check on its value.
        Return myReturnValue

    End Function

End Class


''' <summary>
''' Forwarding command for the CircuitTagForSchedule type, following the message-forwarding pattern
''' of UpdateShowSelection.
''' </summary>
<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class UpdateCircuitTagForSchedule
    Implements IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) _
        As Result Implements IExternalCommand.Execute

        Dim inquiry As Integer = GetInquiry()
        ' A value of 3 ends the command with the default Result before any loading.
        If inquiry = 3 Then Exit Function    'client has purchased RF Ultimate, quit


        Dim strClassName As String = "Revit.GARRILOR.CircuitTagForSchedule"
        Dim strAssy As String = GetType(UpdateCircuitTagForSchedule).Assembly.Location
        Dim strFileToLookFor As String = strAssy.Replace("2023Bridge.dll", "2023AddIns.dll")

        Dim commonRoutines As CommonRoutines = New CommonRoutines()
        Dim networkPathForDll As String = commonRoutines.GetNetworkPathForDll("2023AddIns.dll")

        ' Kept ahead of LoadFrom for the same reason as in every other command here.
        GetFileUpdates(strFileToLookFor, networkPathForDll)

        Dim assy As Assembly = Assembly.LoadFrom(strFileToLookFor)
        Dim myObj As Object = assy.CreateInstance(strClassName)
        Dim myRet As Object() = New Object(2) {revit, message, elements}

        'Typename, BindingFlags.InvokeMethod, Nothing, myObj, values
        Dim myReturnValue = CType(myObj.GetType().InvokeMember("Execute", _
                             BindingFlags.InvokeMethod, Nothing, myObj, myRet), Result)
        ' Copies the target's message back from the argument array into Revit's ByRef parameter.
        message = CStr(myRet(1))

        Return myReturnValue

    End Function

End Class

''' <summary>
''' Forwarding command for the RaytraceMoveToClosestWall type, with Revit's message passed both
''' ways.
''' </summary>
<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class UpdateRaytraceMoveToClosestWall
    Implements IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) _
        As Result Implements IExternalCommand.Execute

        Dim inquiry As Integer = GetInquiry()
        If inquiry = 3 Then Exit Function    'client has purchased RF Ultimate, quit


        Dim strClassName As String = "Revit.GARRILOR.RaytraceMoveToClosestWall"
        Dim strAssy As String = GetType(UpdateRaytraceMoveToClosestWall).Assembly.Location
        Dim strFileToLookFor As String = strAssy.Replace("2023Bridge.dll", "2023AddIns.dll")

        Dim commonRoutines As CommonRoutines = New CommonRoutines()
        Dim networkPathForDll As String = commonRoutines.GetNetworkPathForDll("2023AddIns.dll")

        ' Refreshes the target file before it is loaded, as the other commands do.
        GetFileUpdates(strFileToLookFor, networkPathForDll)

        Dim assy As Assembly = Assembly.LoadFrom(strFileToLookFor)
        Dim myObj As Object = assy.CreateInstance(strClassName)
        Dim myRet As Object() = New Object(2) {revit, message, elements}

        'Typename, BindingFlags.InvokeMethod, Nothing, myObj, values
        Dim myReturnValue = CType(myObj.GetType().InvokeMember("Execute", _
                             BindingFlags.InvokeMethod, Nothing, myObj, myRet), Result)
        ' Without this copy, a message set by the target would stay in the array and never reach
        ' Revit.
        message = CStr(myRet(1))

        Return myReturnValue

    End Function

End Class

''' <summary>
''' Forwarding command for the RaytraceElementCreatorSub type, with the same structure as
''' UpdateRaytraceMoveToClosestWall.
''' </summary>
<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class UpdateRaytraceElementCreatorSub
    Implements IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) _
        As Result Implements IExternalCommand.Execute

        Dim inquiry As Integer = GetInquiry()
        If inquiry = 3 Then Exit Function    'client has purchased RF Ultimate, quit


        Dim strClassName As String = "Revit.GARRILOR.RaytraceElementCreatorSub"
        Dim strAssy As String = GetType(UpdateRaytraceElementCreatorSub).Assembly.Location
        Dim strFileToLookFor As String = strAssy.Replace("2023Bridge.dll", "2023AddIns.dll")

        Dim commonRoutines As CommonRoutines = New CommonRoutines()
        Dim networkPathForDll As String = commonRoutines.GetNetworkPathForDll("2023AddIns.dll")

        ' Refresh precedes load, so the file is final when LoadFrom opens it.
        GetFileUpdates(strFileToLookFor, networkPathForDll)

        Dim assy As Assembly = Assembly.LoadFrom(strFileToLookFor)
        Dim myObj As Object = assy.CreateInstance(strClassName)
        Dim myRet As Object() = New Object(2) {revit, message, elements}

        'Typename, BindingFlags.InvokeMethod, Nothing, myObj, values
        Dim myReturnValue = CType(myObj.GetType().InvokeMember("Execute", _
                             BindingFlags.InvokeMethod, Nothing, myObj, myRet), Result)
        ' Hands the target's message from slot 1 back to Revit.
        message = CStr(myRet(1))

        Return myReturnValue

    End Function

End Class


''' <summary>
''' Forwarding command for the OpenSelectedLink type, passing Revit's message in and out.
''' </summary>
<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class UpdateOpenSelectedLink
    Implements IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) _
        As Result Implements IExternalCommand.Execute

        Dim inquiry As Integer = GetInquiry()
        If inquiry = 3 Then Exit Function    'client has purchased RF Ultimate, quit


        Dim strClassName As String = "Revit.GARRILOR.OpenSelectedLink"
        Dim strAssy As String = GetType(UpdateOpenSelectedLink).Assembly.Location
        ' From here on the replacement and the network lookup name 2023Addins.dll with a
        ' lower-case i. Windows compares file paths without case, so this is the same file as
        ' 2023AddIns.dll above, but the search text 2023Bridge.dll must still match exactly.
        Dim strFileToLookFor As String = strAssy.Replace("2023Bridge.dll", "2023Addins.dll")

        Dim commonRoutines As CommonRoutines = New CommonRoutines()
        ' Receives the same lower-case spelling as the Replace above.
        Dim networkPathForDll As String = commonRoutines.GetNetworkPathForDll("2023Addins.dll")

        GetFileUpdates(strFileToLookFor, networkPathForDll)

        Dim assy As Assembly = Assembly.LoadFrom(strFileToLookFor)
        Dim myObj As Object = assy.CreateInstance(strClassName)
        Dim myRet As Object() = New Object(2) {revit, message, elements}

        'Typename, BindingFlags.InvokeMethod, Nothing, myObj, values
        Dim myReturnValue = CType(myObj.GetType().InvokeMember("Execute", _
                             BindingFlags.InvokeMethod, Nothing, myObj, myRet), Result)
        ' Copies the target's message back for Revit.
        message = CStr(myRet(1))

        Return myReturnValue

    End Function

End Class

''' <summary>
''' Forwarding command for the ReloadCADLink type, using the lower-case 2023Addins.dll spelling and
''' passing the message both ways.
''' </summary>
<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class UpdateReloadCADLink
    Implements IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) _
        As Result Implements IExternalCommand.Execute

        Dim inquiry As Integer = GetInquiry()
        If inquiry = 3 Then Exit Function    'client has purchased RF Ultimate, quit


        Dim strClassName As String = "Revit.GARRILOR.ReloadCADLink"
        Dim strAssy As String = GetType(UpdateReloadCADLink).Assembly.Location
        ' Derived from this class's assembly location, so this command stays tied to the same
        ' folder as the others.
        Dim strFileToLookFor As String = strAssy.Replace("2023Bridge.dll", "2023Addins.dll")

        Dim commonRoutines As CommonRoutines = New CommonRoutines()
        Dim networkPathForDll As String = commonRoutines.GetNetworkPathForDll("2023Addins.dll")

        ' Refreshes before loading, keeping the order every command here depends on.
        GetFileUpdates(strFileToLookFor, networkPathForDll)

        Dim assy As Assembly = Assembly.LoadFrom(strFileToLookFor)
        Dim myObj As Object = assy.CreateInstance(strClassName)
        Dim myRet As Object() = New Object(2) {revit, message, elements}

        'Typename, BindingFlags.InvokeMethod, Nothing, myObj, values
        Dim myReturnValue = CType(myObj.GetType().InvokeMember("Execute", _
                             BindingFlags.InvokeMethod, Nothing, myObj, myRet), Result)
        ' Reads the ByRef result out of slot 1 into Revit's message.
        message = CStr(myRet(1))

        Return myReturnValue

    End Function

End Class


''' <summary>
''' Forwarding command for the OtherTool2 type, with the same message-forwarding structure.
''' </summary>
<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class UpdateOtherTool2
    Implements IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) _
        As Result Implements IExternalCommand.Execute

        Dim inquiry As Integer = GetInquiry()
        If inquiry = 3 Then Exit Function    'client has purchased RF Ultimate, quit


        Dim strClassName As String = "Revit.GARRILOR.OtherTool2"
        Dim strAssy As String = GetType(UpdateOtherTool2).Assembly.Location
        ' Gives the same path as every other command, because all these classes are compiled into
        ' one assembly.
        Dim strFileToLookFor As String = strAssy.Replace("2023Bridge.dll", "2023Addins.dll")

        Dim commonRoutines As CommonRoutines = New CommonRoutines()
        Dim networkPathForDll As String = commonRoutines.GetNetworkPathForDll("2023Addins.dll")

        GetFileUpdates(strFileToLookFor, networkPathForDll)

        Dim assy As Assembly = Assembly.LoadFrom(strFileToLookFor)
        Dim myObj As Object = assy.CreateInstance(strClassName)
        Dim myRet As Object() = New Object(2) {revit, message, elements}

        'Typename, BindingFlags.InvokeMethod, Nothing, myObj, values
        Dim myReturnValue = CType(myObj.GetType().InvokeMember("Execute", _
                             BindingFlags.InvokeMethod, Nothing, myObj, myRet), Result)
        ' Returns to Revit any message the target stored in slot 1.
        message = CStr(myRet(1))

        Return myReturnValue

    End Function

End Class

''' <summary>
''' Forwarding command for the SetRevitIniValues type, passing Revit's message in and out.
''' </summary>
<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class UpdateSetRevitIniValues
    Implements IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) _
        As Result Implements IExternalCommand.Execute

        Dim inquiry As Integer = GetInquiry()
        If inquiry = 3 Then Exit Function    'client has purchased RF Ultimate, quit

        Dim strClassName As String = "Revit.GARRILOR.SetRevitIniValues"
        Dim strAssy As String = GetType(UpdateSetRevitIniValues).Assembly.Location
        ' Builds the target file path from this assembly's location with the exact search text
        ' 2023Bridge.dll.
        Dim strFileToLookFor As String = strAssy.Replace("2023Bridge.dll", "2023Addins.dll")

        Dim commonRoutines As CommonRoutines = New CommonRoutines()
        Dim networkPathForDll As String = commonRoutines.GetNetworkPathForDll("2023Addins.dll")

        GetFileUpdates(strFileToLookFor, networkPathForDll)

        Dim assy As Assembly = Assembly.LoadFrom(strFileToLookFor)
        Dim myObj As Object = assy.CreateInstance(strClassName)
        Dim myRet As Object() = New Object(2) {revit, message, elements}

        'Typename, BindingFlags.InvokeMethod, Nothing, myObj, values
        Dim myReturnValue = CType(myObj.GetType().InvokeMember("Execute", _
                             BindingFlags.InvokeMethod, Nothing, myObj, myRet), Result)
        ' Copies the target's message back so Revit can show it.
        message = CStr(myRet(1))

        Return myReturnValue

    End Function

End Class


''' <summary>
''' Forwarding command for the CreateViewsAndSheets type. It passes the fixed text "DLRUD" in the
''' message slot and sends no message back.
''' </summary>
<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class UpdateCreateViewsAndSheets
    Implements IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) _
        As Result Implements IExternalCommand.Execute

        Dim inquiry As Integer = GetInquiry()
        If inquiry = 3 Then Exit Function    'client has purchased RF Ultimate, quit

        Dim strClassName As String = "Revit.GARRILOR.CreateViewsAndSheets"
        ' Takes the location from UpdateOtherTool2 rather than from this class. Both are declared
        ' in this assembly, so the location and the derived path match the other commands.
        Dim strAssy As String = GetType(UpdateOtherTool2).Assembly.Location
        Dim strFileToLookFor As String = strAssy.Replace("2023Bridge.dll", "2023Addins.dll")

        Dim commonRoutines As CommonRoutines = New CommonRoutines()
        Dim networkPathForDll As String = commonRoutines.GetNetworkPathForDll("2023Addins.dll")

        GetFileUpdates(strFileToLookFor, networkPathForDll)

        Dim assy As Assembly = Assembly.LoadFrom(strFileToLookFor)
        Dim myObj As Object = assy.CreateInstance(strClassName)
        ' Slot 1 carries the fixed text "DLRUD", the same value UpdateDXL passes. Revit's message
        ' is not sent.
        Dim myRet As Object() = New Object(2) {revit, "DLRUD", elements}

        'Typename, BindingFlags.InvokeMethod, Nothing, myObj, values
        Dim myReturnValue = CType(myObj.GetType().InvokeMember("Execute", _
                             BindingFlags.InvokeMethod, Nothing, myObj, myRet), Result)

        ' Only the Result returns. Revit's message parameter is never assigned here.
        Return myReturnValue

    End Function

End Class

''' <summary>
''' Forwarding command for the DXL type, built like UpdateCreateViewsAndSheets with "DLRUD" in the
''' message slot.
''' </summary>
<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class UpdateDXL
    Implements IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) _
    As Result Implements IExternalCommand.Execute

        Dim inquiry As Integer = GetInquiry()
        If inquiry = 3 Then Exit Function    'client has purchased RF Ultimate, quit

        Dim strClassName As String = "Revit.GARRILOR.DXL"
        Dim strAssy As String = GetType(UpdateDXL).Assembly.Location
        Dim strFileToLookFor As String = strAssy.Replace("2023Bridge.dll", "2023Addins.dll")

        Dim commonRoutines As CommonRoutines = New CommonRoutines()
        Dim networkPathForDll As String = commonRoutines.GetNetworkPathForDll("2023Addins.dll")

        GetFileUpdates(strFileToLookFor, networkPathForDll)

        Dim assy As Assembly = Assembly.LoadFrom(strFileToLookFor)
        Dim myObj As Object = assy.CreateInstance(strClassName)
        ' The target receives "DLRUD" as its message argument, and its own changes to slot 1 are
        ' not read back.
        Dim myRet As Object() = New Object(2) {revit, "DLRUD", elements}

        'Typename, BindingFlags.InvokeMethod, Nothing, myObj, values
        Dim myReturnValue = CType(myObj.GetType().InvokeMember("Execute", _
                             BindingFlags.InvokeMethod, Nothing, myObj, myRet), Result)

        ' The target's Result goes straight back to Revit.
        Return myReturnValue

    End Function

End Class

''' <summary>
''' Forwarding command for the PLinker type. Unlike the others it never stops on an inquiry value of
''' 3; that value instead selects the text placed in the message slot.
''' </summary>
<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class UpdatePLinker
    Implements IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) _
        As Result Implements IExternalCommand.Execute

        ' Read once and used only by the Select Case below. No value ends this command early.
        Dim inquiry As Integer = GetInquiry()

        Dim strClassName As String = "Revit.GARRILOR.PLinker"
        Dim strAssy As String = GetType(UpdatePLinker).Assembly.Location
        Dim strFileToLookFor As String = strAssy.Replace("2023Bridge.dll", "2023Addins.dll")

        Dim commonRoutines As CommonRoutines = New CommonRoutines()
        Dim networkPathForDll As String = commonRoutines.GetNetworkPathForDll("2023Addins.dll")

        GetFileUpdates(strFileToLookFor, networkPathForDll)

        Dim assy As Assembly = Assembly.LoadFrom(strFileToLookFor)
        Dim myObj As Object = assy.CreateInstance(strClassName)
        Dim myRet As Object()

        ' Chooses slot 1's text before the reflection call, because the array is passed as built.
        ' The two branches differ only in that text.
        Select Case inquiry
            Case 3
                ' Example: an inquiry value of 3 gives slot 1 the text "UpdateOnly", so the target
                ' still loads and runs, with that text as its message argument.
                myRet = New Object(2) {revit, "UpdateOnly", elements}
            Case Else
                ' Every other value, for instance 0, gives "RFProjects", the same text used by the
                ' other fixed-text commands.
                myRet = New Object(2) {revit, "RFProjects", elements}
        End Select

        'Typename, BindingFlags.InvokeMethod, Nothing, myObj, values
        Dim myReturnValue = CType(myObj.GetType().InvokeMember("Execute", _
                             BindingFlags.InvokeMethod, Nothing, myObj, myRet), Result)

        ' The target's message is not read back in either branch. Revit receives only the returned
        ' Result.
        Return myReturnValue

    End Function

End Class
