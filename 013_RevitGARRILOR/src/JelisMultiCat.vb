Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
#Region "ShowCurrentSelectionInformation"
''' <summary>
''' Revit external command that does no work of its own: each run relays Revit's call to the
''' ShowSelection command class inside the add-ins assembly that sits beside this bridge assembly.
''' Transaction Manual means Revit opens no transaction around Execute, so any model change must
''' come from a transaction the called command opens itself. The class keeps no fields, so nothing
''' carries over between runs.
''' </summary>
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)>
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)>
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)>
Public Class UpdateShowSelection
    Implements IExternalCommand

    ''' <summary>
    ''' Steps, in order: ask GetInquiry and stop early on 3; otherwise refresh the local add-ins
    ''' file against its network copy, load it, create the target command by full type name, call
    ''' its Execute by reflection with the same three arguments, and return its result and message.
    ''' </summary>
    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String,
        ByVal elements As ElementSet) As Result _
        Implements IExternalCommand.Execute

        Dim fileInquiry As Integer
        ' GetInquiry runs on every call, before any path is built, so its answer alone decides
        ' whether the add-ins file is touched at all.
        fileInquiry = FileRoutines.GetInquiry()

        ' A result of 3 ends the command with Succeeded, with no file update, no assembly load and
        ' no call into the add-ins code. Revit sees a normal finish. Any other value, including 0
        ' or a negative number, takes the loading path below.
        If fileInquiry = 3 Then
            Return Result.Succeeded
        Else
            ' Full type name, namespace included, that CreateInstance looks up in the loaded
            ' add-ins assembly. It must match the class there exactly, case included, or no
            ' instance is created.
            Dim addInNameOnly As String = "Revit.GARRILOR.ShowSelection"
            ' Builds the add-ins path from the location this bridge assembly was loaded from. For
            ' example, C:\Tools\2022Bridge.dll becomes C:\Tools\2022AddIns.dll. String.Replace is
            ' case-sensitive, so if the location does not contain that exact text, the path comes
            ' back unchanged.
            Dim addInNameAndPath As String = GetType(UpdateShowSelection).Assembly.Location.Replace("2022Bridge.dll", "2022AddIns.dll")
            Dim addInNetworkPath As String

            Dim newCommonRoutines As New CommonRoutines
            ' The same file name is used for the network lookup, so the local path and the network
            ' path both name the one assembly file.
            addInNetworkPath = newCommonRoutines.GetNetworkPathForDll("2022AddIns.dll")
            ' Runs before LoadFrom, so whatever this call does to the local file is finished
            ' before that file is loaded into the Revit process.
            FileRoutines.GetFileUpdates(addInNameAndPath, addInNetworkPath)

            ' LoadFrom returns the assembly already loaded when the same path was loaded earlier
            ' in this process. All commands here that resolve to the same path therefore share one
            ' loaded copy.
            Dim addin__1 As Reflection.Assembly = Reflection.Assembly.LoadFrom(addInNameAndPath)
            ' CreateInstance uses the type's public parameterless constructor. It returns Nothing
            ' when no type of that name exists, in which case the GetType call below throws
            ' instead of producing a Result.
            Dim revCmdInstance As Object = addin__1.CreateInstance(addInNameOnly)
            ' New Object(2) sets the upper bound to 2, which gives exactly three slots. They
            ' follow the order of the target's Execute parameters: command data, message, element
            ' set.
            Dim myParameters As Object() = New Object(2) {}
            myParameters(0) = revit
            ' The caller's message goes in unchanged, so the target starts from the text Revit
            ' supplied.
            myParameters(1) = message
            ' ElementSet is a reference type. Elements the target adds to it are the ones Revit
            ' highlights when the result is Failed.
            myParameters(2) = elements

            Dim returnValue As Result = Result.Failed
            ' InvokeMember calls Execute by name. Because the target's message parameter is ByRef,
            ' reflection writes its final value back into myParameters(1). The boxed return value
            ' is unboxed to Result, so the target's Succeeded, Cancelled or Failed becomes this
            ' command's result.
            returnValue = CType(revCmdInstance.[GetType]().InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, revCmdInstance, myParameters), Result)
            ' Copies the target's message back into this ByRef parameter. Revit shows that message
            ' to the user when the result is Failed. Without this line, the target's error text
            ' would be lost.
            message = CStr(myParameters(1))
            Return returnValue
        End If
    End Function
End Class
#End Region

