Imports Autodesk.Revit
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI


'This command calls a command provided by 2023Addins. We are doing this to avoid problems injuried by modification after license being prepared.
<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.NoCommandData)>
Public Class UpdateRaytraceCopyWindows
    Implements Autodesk.Revit.UI.IExternalCommand
    ''' <summary>
    ''' Execute sets out the sequence that most commands here repeat. It checks GetInquiry, works
    ''' out where 2023AddIns.dll sits next to this assembly, and passes that path with a network
    ''' path to GetFileUpdates. It then loads the DLL by reflection, creates the named type and
    ''' calls its Execute with Revit's three arguments. With TransactionMode.Manual, Revit opens no
    ''' transaction for this command, so any model change has to be wrapped by the invoked command.
    ''' </summary>
    Public Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        ' ret is never assigned on the early-return path, so there it carries the zero value of
        ' the Result enum.
        Dim ret As Result
        Dim inq As Integer = GetInquiry()
        ' An inquiry value of exactly 3 ends the command before any file is touched or loaded;
        ' every other value, negatives included, falls through to the load.
        If inq = 3 Then Return ret
        ' This full type name is looked up inside 2023AddIns.dll. It must match namespace and
        ' class exactly, because Assembly.CreateInstance returns Nothing, not an exception, when
        ' no such type exists, and the GetType call on hello would then throw a
        ' NullReferenceException.
        Dim objectName As String = "Revit.GARRILOR.RaytraceCopyWindows"
        ' The add-in DLL is expected in the same folder as this assembly, so
        ' ...\Plugins\2023Bridge.dll becomes ...\Plugins\2023AddIns.dll. Replace is
        ' case-sensitive: if this assembly's file name differs in any way, the path comes back
        ' unchanged and names this assembly itself.
        Dim sourceFile As String = (GetType(UpdateRaytraceCopyWindows).Assembly.Location).Replace("2023Bridge.dll", "2023AddIns.dll")
        Dim destFile As String
        Dim GG As New CommonRoutines()
        ' destFile is whatever GetNetworkPathForDll returns for the same file name; this command
        ' uses it only as the second argument to GetFileUpdates.
        destFile = GG.GetNetworkPathForDll("2023AddIns.dll")
        ' GetFileUpdates has to run before LoadFrom. An assembly loaded into Revit's process is
        ' not unloaded again, so anything done to sourceFile after the load is not seen by this
        ' session.
        GetFileUpdates(sourceFile, destFile)
        ' LoadFrom on a path that is already loaded hands back the same assembly, so repeated runs
        ' of any of these bridge commands share one loaded copy of 2023AddIns.dll.
        Dim asm As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(sourceFile)
        ' Late binding keeps this assembly free of any compile-time reference to 2023AddIns.dll;
        ' each run creates a fresh instance of the target type.
        Dim hello As Object = asm.CreateInstance(objectName)
        ' New Object(2) allocates three slots, indexes 0 to 2, one for each parameter of
        ' IExternalCommand.Execute in order.
        Dim v As Object() = New Object(2) {}
        v(0) = revit
        ' The caller's message goes in the middle slot. If the target's second parameter is ByRef,
        ' reflection writes its final value back into v(1).
        v(1) = message
        v(2) = elements

        ' BindingFlags.InvokeMethod binds to a method named Execute that fits the three arguments.
        ' Exceptions raised inside it arrive wrapped in a TargetInvocationException and are not
        ' caught here, so they pass straight up to Revit.
        Dim res = hello.GetType().InvokeMember("Execute", System.Reflection.BindingFlags.InvokeMethod, Nothing, hello, v)
        ' Reading v(1) back is the only route by which text set by the add-in reaches Revit's
        ' ByRef message.
        message = CStr(v(1))
        ' res is the invoked command's Result, boxed as Object. CInt takes its numeric value and
        ' assigning it to ret turns it back into a Result, so the add-in's outcome becomes this
        ' command's outcome unchanged.
        ret = CInt(res)
        Return ret
    End Function
End Class

''' <summary>
''' Opens the license information dialog directly in this assembly; GetInquiry is not consulted and
''' nothing is loaded from 2023AddIns.dll.
''' </summary>
<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.NoCommandData)>
Public Class UpdateLicenseInfo
    Implements Autodesk.Revit.UI.IExternalCommand
    Public Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        Dim ret As Result

        Dim RF As New LicenseInfoForm
        ' ShowDialog blocks until the form closes; its dialog result is not inspected.
        RF.ShowDialog()
        ' ret is never assigned, so the zero value of Result is returned whatever happens in the
        ' form.
        Return ret
    End Function
End Class


''' <summary>
''' Shows the toolbar options dialog locally, with no inquiry check and no reflection.
''' </summary>
<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.NoCommandData)>
Public Class ConfigureToolbar
    Implements Autodesk.Revit.UI.IExternalCommand
    Public Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        Dim ret As Result

        ' Using disposes the options form as soon as ShowDialog returns, whether the user confirms
        ' or cancels.
        Using RF As New RFOptionsForm
            RF.ShowDialog()
        End Using
        ' The outcome is always the unassigned default of Result, since the dialog's answer is
        ' discarded.
        Return ret
    End Function

End Class


'This command calls a command provided by 2023Addins. We are doing this to avoid problems injuried by modification after license being prepared.
<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.NoCommandData)>
Public Class UpdateReferenceDB
    Implements Autodesk.Revit.UI.IExternalCommand
    ''' <summary>
    ''' Same bridge sequence as UpdateRaytraceCopyWindows, aimed at the ReferenceDB type. Like that
    ''' command, it both forwards message and reads it back, so the add-in can report text to Revit.
    ''' </summary>
    Public Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        Dim ret As Result
        Dim inq As Integer = GetInquiry()
        If inq = 3 Then Return ret
        Dim objectName As String = "Revit.GARRILOR.ReferenceDB"
        ' GetType(UpdateReferenceDB) resolves to this same bridge assembly, so the computed path
        ' matches the one the other commands build.
        Dim sourceFile As String = (GetType(UpdateReferenceDB).Assembly.Location).Replace("2023Bridge.dll", "2023AddIns.dll")
        Dim destFile As String
        ' A new CommonRoutines instance is created on every run; nothing from it is kept between
        ' calls.
        Dim GG As New CommonRoutines()
        destFile = GG.GetNetworkPathForDll("2023AddIns.dll")
        GetFileUpdates(sourceFile, destFile)
        Dim asm As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(sourceFile)
        Dim hello As Object = asm.CreateInstance(objectName)
        Dim v As Object() = New Object(2) {}
        v(0) = revit
        v(1) = message
        v(2) = elements

        Dim res = hello.GetType().InvokeMember("Execute", System.Reflection.BindingFlags.InvokeMethod, Nothing, hello, v)
        ' The add-in's message is copied back before the result is converted, so a failing add-in
        ' can still surface its explanation.
        message = CStr(v(1))
        ret = CInt(res)
        Return ret
    End Function

End Class