#Region "UpdateCktNameAndRating"
''' <summary>
''' Same relay pattern as UpdateShowSelection, aimed at the CktNameAndRating class. The message
''' travels both ways through slot 1 of the argument array.
''' </summary>
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)>
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)>
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)>
Public Class UpdateCktNameAndRating
    Implements IExternalCommand

    ''' <summary>
    ''' Returns whatever the target's Execute returns, or Succeeded without loading anything when
    ''' GetInquiry gives 3.
    ''' </summary>
    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String,
        ByVal elements As ElementSet) As Result _
        Implements IExternalCommand.Execute

        Dim fileInquiry As Integer
        fileInquiry = FileRoutines.GetInquiry()

        ' On 3 the add-ins file is neither refreshed nor loaded on this run.
        If fileInquiry = 3 Then
            Return Result.Succeeded
        Else
            Dim addInNameOnly As String = "Revit.GARRILOR.CktNameAndRating"
            ' The path is derived from this class's own assembly location, with the same
            ' case-sensitive text swap as the other commands.
            Dim addInNameAndPath As String = GetType(UpdateCktNameAndRating).Assembly.Location.Replace("2022Bridge.dll", "2022AddIns.dll")
            Dim addInNetworkPath As String

            Dim newCommonRoutines As New CommonRoutines
            addInNetworkPath = newCommonRoutines.GetNetworkPathForDll("2022AddIns.dll")
            ' The local path and the network path are both passed, so the local file can be
            ' checked against the network copy before it is loaded.
            FileRoutines.GetFileUpdates(addInNameAndPath, addInNetworkPath)

            Dim addin__1 As Reflection.Assembly = Reflection.Assembly.LoadFrom(addInNameAndPath)
            ' The type name must exist in the add-ins assembly, or the reflection call below
            ' fails.
            Dim revCmdInstance As Object = addin__1.CreateInstance(addInNameOnly)
            Dim myParameters As Object() = New Object(2) {}
            myParameters(0) = revit
            myParameters(1) = message
            myParameters(2) = elements

            Dim returnValue As Result = Result.Failed
            returnValue = CType(revCmdInstance.[GetType]().InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, revCmdInstance, myParameters), Result)
            ' The target's final message text is returned to Revit here.
            message = CStr(myParameters(1))
            Return returnValue
        End If
    End Function
End Class
#End Region

#Region "UpdateFamilyParamScheduler"
''' <summary>
''' Relay to the FamilyParamScheduler class. Unlike the message-passing commands, this one sends a
''' fixed text in the message slot and ignores what comes back there.
''' </summary>
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)>
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)>
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)>
Public Class UpdateFamilyParamScheduler
    Implements IExternalCommand

    ''' <summary>
    ''' The result comes only from the target's Execute, or is Succeeded when GetInquiry gives 3.
    ''' </summary>
    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String,
        ByVal elements As ElementSet) As Result _
        Implements IExternalCommand.Execute

        Dim fileInquiry As Integer
        fileInquiry = FileRoutines.GetInquiry()

        ' Early exit on 3 with no load and no call.
        If fileInquiry = 3 Then
            Return Result.Succeeded
        Else
            Dim addInNameOnly As String = "Revit.GARRILOR.FamilyParamScheduler"
            ' Same bridge-to-add-ins path swap, so both files must sit in the same folder.
            Dim addInNameAndPath As String = GetType(UpdateFamilyParamScheduler).Assembly.Location.Replace("2022Bridge.dll", "2022AddIns.dll")
            Dim addInNetworkPath As String

            Dim newCommonRoutines As New CommonRoutines
            addInNetworkPath = newCommonRoutines.GetNetworkPathForDll("2022AddIns.dll")
            ' The local add-ins file is refreshed before it is loaded, as in the other commands.
            FileRoutines.GetFileUpdates(addInNameAndPath, addInNetworkPath)

            Dim addin__1 As Reflection.Assembly = Reflection.Assembly.LoadFrom(addInNameAndPath)
            Dim revCmdInstance As Object = addin__1.CreateInstance(addInNameOnly)
            Dim myParameters As Object() = New Object(2) {}
            myParameters(0) = revit
            ' The target receives the literal "RFProjects" as its message argument, in place of
            ' the text Revit passed in.
            myParameters(1) = "RFProjects"
            myParameters(2) = elements

            Dim returnValue As Result = Result.Failed
            ' myParameters(1) is not read back afterwards. Anything the target writes there never
            ' reaches Revit, which shows the caller's own message on Failed.
            returnValue = CType(revCmdInstance.[GetType]().InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, revCmdInstance, myParameters), Result)
            Return returnValue
        End If
    End Function
End Class
#End Region

#Region "UpdateModelExport"
''' <summary>
''' Relay to the ModelExport class with the same fixed "RFProjects" message argument. The target's
''' returned message is dropped.
''' </summary>
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)>
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)>
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)>
Public Class UpdateModelExport
    Implements IExternalCommand

    ''' <summary>
    ''' Succeeded on inquiry 3; otherwise the target's own result.
    ''' </summary>
    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String,
        ByVal elements As ElementSet) As Result _
        Implements IExternalCommand.Execute

        Dim fileInquiry As Integer
        fileInquiry = FileRoutines.GetInquiry()

        ' A result of 3 skips loading and calling the target.
        If fileInquiry = 3 Then
            Return Result.Succeeded
        Else
            Dim addInNameOnly As String = "Revit.GARRILOR.ModelExport"
            ' The path swap depends on this assembly's file name containing the exact text
            ' 2022Bridge.dll.
            Dim addInNameAndPath As String = GetType(UpdateModelExport).Assembly.Location.Replace("2022Bridge.dll", "2022AddIns.dll")
            Dim addInNetworkPath As String

            Dim newCommonRoutines As New CommonRoutines
            addInNetworkPath = newCommonRoutines.GetNetworkPathForDll("2022AddIns.dll")
            FileRoutines.GetFileUpdates(addInNameAndPath, addInNetworkPath)

            Dim addin__1 As Reflection.Assembly = Reflection.Assembly.LoadFrom(addInNameAndPath)
            ' Nothing is returned here if the type name is absent from the add-ins assembly.
            Dim revCmdInstance As Object = addin__1.CreateInstance(addInNameOnly)
            Dim myParameters As Object() = New Object(2) {}
            myParameters(0) = revit
            ' Fixed literal in the message slot; the caller's message is not forwarded.
            myParameters(1) = "RFProjects"
            myParameters(2) = elements

            Dim returnValue As Result = Result.Failed
            ' The result is passed back as is. The message parameter keeps the caller's text
            ' because slot 1 is not copied back.
            returnValue = CType(revCmdInstance.[GetType]().InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, revCmdInstance, myParameters), Result)
            Return returnValue
        End If
    End Function