'This command calls a command provided by 2023Addins. We are doing this to avoid problems injuried by modification after license being prepared.
<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.NoCommandData)>
Public Class UpdateMultiTagMechHex
    Implements Autodesk.Revit.UI.IExternalCommand
    ''' <summary>
    ''' Six commands share the target type Revit.GARRILOR.MultiTag and differ only in the fixed
    ''' string placed in the second argument slot. None of them forwards or reads back the caller's
    ''' message, so any text the add-in writes there never reaches Revit.
    ''' </summary>
    Public Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute


        Dim ret As Result
        Dim inq As Integer = GetInquiry()
        If inq = 3 Then Return ret
        ' This type name is the same across all six MultiTag bridges; editing it here alone would
        ' send this one command to a different class.
        Dim objectName As String = "Revit.GARRILOR.MultiTag"
        Dim sourceFile As String = (GetType(UpdateMultiTagMechHex).Assembly.Location).Replace("2023Bridge.dll", "2023AddIns.dll")
        Dim destFile As String
        Dim GG As New CommonRoutines()
        destFile = GG.GetNetworkPathForDll("2023AddIns.dll")
        GetFileUpdates(sourceFile, destFile)
        Dim asm As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(sourceFile)
        Dim hello As Object = asm.CreateInstance(objectName)
        Dim v As Object() = New Object(2) {}
        v(0) = revit
        ' "MechHex" takes the place of message. This literal is all that distinguishes this call
        ' from the other MultiTag bridges, so it has to stay exactly as written.
        v(1) = "MechHex"
        v(2) = elements

        Dim res = hello.GetType().InvokeMember("Execute", System.Reflection.BindingFlags.InvokeMethod, Nothing, hello, v)
        ' No read-back of v(1) follows, unlike the ReferenceDB and RaytraceCopyWindows bridges.
        ret = CInt(res)
        Return ret
    End Function

End Class


'This command calls a command provided by 2023Addins. We are doing this to avoid problems injuried by modification after license being prepared.
<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.NoCommandData)>
Public Class UpdateMultiTagMechKey
    Implements Autodesk.Revit.UI.IExternalCommand
    ''' <summary>
    ''' MultiTag bridge whose only difference from UpdateMultiTagMechHex is the second argument.
    ''' </summary>
    Public Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute

        Dim ret As Result
        Dim inq As Integer = GetInquiry()
        If inq = 3 Then Return ret
        Dim objectName As String = "Revit.GARRILOR.MultiTag"
        Dim sourceFile As String = (GetType(UpdateMultiTagMechKey).Assembly.Location).Replace("2023Bridge.dll", "2023AddIns.dll")
        Dim destFile As String
        Dim GG As New CommonRoutines()
        destFile = GG.GetNetworkPathForDll("2023AddIns.dll")
        GetFileUpdates(sourceFile, destFile)
        Dim asm As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(sourceFile)
        Dim hello As Object = asm.CreateInstance(objectName)
        Dim v As Object() = New Object(2) {}
        v(0) = revit
        ' "MechKey" goes where message would normally go.
        v(1) = "MechKey"
        v(2) = elements

        Dim res = hello.GetType().InvokeMember("Execute", System.Reflection.BindingFlags.InvokeMethod, Nothing, hello, v)
        ' If the add-in returns a value outside the Result members, the integer is passed back to
        ' Revit as it is.
        ret = CInt(res)
        Return ret
    End Function
End Class
''' <summary>
''' MultiTag bridge carrying the "Light2" string; the flow matches the other MultiTag commands step
''' for step.
''' </summary>
<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.NoCommandData)>
Public Class UpdateMultiTagLight2
    Implements Autodesk.Revit.UI.IExternalCommand
    Public Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        Dim ret As Result
        Dim inq As Integer = GetInquiry()
        If inq = 3 Then Return ret
        Dim objectName As String = "Revit.GARRILOR.MultiTag"
        ' The path still points at 2023AddIns.dll even though the class name differs, because the
        ' replacement depends only on this assembly's file name.
        Dim sourceFile As String = (GetType(UpdateMultiTagLight2).Assembly.Location).Replace("2023Bridge.dll", "2023AddIns.dll")
        Dim destFile As String
        Dim GG As New CommonRoutines()
        destFile = GG.GetNetworkPathForDll("2023AddIns.dll")
        GetFileUpdates(sourceFile, destFile)
        Dim asm As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(sourceFile)
        Dim hello As Object = asm.CreateInstance(objectName)
        Dim v As Object() = New Object(2) {}
        v(0) = revit
        ' "Light2" fills the message slot; elements in the third slot is passed through from Revit
        ' unchanged.
        v(1) = "Light2"
        v(2) = elements

        Dim res = hello.GetType().InvokeMember("Execute", System.Reflection.BindingFlags.InvokeMethod, Nothing, hello, v)
        ret = CInt(res)
        Return ret
    End Function