End Class
#End Region

#Region "UpdateElementTag"
''' <summary>
''' Relay to the ElementTag class. The message handling matches ModelExport: "RFProjects" goes in,
''' and nothing is read back.
''' </summary>
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)>
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)>
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)>
Public Class UpdateElementTag
    Implements IExternalCommand

    ''' <summary>
    ''' The target's result is returned unchanged, or Succeeded on inquiry 3.
    ''' </summary>
    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String,
        ByVal elements As ElementSet) As Result _
        Implements IExternalCommand.Execute

        Dim fileInquiry As Integer
        fileInquiry = FileRoutines.GetInquiry()

        ' Returns before any file update or load when GetInquiry gives 3.
        If fileInquiry = 3 Then
            Return Result.Succeeded
        Else
            Dim addInNameOnly As String = "Revit.GARRILOR.ElementTag"
            Dim addInNameAndPath As String = GetType(UpdateElementTag).Assembly.Location.Replace("2022Bridge.dll", "2022AddIns.dll")
            Dim addInNetworkPath As String

            Dim newCommonRoutines As New CommonRoutines
            addInNetworkPath = newCommonRoutines.GetNetworkPathForDll("2022AddIns.dll")
            ' Must stay ahead of LoadFrom so the loaded file is the one just processed.
            FileRoutines.GetFileUpdates(addInNameAndPath, addInNetworkPath)

            Dim addin__1 As Reflection.Assembly = Reflection.Assembly.LoadFrom(addInNameAndPath)
            Dim revCmdInstance As Object = addin__1.CreateInstance(addInNameOnly)
            Dim myParameters As Object() = New Object(2) {}
            myParameters(0) = revit
            ' The target sees "RFProjects" as its message argument.
            myParameters(1) = "RFProjects"
            myParameters(2) = elements

            Dim returnValue As Result = Result.Failed
            ' Only the Result crosses back; message text set by the target is discarded.
            returnValue = CType(revCmdInstance.[GetType]().InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, revCmdInstance, myParameters), Result)
            Return returnValue
        End If
    End Function
End Class
#End Region

#Region "UpdateFreeMove"
''' <summary>
''' Relay to the FreeMove class. Like ShowSelection, it forwards the caller's message and copies the
''' target's message back.
''' </summary>
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)>
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)>
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)>
Public Class UpdateFreeMove
    Implements IExternalCommand

    ''' <summary>
    ''' Returns the target's result along with its final message, or Succeeded on inquiry 3.
    ''' </summary>
    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String,
        ByVal elements As ElementSet) As Result _
        Implements IExternalCommand.Execute

        Dim fileInquiry As Integer
        fileInquiry = FileRoutines.GetInquiry()

        ' Early Succeeded on 3, without touching the add-ins file.
        If fileInquiry = 3 Then
            Return Result.Succeeded
        Else
            Dim addInNameOnly As String = "Revit.GARRILOR.FreeMove"
            Dim addInNameAndPath As String = GetType(UpdateFreeMove).Assembly.Location.Replace("2022Bridge.dll", "2022AddIns.dll")
            Dim addInNetworkPath As String

            Dim newCommonRoutines As New CommonRoutines
            addInNetworkPath = newCommonRoutines.GetNetworkPathForDll("2022AddIns.dll")
            ' Update step for the local add-ins file, run before loading it.
            FileRoutines.GetFileUpdates(addInNameAndPath, addInNetworkPath)

            Dim addin__1 As Reflection.Assembly = Reflection.Assembly.LoadFrom(addInNameAndPath)
            Dim revCmdInstance As Object = addin__1.CreateInstance(addInNameOnly)
            Dim myParameters As Object() = New Object(2) {}
            myParameters(0) = revit
            ' The caller's message is forwarded so the target can read and replace it.
            myParameters(1) = message
            myParameters(2) = elements

            Dim returnValue As Result = Result.Failed
            returnValue = CType(revCmdInstance.[GetType]().InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, revCmdInstance, myParameters), Result)
            ' Copying back is what makes the target's failure text visible in Revit.
            message = CStr(myParameters(1))
            Return returnValue
        End If
    End Function