End Class


'This command calls a command provided by 2023Addins. We are doing this to avoid problems injuried by modification after license being prepared.
<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.NoCommandData)>
Public Class UpdateMultiTagLight3
    Implements Autodesk.Revit.UI.IExternalCommand
    ''' <summary>
    ''' MultiTag bridge carrying the "Light3" string.
    ''' </summary>
    Public Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        Dim ret As Result
        Dim inq As Integer = GetInquiry()
        If inq = 3 Then Return ret
        Dim objectName As String = "Revit.GARRILOR.MultiTag"
        Dim sourceFile As String = (GetType(UpdateMultiTagLight3).Assembly.Location).Replace("2023Bridge.dll", "2023AddIns.dll")
        Dim destFile As String
        Dim GG As New CommonRoutines()
        destFile = GG.GetNetworkPathForDll("2023AddIns.dll")
        ' Each invocation repeats the GetFileUpdates call before loading, even when the assembly
        ' was loaded by an earlier command in this session.
        GetFileUpdates(sourceFile, destFile)
        Dim asm As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(sourceFile)
        Dim hello As Object = asm.CreateInstance(objectName)
        Dim v As Object() = New Object(2) {}
        v(0) = revit
        ' "Light3" replaces message; Revit's own message is left untouched by this command.
        v(1) = "Light3"
        v(2) = elements

        Dim res = hello.GetType().InvokeMember("Execute", System.Reflection.BindingFlags.InvokeMethod, Nothing, hello, v)
        ret = CInt(res)
        Return ret
    End Function
End Class

'This command calls a command provided by 2023Addins. We are doing this to avoid problems injuried by modification after license being prepared.
<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.NoCommandData)>
Public Class UpdateMultiTagLightTypeSwitch
    Implements Autodesk.Revit.UI.IExternalCommand
    ''' <summary>
    ''' MultiTag bridge carrying the "LightTypeSwitch" string.
    ''' </summary>
    Public Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        Dim ret As Result
        Dim inq As Integer = GetInquiry()
        ' As in the other bridges, an inquiry value of 3 returns the default Result without
        ' creating any add-in object.
        If inq = 3 Then Return ret
        Dim objectName As String = "Revit.GARRILOR.MultiTag"
        Dim sourceFile As String = (GetType(UpdateMultiTagLightTypeSwitch).Assembly.Location).Replace("2023Bridge.dll", "2023AddIns.dll")
        Dim destFile As String
        Dim GG As New CommonRoutines()
        destFile = GG.GetNetworkPathForDll("2023AddIns.dll")
        GetFileUpdates(sourceFile, destFile)
        Dim asm As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(sourceFile)
        Dim hello As Object = asm.CreateInstance(objectName)
        Dim v As Object() = New Object(2) {}
        v(0) = revit
        ' "LightTypeSwitch" is passed verbatim in the second argument slot.
        v(1) = "LightTypeSwitch"
        v(2) = elements

        Dim res = hello.GetType().InvokeMember("Execute", System.Reflection.BindingFlags.InvokeMethod, Nothing, hello, v)
        ret = CInt(res)
        Return ret
    End Function
End Class