End Class
#End Region

#Region "UpdateCircuitTagForSchedule"
''' <summary>
''' Relay to the CircuitTagForSchedule class, with the message passed both ways.
''' </summary>
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)>
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)>
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)>
Public Class UpdateCircuitTagForSchedule
    Implements IExternalCommand

    ''' <summary>
    ''' The same three arguments Revit supplied are handed on in the same order.
    ''' </summary>
    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String,
        ByVal elements As ElementSet) As Result _
        Implements IExternalCommand.Execute

        Dim fileInquiry As Integer
        fileInquiry = FileRoutines.GetInquiry()

        ' Inquiry value 3 means no relay on this run.
        If fileInquiry = 3 Then
            Return Result.Succeeded
        Else
            Dim addInNameOnly As String = "Revit.GARRILOR.CircuitTagForSchedule"
            Dim addInNameAndPath As String = GetType(UpdateCircuitTagForSchedule).Assembly.Location.Replace("2022Bridge.dll", "2022AddIns.dll")
            Dim addInNetworkPath As String

            Dim newCommonRoutines As New CommonRoutines
            addInNetworkPath = newCommonRoutines.GetNetworkPathForDll("2022AddIns.dll")
            ' The network path comes from GetNetworkPathForDll for the same file name used in the
            ' local path.
            FileRoutines.GetFileUpdates(addInNameAndPath, addInNetworkPath)

            Dim addin__1 As Reflection.Assembly = Reflection.Assembly.LoadFrom(addInNameAndPath)
            ' The instance is created fresh on each run, so no state survives between invocations
            ' in this relay.
            Dim revCmdInstance As Object = addin__1.CreateInstance(addInNameOnly)
            Dim myParameters As Object() = New Object(2) {}
            myParameters(0) = revit
            myParameters(1) = message
            myParameters(2) = elements

            Dim returnValue As Result = Result.Failed
            returnValue = CType(revCmdInstance.[GetType]().InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, revCmdInstance, myParameters), Result)
            ' Hands the target's message back through this command's ByRef parameter.
            message = CStr(myParameters(1))
            Return returnValue
        End If
    End Function
End Class
#End Region

#Region "UpdateRaytraceMoveToClosestWall"
''' <summary>
''' Relay to the RaytraceMoveToClosestWall class, with the message passed both ways.
''' </summary>
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)>
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)>
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)>
Public Class UpdateRaytraceMoveToClosestWall
    Implements IExternalCommand

    ''' <summary>
    ''' Succeeded on inquiry 3; otherwise the result and message come from the target.
    ''' </summary>
    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String,
        ByVal elements As ElementSet) As Result _
        Implements IExternalCommand.Execute

        Dim fileInquiry As Integer
        fileInquiry = FileRoutines.GetInquiry()

        ' Returns before any reflection work when GetInquiry gives 3.
        If fileInquiry = 3 Then
            Return Result.Succeeded
        Else
            Dim addInNameOnly As String = "Revit.GARRILOR.RaytraceMoveToClosestWall"
            Dim addInNameAndPath As String = GetType(UpdateRaytraceMoveToClosestWall).Assembly.Location.Replace("2022Bridge.dll", "2022AddIns.dll")
            Dim addInNetworkPath As String

            Dim newCommonRoutines As New CommonRoutines
            addInNetworkPath = newCommonRoutines.GetNetworkPathForDll("2022AddIns.dll")
            ' Runs before the assembly is loaded, so the load reads the file as left by this call.
            FileRoutines.GetFileUpdates(addInNameAndPath, addInNetworkPath)

            Dim addin__1 As Reflection.Assembly = Reflection.Assembly.LoadFrom(addInNameAndPath)
            Dim revCmdInstance As Object = addin__1.CreateInstance(addInNameOnly)
            Dim myParameters As Object() = New Object(2) {}
            myParameters(0) = revit
            myParameters(1) = message
            myParameters(2) = elements

            Dim returnValue As Result = Result.Failed
            ' Reflection writes the target's ByRef message into slot 1 before this line returns.
            returnValue = CType(revCmdInstance.[GetType]().InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, revCmdInstance, myParameters), Result)
            ' Copies that slot back so Revit gets the target's message.
            message = CStr(myParameters(1))
            Return returnValue
        End If
    End Function
End Class
#End Region

#Region "UpdateRaytraceElementCreatorSub"
''' <summary>
''' Relay to the RaytraceElementCreatorSub class, with the message passed both ways.
''' </summary>
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)>
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)>
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)>
Public Class UpdateRaytraceElementCreatorSub
    Implements IExternalCommand

    ''' <summary>
    ''' Hands Revit's arguments to the target and returns its outcome.
    ''' </summary>
    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String,
        ByVal elements As ElementSet) As Result _
        Implements IExternalCommand.Execute

        Dim fileInquiry As Integer
        fileInquiry = FileRoutines.GetInquiry()

        ' Succeeded with no load on inquiry 3.
        If fileInquiry = 3 Then
            Return Result.Succeeded
        Else

            Dim addInNameOnly As String = "Revit.GARRILOR.RaytraceElementCreatorSub"
            Dim addInNameAndPath As String = GetType(UpdateRaytraceElementCreatorSub).Assembly.Location.Replace("2022Bridge.dll", "2022AddIns.dll")
            Dim addInNetworkPath As String

            Dim newCommonRoutines As New CommonRoutines
            addInNetworkPath = newCommonRoutines.GetNetworkPathForDll("2022AddIns.dll")
            ' Local file update against the network copy, done before LoadFrom.
            FileRoutines.GetFileUpdates(addInNameAndPath, addInNetworkPath)

            Dim addin__1 As Reflection.Assembly = Reflection.Assembly.LoadFrom(addInNameAndPath)
            Dim revCmdInstance As Object = addin__1.CreateInstance(addInNameOnly)
            Dim myParameters As Object() = New Object(2) {}
            myParameters(0) = revit
            myParameters(1) = message
            ' The same ElementSet instance goes through, so the target's additions are visible to
            ' Revit.
            myParameters(2) = elements

            Dim returnValue As Result = Result.Failed
            returnValue = CType(revCmdInstance.[GetType]().InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, revCmdInstance, myParameters), Result)
            ' The target's message replaces the caller's text here.
            message = CStr(myParameters(1))
            Return returnValue
        End If
    End Function
End Class
#End Region