'This command calls a command provided by 2023Addins. We are doing this to avoid problems injuried by modification after license being prepared.
<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.NoCommandData)>
Public Class UpdateMultiTagLightCktSwitch
    Implements Autodesk.Revit.UI.IExternalCommand
    ''' <summary>
    ''' MultiTag bridge carrying the "LightCktSwitch" string.
    ''' </summary>
    Public Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute

        Dim ret As Result
        Dim inq As Integer = GetInquiry()
        If inq = 3 Then Return ret
        Dim objectName As String = "Revit.GARRILOR.MultiTag"
        Dim sourceFile As String = (GetType(UpdateMultiTagLightCktSwitch).Assembly.Location).Replace("2023Bridge.dll", "2023AddIns.dll")
        Dim destFile As String
        Dim GG As New CommonRoutines()
        destFile = GG.GetNetworkPathForDll("2023AddIns.dll")
        GetFileUpdates(sourceFile, destFile)
        ' LoadFrom throws if sourceFile does not exist or is not a valid assembly; nothing here
        ' catches that, so Revit receives the exception.
        Dim asm As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(sourceFile)
        Dim hello As Object = asm.CreateInstance(objectName)
        Dim v As Object() = New Object(2) {}
        v(0) = revit
        ' "LightCktSwitch" is passed verbatim in the second argument slot.
        v(1) = "LightCktSwitch"
        v(2) = elements

        Dim res = hello.GetType().InvokeMember("Execute", System.Reflection.BindingFlags.InvokeMethod, Nothing, hello, v)
        ret = CInt(res)
        Return ret

    End Function

End Class
'This command calls a command provided by 2023Addins. We are doing this to avoid problems injuried by modification after license being prepared.
<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.NoCommandData)>
Public Class UpdateMultiTagLightType
    Implements Autodesk.Revit.UI.IExternalCommand
    ''' <summary>
    ''' MultiTag bridge carrying the "LightType" string. It differs from
    ''' UpdateMultiTagLightTypeSwitch only in this literal, so the two must be kept apart when
    ''' editing.
    ''' </summary>
    Public Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute

        Dim ret As Result
        Dim inq As Integer = GetInquiry()
        If inq = 3 Then Return ret
        Dim objectName As String = "Revit.GARRILOR.MultiTag"
        Dim sourceFile As String = (GetType(UpdateMultiTagLightType).Assembly.Location).Replace("2023Bridge.dll", "2023AddIns.dll")
        Dim destFile As String
        Dim GG As New CommonRoutines()
        destFile = GG.GetNetworkPathForDll("2023AddIns.dll")
        GetFileUpdates(sourceFile, destFile)
        Dim asm As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(sourceFile)
        Dim hello As Object = asm.CreateInstance(objectName)
        Dim v As Object() = New Object(2) {}
        v(0) = revit
        ' "LightType" is passed verbatim; it is a prefix of "LightTypeSwitch", so the two strings
        ' are distinct values, not the same one.
        v(1) = "LightType"
        v(2) = elements

        Dim res = hello.GetType().InvokeMember("Execute", System.Reflection.BindingFlags.InvokeMethod, Nothing, hello, v)
        ret = CInt(res)
        Return ret

    End Function