#Region "UpdateOpenSelectedLink"
''' <summary>
''' Relay to the OpenSelectedLink class, with the message passed both ways. From here on, the
''' add-ins file name is spelled 2022Addins.dll.
''' </summary>
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)>
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)>
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)>
Public Class UpdateOpenSelectedLink
    Implements IExternalCommand

    ''' <summary>
    ''' The result comes from the target's Execute, or is Succeeded on inquiry 3.
    ''' </summary>
    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String,
        ByVal elements As ElementSet) As Result _
        Implements IExternalCommand.Execute

        Dim fileInquiry As Integer
        fileInquiry = FileRoutines.GetInquiry()

        ' Nothing is loaded on this run when GetInquiry gives 3.
        If fileInquiry = 3 Then
            Return Result.Succeeded
        Else

            Dim addInNameOnly As String = "Revit.GARRILOR.OpenSelectedLink"
            ' Windows file names are case-insensitive, so 2022Addins.dll names the same file on
            ' disk as 2022AddIns.dll. The text being replaced is still matched case-sensitively.
            Dim addInNameAndPath As String = GetType(UpdateOpenSelectedLink).Assembly.Location.Replace("2022Bridge.dll", "2022Addins.dll")
            Dim addInNetworkPath As String

            Dim newCommonRoutines As New CommonRoutines
            ' The network lookup uses the same spelling as the local path above.
            addInNetworkPath = newCommonRoutines.GetNetworkPathForDll("2022Addins.dll")
            FileRoutines.GetFileUpdates(addInNameAndPath, addInNetworkPath)

            Dim addin__1 As Reflection.Assembly = Reflection.Assembly.LoadFrom(addInNameAndPath)
            Dim revCmdInstance As Object = addin__1.CreateInstance(addInNameOnly)
            Dim myParameters As Object() = New Object(2) {}
            myParameters(0) = revit
            myParameters(1) = message
            myParameters(2) = elements

            Dim returnValue As Result = Result.Failed
            returnValue = CType(revCmdInstance.[GetType]().InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, revCmdInstance, myParameters), Result)
            ' Returns the target's message to Revit through the ByRef parameter.
            message = CStr(myParameters(1))
            Return returnValue
        End If
    End Function
End Class
#End Region

#Region "UpdateReloadCADLink"
''' <summary>
''' Relay to the ReloadCADLink class, with the message passed both ways.
''' </summary>
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)>
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)>
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)>
Public Class UpdateReloadCADLink
    Implements IExternalCommand

    ''' <summary>
    ''' Hands off to the target and returns its result and message.
    ''' </summary>
    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String,
        ByVal elements As ElementSet) As Result _
        Implements IExternalCommand.Execute

        Dim fileInquiry As Integer
        fileInquiry = FileRoutines.GetInquiry()

        ' Early Succeeded on inquiry 3.
        If fileInquiry = 3 Then
            Return Result.Succeeded
        Else

            Dim addInNameOnly As String = "Revit.GARRILOR.ReloadCADLink"
            Dim addInNameAndPath As String = GetType(UpdateReloadCADLink).Assembly.Location.Replace("2022Bridge.dll", "2022Addins.dll")
            Dim addInNetworkPath As String

            Dim newCommonRoutines As New CommonRoutines
            addInNetworkPath = newCommonRoutines.GetNetworkPathForDll("2022Addins.dll")
            ' The file update comes before loading, as in every relay here.
            FileRoutines.GetFileUpdates(addInNameAndPath, addInNetworkPath)

            Dim addin__1 As Reflection.Assembly = Reflection.Assembly.LoadFrom(addInNameAndPath)
            Dim revCmdInstance As Object = addin__1.CreateInstance(addInNameOnly)
            Dim myParameters As Object() = New Object(2) {}
            myParameters(0) = revit
            myParameters(1) = message
            myParameters(2) = elements

            Dim returnValue As Result = Result.Failed
            returnValue = CType(revCmdInstance.[GetType]().InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, revCmdInstance, myParameters), Result)
            ' The target's final message text goes back to Revit.
            message = CStr(myParameters(1))
            Return returnValue
        End If
    End Function
End Class
#End Region

#Region "UpdateOtherTool2"
''' <summary>
''' Relay to the OtherTool2 class, with the message passed both ways.
''' </summary>
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)>
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)>
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)>
Public Class UpdateOtherTool2
    Implements IExternalCommand

    ''' <summary>
    ''' Returns the target's result and message, or Succeeded on inquiry 3.
    ''' </summary>
    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String,
        ByVal elements As ElementSet) As Result _
        Implements IExternalCommand.Execute

        Dim fileInquiry As Integer
        fileInquiry = FileRoutines.GetInquiry()

        ' A result of 3 means no file update and no call.
        If fileInquiry = 3 Then
            Return Result.Succeeded
        Else

            Dim addInNameOnly As String = "Revit.GARRILOR.OtherTool2"
            Dim addInNameAndPath As String = GetType(UpdateOtherTool2).Assembly.Location.Replace("2022Bridge.dll", "2022Addins.dll")
            Dim addInNetworkPath As String

            Dim newCommonRoutines As New CommonRoutines
            addInNetworkPath = newCommonRoutines.GetNetworkPathForDll("2022Addins.dll")
            ' Refreshes the local add-ins file before it is loaded.
            FileRoutines.GetFileUpdates(addInNameAndPath, addInNetworkPath)

            Dim addin__1 As Reflection.Assembly = Reflection.Assembly.LoadFrom(addInNameAndPath)
            Dim revCmdInstance As Object = addin__1.CreateInstance(addInNameOnly)
            Dim myParameters As Object() = New Object(2) {}
            myParameters(0) = revit
            myParameters(1) = message
            myParameters(2) = elements

            Dim returnValue As Result = Result.Failed
            returnValue = CType(revCmdInstance.[GetType]().InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, revCmdInstance, myParameters), Result)
            ' The ByRef message is copied back from slot 1.
            message = CStr(myParameters(1))
            Return returnValue
        End If
    End Function
End Class
#End Region

#Region "UpdateSetRevitIniValues"
''' <summary>
''' Relay to the SetRevitIniValues class, with the message passed both ways.
''' </summary>
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)>
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)>
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)>
Public Class UpdateSetRevitIniValues
    Implements IExternalCommand

    ''' <summary>
    ''' Returns whatever the target returns, or Succeeded on inquiry 3.
    ''' </summary>
    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String,
        ByVal elements As ElementSet) As Result _
         Implements IExternalCommand.Execute


        Dim fileInquiry As Integer
        fileInquiry = FileRoutines.GetInquiry()

        ' No relay on inquiry 3.
        If fileInquiry = 3 Then
            Return Result.Succeeded
        Else
            Dim addInNameOnly As String = "Revit.GARRILOR.SetRevitIniValues"
            Dim addInNameAndPath As String = GetType(UpdateSetRevitIniValues).Assembly.Location.Replace("2022Bridge.dll", "2022Addins.dll")
            Dim addInNetworkPath As String

            Dim newCommonRoutines As New CommonRoutines
            addInNetworkPath = newCommonRoutines.GetNetworkPathForDll("2022Addins.dll")
            ' The local file is processed before LoadFrom reads it.
            FileRoutines.GetFileUpdates(addInNameAndPath, addInNetworkPath)

            Dim addin__1 As Reflection.Assembly = Reflection.Assembly.LoadFrom(addInNameAndPath)
            Dim revCmdInstance As Object = addin__1.CreateInstance(addInNameOnly)
            Dim myParameters As Object() = New Object(2) {}
            myParameters(0) = revit
            myParameters(1) = message
            myParameters(2) = elements

            Dim returnValue As Result = Result.Failed
            returnValue = CType(revCmdInstance.[GetType]().InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, revCmdInstance, myParameters), Result)
            ' The target's message flows back to Revit here.
            message = CStr(myParameters(1))
            Return returnValue
        End If
    End Function
End Class
#End Region

#Region "UpdateCreateViewsAndSheets"
''' <summary>
''' Relay to the CreateViewsAndSheets class. A fixed message argument goes in, and nothing is read
''' back.
''' </summary>
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)>
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)>
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)>
Public Class UpdateCreateViewsAndSheets
    Implements IExternalCommand

    ''' <summary>
    ''' The result is the target's, or Succeeded on inquiry 3.
    ''' </summary>
    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String,
        ByVal elements As ElementSet) As Result _
         Implements IExternalCommand.Execute


        Dim fileInquiry As Integer
        fileInquiry = FileRoutines.GetInquiry()

        ' Early exit on 3 with no load.
        If fileInquiry = 3 Then
            Return Result.Succeeded
        Else
            Dim addInNameOnly As String = "Revit.GARRILOR.CreateViewsAndSheets"
            ' UpdateOtherTool2 is declared in this same assembly, so its Assembly.Location is the
            ' same path this class's own type would give.
            Dim addInNameAndPath As String = GetType(UpdateOtherTool2).Assembly.Location.Replace("2022Bridge.dll", "2022Addins.dll")
            Dim addInNetworkPath As String

            Dim newCommonRoutines As New CommonRoutines
            addInNetworkPath = newCommonRoutines.GetNetworkPathForDll("2022Addins.dll")
            FileRoutines.GetFileUpdates(addInNameAndPath, addInNetworkPath)

            Dim addin__1 As Reflection.Assembly = Reflection.Assembly.LoadFrom(addInNameAndPath)
            Dim revCmdInstance As Object = addin__1.CreateInstance(addInNameOnly)
            Dim myParameters As Object() = New Object(2) {}
            myParameters(0) = revit
            ' The target receives the literal "DLRUD" as its message argument.
            myParameters(1) = "DLRUD"
            myParameters(2) = elements

            Dim returnValue As Result = Result.Failed
            ' Slot 1 is not read back, so the caller's message stays as Revit supplied it.
            returnValue = CType(revCmdInstance.[GetType]().InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, revCmdInstance, myParameters), Result)
            Return returnValue
        End If
    End Function