End Class
''' <summary>
''' The five Create3DViews bridges that follow all target Revit.GARRILOR.Create3DViews and differ
''' only in the string in the second slot. This one sends an empty string, and none of them reads
''' message back.
''' </summary>
<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.NoCommandData)>
Public Class UpdateCreate3DViews
    Implements Autodesk.Revit.UI.IExternalCommand
    Public Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute

        Dim ret As Result
        Dim inq As Integer = GetInquiry()
        If inq = 3 Then Return ret
        ' Same target type as the next four bridges, so a rename in the add-in has to be mirrored
        ' in all five.
        Dim objectName As String = "Revit.GARRILOR.Create3DViews"
        Dim sourceFile As String = (GetType(UpdateCreate3DViews).Assembly.Location).Replace("2023Bridge.dll", "2023AddIns.dll")
        Dim destFile As String
        Dim GG As New CommonRoutines()
        destFile = GG.GetNetworkPathForDll("2023AddIns.dll")
        GetFileUpdates(sourceFile, destFile)
        Dim asm As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(sourceFile)
        Dim hello As Object = asm.CreateInstance(objectName)
        Dim v As Object() = New Object(2) {}
        v(0) = revit
        ' An empty string goes in place of message rather than any mode text; the caller's message
        ' is not forwarded.
        v(1) = ""
        v(2) = elements

        Dim res = hello.GetType().InvokeMember("Execute", System.Reflection.BindingFlags.InvokeMethod, Nothing, hello, v)
        ret = CInt(res)
        Return ret
    End Function
End Class

<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.NoCommandData)>
Public Class UpdateCreate3DViewsLevelOnly
    Implements Autodesk.Revit.UI.IExternalCommand
    ''' <summary>
    ''' Create3DViews bridge carrying the "LevelOnly" string.
    ''' </summary>
    Public Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute

        Dim ret As Result
        Dim inq As Integer = GetInquiry()
        ' Returning before LoadFrom means that, when the inquiry value is 3, 2023AddIns.dll is not
        ' loaded by this command.
        If inq = 3 Then Return ret
        Dim objectName As String = "Revit.GARRILOR.Create3DViews"
        Dim sourceFile As String = (GetType(UpdateCreate3DViewsLevelOnly).Assembly.Location).Replace("2023Bridge.dll", "2023AddIns.dll")
        Dim destFile As String
        Dim GG As New CommonRoutines()
        destFile = GG.GetNetworkPathForDll("2023AddIns.dll")
        GetFileUpdates(sourceFile, destFile)
        Dim asm As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(sourceFile)
        Dim hello As Object = asm.CreateInstance(objectName)
        Dim v As Object() = New Object(2) {}
        v(0) = revit
        ' "LevelOnly" replaces message in the argument array.
        v(1) = "LevelOnly"
        v(2) = elements

        Dim res = hello.GetType().InvokeMember("Execute", System.Reflection.BindingFlags.InvokeMethod, Nothing, hello, v)
        ret = CInt(res)
        Return ret
    End Function
End Class