End Class
#End Region

#Region "DXL"
''' <summary>
''' Relay to the DXL class, passing the same "DLRUD" literal as CreateViewsAndSheets and dropping
''' the returned message.
''' </summary>
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)>
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)>
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)>
Public Class UpdateDXL
    Implements IExternalCommand

    ''' <summary>
    ''' Returns the target's result, or Succeeded on inquiry 3.
    ''' </summary>
    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String,
        ByVal elements As ElementSet) As Result _
         Implements IExternalCommand.Execute


        Dim fileInquiry As Integer
        fileInquiry = FileRoutines.GetInquiry()

        ' On 3, nothing is loaded or called.
        If fileInquiry = 3 Then
            Return Result.Succeeded
        Else
            Dim addInNameOnly As String = "Revit.GARRILOR.DXL"
            Dim addInNameAndPath As String = GetType(UpdateDXL).Assembly.Location.Replace("2022Bridge.dll", "2022Addins.dll")
            Dim addInNetworkPath As String

            Dim newCommonRoutines As New CommonRoutines
            addInNetworkPath = newCommonRoutines.GetNetworkPathForDll("2022Addins.dll")
            ' Runs before LoadFrom so the load reads the file as left by this call.
            FileRoutines.GetFileUpdates(addInNameAndPath, addInNetworkPath)

            Dim addin__1 As Reflection.Assembly = Reflection.Assembly.LoadFrom(addInNameAndPath)
            Dim revCmdInstance As Object = addin__1.CreateInstance(addInNameOnly)
            Dim myParameters As Object() = New Object(2) {}
            myParameters(0) = revit
            ' Fixed literal in the message slot instead of the caller's text.
            myParameters(1) = "DLRUD"
            myParameters(2) = elements

            Dim returnValue As Result = Result.Failed
            ' Only the Result is taken from the target.
            returnValue = CType(revCmdInstance.[GetType]().InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, revCmdInstance, myParameters), Result)
            Return returnValue
        End If
    End Function
End Class
#End Region

#Region "UpdatePLinker"
''' <summary>
''' Relay to the PLinker class. Unlike every other command here, it always updates, loads and calls
''' the target, and uses the inquiry result only to choose the message argument.
''' </summary>
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)>
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)>
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)>
Public Class UpdatePLinker
    Implements IExternalCommand
    ''' <summary>
    ''' Never returns early: the add-ins file is refreshed and loaded even when GetInquiry gives 3.
    ''' </summary>
    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result _
        Implements IExternalCommand.Execute

        Dim fileInquiry As Integer
        ' The value is kept until the message slot is filled below, so it shapes only what the
        ' target receives.
        fileInquiry = FileRoutines.GetInquiry()

        Dim addInNameOnly As String = "Revit.GARRILOR.PLinker"
        Dim addInNameAndPath As String = GetType(UpdatePLinker).Assembly.Location.Replace("2022Bridge.dll", "2022Addins.dll")
        Dim addInNetworkPath As String

        Dim newCommonRoutines As New CommonRoutines
        addInNetworkPath = newCommonRoutines.GetNetworkPathForDll("2022Addins.dll")
        ' Runs on every call here, including inquiry 3, which the other commands skip.
        FileRoutines.GetFileUpdates(addInNameAndPath, addInNetworkPath)

        Dim addin__1 As Reflection.Assembly = Reflection.Assembly.LoadFrom(addInNameAndPath)
        Dim revCmdInstance As Object = addin__1.CreateInstance(addInNameOnly)
        Dim myParameters As Object() = New Object(2) {}
        myParameters(0) = revit
        ' Inquiry 3 sends "UpdateOnly" as the message argument; any other value sends
        ' "RFProjects". The target's Execute tells the two runs apart by this text.
        If fileInquiry = 3 Then
            myParameters(1) = "UpdateOnly"
        Else
            myParameters(1) = "RFProjects"
        End If
        myParameters(2) = elements

        Dim returnValue As Result = Result.Failed
        ' The target's result is returned as is, and its message is not copied back, so the
        ' caller's message stays unchanged.
        returnValue = CType(revCmdInstance.[GetType]().InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, revCmdInstance, myParameters), Result)
        Return returnValue
    End Function
End Class
#End Region