<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.NoCommandData)>
Public Class UpdateCreate3DViewsDrawBoxShowCutPlane
    Implements Autodesk.Revit.UI.IExternalCommand
    ''' <summary>
    ''' Create3DViews bridge carrying the "DrawBox - ShowCutPlane" string.
    ''' </summary>
    Public Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        Dim ret As Result
        Dim inq As Integer = GetInquiry()
        If inq = 3 Then Return ret
        Dim objectName As String = "Revit.GARRILOR.Create3DViews"
        Dim sourceFile As String = (GetType(UpdateCreate3DViewsDrawBoxShowCutPlane).Assembly.Location).Replace("2023Bridge.dll", "2023AddIns.dll")
        Dim destFile As String
        Dim GG As New CommonRoutines()
        destFile = GG.GetNetworkPathForDll("2023AddIns.dll")
        GetFileUpdates(sourceFile, destFile)
        Dim asm As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(sourceFile)
        Dim hello As Object = asm.CreateInstance(objectName)
        Dim v As Object() = New Object(2) {}
        v(0) = revit
        ' The string is passed exactly as written, spaces and hyphen included.
        v(1) = "DrawBox - ShowCutPlane"
        v(2) = elements

        Dim res = hello.GetType().InvokeMember("Execute", System.Reflection.BindingFlags.InvokeMethod, Nothing, hello, v)
        ret = CInt(res)
        Return ret
    End Function
End Class
''' <summary>
''' Create3DViews bridge carrying the "DrawBox" string, which differs from the previous command's
''' literal only by the " - ShowCutPlane" suffix.
''' </summary>
<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.NoCommandData)>
Public Class UpdateCreate3DViewsDrawBox
    Implements Autodesk.Revit.UI.IExternalCommand
    Public Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute

        Dim ret As Result
        Dim inq As Integer = GetInquiry()
        If inq = 3 Then Return ret
        Dim objectName As String = "Revit.GARRILOR.Create3DViews"
        Dim sourceFile As String = (GetType(UpdateCreate3DViewsDrawBox).Assembly.Location).Replace("2023Bridge.dll", "2023AddIns.dll")
        Dim destFile As String
        Dim GG As New CommonRoutines()
        destFile = GG.GetNetworkPathForDll("2023AddIns.dll")
        GetFileUpdates(sourceFile, destFile)
        Dim asm As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(sourceFile)
        Dim hello As Object = asm.CreateInstance(objectName)
        Dim v As Object() = New Object(2) {}
        v(0) = revit
        ' "DrawBox" is passed verbatim in the second argument slot.
        v(1) = "DrawBox"
        v(2) = elements

        Dim res = hello.GetType().InvokeMember("Execute", System.Reflection.BindingFlags.InvokeMethod, Nothing, hello, v)
        ret = CInt(res)
        Return ret
    End Function
End Class
''' <summary>
''' Create3DViews bridge carrying the "SelectedItems" string.
''' </summary>
<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.NoCommandData)>
Public Class UpdateCreate3DViewsSelectedItems
    Implements Autodesk.Revit.UI.IExternalCommand
    Public Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute

        Dim ret As Result
        Dim inq As Integer = GetInquiry()
        If inq = 3 Then Return ret
        Dim objectName As String = "Revit.GARRILOR.Create3DViews"
        Dim sourceFile As String = (GetType(UpdateCreate3DViewsSelectedItems).Assembly.Location).Replace("2023Bridge.dll", "2023AddIns.dll")
        Dim destFile As String
        Dim GG As New CommonRoutines()
        destFile = GG.GetNetworkPathForDll("2023AddIns.dll")
        GetFileUpdates(sourceFile, destFile)
        Dim asm As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(sourceFile)
        Dim hello As Object = asm.CreateInstance(objectName)
        Dim v As Object() = New Object(2) {}
        v(0) = revit
        v(1) = "SelectedItems"
        ' The elements set Revit supplied is handed on as the third argument, exactly as in every
        ' other bridge.
        v(2) = elements

        Dim res = hello.GetType().InvokeMember("Execute", System.Reflection.BindingFlags.InvokeMethod, Nothing, hello, v)
        ' The invoked Execute's Result becomes this command's result without any further check.
        ret = CInt(res)
        Return ret
    End Function
End Class
''' <summary>
''' Create3DViews bridge carrying the "Ceiling" string; the sequence is otherwise identical to the
''' four before it.
''' </summary>
<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.NoCommandData)>
Public Class UpdateCreate3DViewsCeiling
    Implements Autodesk.Revit.UI.IExternalCommand
    Public Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute

        Dim ret As Result
        Dim inq As Integer = GetInquiry()
        If inq = 3 Then Return ret
        Dim objectName As String = "Revit.GARRILOR.Create3DViews"
        Dim sourceFile As String = (GetType(UpdateCreate3DViewsCeiling).Assembly.Location).Replace("2023Bridge.dll", "2023AddIns.dll")
        Dim destFile As String
        Dim GG As New CommonRoutines()
        destFile = GG.GetNetworkPathForDll("2023AddIns.dll")
        ' The network path from GetNetworkPathForDll is used only here; the assembly is always
        ' loaded from the local sourceFile.
        GetFileUpdates(sourceFile, destFile)
        Dim asm As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(sourceFile)
        Dim hello As Object = asm.CreateInstance(objectName)
        Dim v As Object() = New Object(2) {}
        v(0) = revit
        ' "Ceiling" replaces message; as with the other Create3DViews bridges, nothing is read
        ' back from v(1).
        v(1) = "Ceiling"
        v(2) = elements

        Dim res = hello.GetType().InvokeMember("Execute", System.Reflection.BindingFlags.InvokeMethod, Nothing, hello, v)
        ret = CInt(res)
        ' The integer value from the add-in is returned to Revit as this command's Result.
        Return ret
    End Function
End Class
