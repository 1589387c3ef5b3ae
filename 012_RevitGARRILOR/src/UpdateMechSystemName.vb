' Sixteen Revit external commands act as thin forwarders: each one, when run, finds a companion
' add-in assembly beside its own DLL, loads it with reflection, creates a named command class from
' it and calls that class's Execute, returning the Result it produces. Every Execute follows the
' same fixed path: FileRoutines.GetInquiry may end the run early, CommonRoutines supplies a
' network path, FileRoutines.GetFileUpdates receives the local and network paths, and only then is
' the assembly loaded and invoked. Several classes target the same command class and differ only
' in the string they place in the message slot of the forwarded call, so that string is all that
' separates them. No state is shared between the classes or between runs; each call builds its own
' CommonRoutines, assembly reference and command instance.
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

''' <summary>
''' Revit reads these attributes from this class, not from the forwarded target, because the target
''' is reached only through reflection; with manual transaction mode Revit opens no transaction
''' around the command, so any model changes must be wrapped in transactions by the code that
''' Execute ends up calling.
''' </summary>
<Autodesk.Revit.Attributes.Transaction(Attributes.TransactionMode.Manual),
 Autodesk.Revit.Attributes.Regeneration(Attributes.RegenerationOption.Manual),
 Autodesk.Revit.Attributes.Journaling(Attributes.JournalingMode.NoCommandData)>
Public Class UpdateMultiTagMechHex : Implements IExternalCommand

    ''' <summary>
    ''' Revit's own message argument is not forwarded here; its slot in the forwarded call carries
    ''' the fixed variant name instead, and nothing is written back to message before returning.
    ''' </summary>
    Public Function Execute(revit As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        'Load common paths
        Dim inquiry As Integer = FileRoutines.GetInquiry()
        ' A value of 3 from GetInquiry ends the command before any file work or loading; returning
        ' Nothing from a function typed as the Result enum gives that enum's zero value, not a
        ' null.
        If inquiry = 3 Then Return Nothing

        'Declare dynamic vars
        Dim commandClassName As String = "Revit.GARRILOR.MultiTag"
        ' The companion DLL is expected in the same folder as this assembly: String.Replace swaps
        ' only the file name, so X:\Tools\2025Bridge.dll becomes X:\Tools\2025AddIns.dll. The
        ' match is case-sensitive, and if the running file is not named exactly 2025Bridge.dll the
        ' path comes back unchanged.
        Dim sourceFilePath As String = GetType(UpdateMultiTagMechHex).Assembly.Location.Replace("2025Bridge.dll", "2025AddIns.dll")
        Dim commandName As String = "MechHex"
        Dim commonRoutines As New CommonRoutines()
        ' targetPath is requested for the same file name that sourceFilePath now ends in, so the
        ' two paths given to GetFileUpdates name one DLL in two locations.
        Dim targetPath As String = commonRoutines.GetNetworkPathForDll("2025AddIns.dll")

        ' GetFileUpdates is called first so that whatever it does to these files is finished
        ' before the DLL at sourceFilePath is loaded; once loaded into Revit's process an assembly
        ' is not unloaded, so the code in place at this moment is what runs.
        FileRoutines.GetFileUpdates(sourceFilePath, targetPath)

        ' The assembly loaded is the local sourceFilePath, never targetPath, so the network
        ' location is only an input to the update step.
        Dim assembly As Reflection.Assembly = Reflection.Assembly.LoadFrom(sourceFilePath)
        ' CreateInstance looks the type up by its full, case-sensitive name and needs a public
        ' parameterless constructor, returning Nothing when no type of that name exists;
        ' Revit.GARRILOR.MultiTag is shared by the seven MultiTag forwarders.
        Dim instance As Object = assembly.CreateInstance(commandClassName)
        ' parameters(2) declares an upper bound of 2, so the array has three slots, filled in the
        ' order Revit passes arguments to IExternalCommand.Execute: command data, message, element
        ' set.
        Dim parameters(2) As Object
        parameters(0) = revit
        ' The variant name sits where the message would go, which lets one target class be driven
        ' by the different string each forwarder supplies.
        parameters(1) = commandName
        parameters(2) = elements
        ' InvokeMember calls the method named Execute by late binding and returns Object;
        ' assigning that to Result relies on implicit narrowing, which compiles only with Option
        ' Strict Off. Any exception thrown inside the target surfaces here wrapped in a
        ' TargetInvocationException and is not caught. A value the target assigns to a ByRef
        ' parameter is copied into the parameters array, but this class never reads it back.
        Dim result As Result = instance.GetType.InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, instance, parameters)
        Return result
    End Function

End Class

<Autodesk.Revit.Attributes.Transaction(Attributes.TransactionMode.Manual),
 Autodesk.Revit.Attributes.Regeneration(Attributes.RegenerationOption.Manual),
 Autodesk.Revit.Attributes.Journaling(Attributes.JournalingMode.NoCommandData)>
Public Class UpdateMultiTagMechKey : Implements IExternalCommand

    Public Function Execute(revit As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        'Load common paths
        Dim inquiry As Integer = FileRoutines.GetInquiry()
        If inquiry = 3 Then Return Nothing

        'Declare dynamic vars
        Dim commandClassName As String = "Revit.GARRILOR.MultiTag"
        ' GetType(UpdateMultiTagMechKey).Assembly is the same assembly the other forwarders use,
        ' since every class here sits in this one file, so sourceFilePath resolves to the same DLL
        ' in each.
        Dim sourceFilePath As String = GetType(UpdateMultiTagMechKey).Assembly.Location.Replace("2025Bridge.dll", "2025AddIns.dll")
        ' "MechKey" is the only value that differs from the MechHex forwarder; the whole
        ' load-and-invoke sequence is repeated in each class rather than shared, so a change to it
        ' has to be made in all of them.
        Dim commandName As String = "MechKey"
        Dim commonRoutines As New CommonRoutines()
        Dim targetPath As String = commonRoutines.GetNetworkPathForDll("2025AddIns.dll")

        FileRoutines.GetFileUpdates(sourceFilePath, targetPath)

        Dim assembly As Reflection.Assembly = Reflection.Assembly.LoadFrom(sourceFilePath)
        Dim instance As Object = assembly.CreateInstance(commandClassName)
        Dim parameters(2) As Object
        parameters(0) = revit
        parameters(1) = commandName
        parameters(2) = elements
        Dim result As Result = instance.GetType.InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, instance, parameters)
        Return result
    End Function

End Class

<Autodesk.Revit.Attributes.Transaction(Attributes.TransactionMode.Manual),
 Autodesk.Revit.Attributes.Regeneration(Attributes.RegenerationOption.Manual),
 Autodesk.Revit.Attributes.Journaling(Attributes.JournalingMode.NoCommandData)>
Public Class UpdateMultiTagLight2 : Implements IExternalCommand

    Public Function Execute(revit As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        'Load common paths
        Dim inquiry As Integer = FileRoutines.GetInquiry()
        If inquiry = 3 Then Return Nothing

        'Declare dynamic vars
        Dim commandClassName As String = "Revit.GARRILOR.MultiTag"
        Dim sourceFilePath As String = GetType(UpdateMultiTagLight2).Assembly.Location.Replace("2025Bridge.dll", "2025AddIns.dll")
        ' Light2 and Light3 reach the same MultiTag class; the digit in this string is the only
        ' thing the two forwarders pass differently.
        Dim commandName As String = "Light2"
        Dim commonRoutines As New CommonRoutines()
        Dim targetPath As String = commonRoutines.GetNetworkPathForDll("2025AddIns.dll")

        FileRoutines.GetFileUpdates(sourceFilePath, targetPath)

        Dim assembly As Reflection.Assembly = Reflection.Assembly.LoadFrom(sourceFilePath)
        Dim instance As Object = assembly.CreateInstance(commandClassName)
        Dim parameters(2) As Object
        parameters(0) = revit
        parameters(1) = commandName
        parameters(2) = elements
        Dim result As Result = instance.GetType.InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, instance, parameters)
        Return result
    End Function

End Class

<Autodesk.Revit.Attributes.Transaction(Attributes.TransactionMode.Manual),
 Autodesk.Revit.Attributes.Regeneration(Attributes.RegenerationOption.Manual),
 Autodesk.Revit.Attributes.Journaling(Attributes.JournalingMode.NoCommandData)>
Public Class UpdateMultiTagLight3 : Implements IExternalCommand

    Public Function Execute(revit As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        'Load common paths
        Dim inquiry As Integer = FileRoutines.GetInquiry()
        If inquiry = 3 Then Return Nothing

        'Declare dynamic vars
        Dim commandClassName As String = "Revit.GARRILOR.MultiTag"
        Dim sourceFilePath As String = GetType(UpdateMultiTagLight3).Assembly.Location.Replace("2025Bridge.dll", "2025AddIns.dll")
        Dim commandName As String = "Light3"
        Dim commonRoutines As New CommonRoutines()
        Dim targetPath As String = commonRoutines.GetNetworkPathForDll("2025AddIns.dll")

        FileRoutines.GetFileUpdates(sourceFilePath, targetPath)

        Dim assembly As Reflection.Assembly = Reflection.Assembly.LoadFrom(sourceFilePath)
        ' A fresh instance of the target class is created on every run, so nothing the target
        ' keeps in its instance fields carries over from one run to the next.
        Dim instance As Object = assembly.CreateInstance(commandClassName)
        Dim parameters(2) As Object
        parameters(0) = revit
        parameters(1) = commandName
        parameters(2) = elements
        Dim result As Result = instance.GetType.InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, instance, parameters)
        Return result
    End Function

End Class

<Autodesk.Revit.Attributes.Transaction(Attributes.TransactionMode.Manual),
 Autodesk.Revit.Attributes.Regeneration(Attributes.RegenerationOption.Manual),
 Autodesk.Revit.Attributes.Journaling(Attributes.JournalingMode.NoCommandData)>
Public Class UpdateMultiTagLightTypeSwitch : Implements IExternalCommand

    Public Function Execute(revit As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        'Load common paths
        Dim inquiry As Integer = FileRoutines.GetInquiry()
        If inquiry = 3 Then Return Nothing

        'Declare dynamic vars
        Dim commandClassName As String = "Revit.GARRILOR.MultiTag"
        Dim sourceFilePath As String = GetType(UpdateMultiTagLightTypeSwitch).Assembly.Location.Replace("2025Bridge.dll", "2025AddIns.dll")
        ' LightTypeSwitch, LightCktSwitch and LightType are further variant strings for MultiTag;
        ' each is handed over verbatim, with no trimming or case change on this side.
        Dim commandName As String = "LightTypeSwitch"
        Dim commonRoutines As New CommonRoutines()
        Dim targetPath As String = commonRoutines.GetNetworkPathForDll("2025AddIns.dll")

        FileRoutines.GetFileUpdates(sourceFilePath, targetPath)

        Dim assembly As Reflection.Assembly = Reflection.Assembly.LoadFrom(sourceFilePath)
        Dim instance As Object = assembly.CreateInstance(commandClassName)
        Dim parameters(2) As Object
        parameters(0) = revit
        parameters(1) = commandName
        parameters(2) = elements
        Dim result As Result = instance.GetType.InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, instance, parameters)
        Return result
    End Function

End Class

<Autodesk.Revit.Attributes.Transaction(Attributes.TransactionMode.Manual),
 Autodesk.Revit.Attributes.Regeneration(Attributes.RegenerationOption.Manual),
 Autodesk.Revit.Attributes.Journaling(Attributes.JournalingMode.NoCommandData)>
Public Class UpdateMultiTagLightCktSwitch : Implements IExternalCommand

    Public Function Execute(revit As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        'Load common paths
        Dim inquiry As Integer = FileRoutines.GetInquiry()
        ' Because the inquiry check comes first, a result of 3 also skips the update step, so
        ' neither DLL path is even computed on that route.
        If inquiry = 3 Then Return Nothing

        'Declare dynamic vars
        Dim commandClassName As String = "Revit.GARRILOR.MultiTag"
        Dim sourceFilePath As String = GetType(UpdateMultiTagLightCktSwitch).Assembly.Location.Replace("2025Bridge.dll", "2025AddIns.dll")
        Dim commandName As String = "LightCktSwitch"
        Dim commonRoutines As New CommonRoutines()
        Dim targetPath As String = commonRoutines.GetNetworkPathForDll("2025AddIns.dll")

        FileRoutines.GetFileUpdates(sourceFilePath, targetPath)

        Dim assembly As Reflection.Assembly = Reflection.Assembly.LoadFrom(sourceFilePath)
        Dim instance As Object = assembly.CreateInstance(commandClassName)
        Dim parameters(2) As Object
        ' The ExternalCommandData Revit supplied is passed through as it came, giving the target
        ' the same application and document access this command received.
        parameters(0) = revit
        parameters(1) = commandName
        parameters(2) = elements
        Dim result As Result = instance.GetType.InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, instance, parameters)
        Return result
    End Function

End Class

<Autodesk.Revit.Attributes.Transaction(Attributes.TransactionMode.Manual),
 Autodesk.Revit.Attributes.Regeneration(Attributes.RegenerationOption.Manual),
 Autodesk.Revit.Attributes.Journaling(Attributes.JournalingMode.NoCommandData)>
Public Class UpdateMultiTagLightType : Implements IExternalCommand

    Public Function Execute(revit As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        'Load common paths
        Dim inquiry As Integer = FileRoutines.GetInquiry()
        If inquiry = 3 Then Return Nothing

        'Declare dynamic vars
        Dim commandClassName As String = "Revit.GARRILOR.MultiTag"
        Dim sourceFilePath As String = GetType(UpdateMultiTagLightType).Assembly.Location.Replace("2025Bridge.dll", "2025AddIns.dll")
        ' "LightType" is a prefix of "LightTypeSwitch", yet the two travel as separate whole
        ' strings from separate commands.
        Dim commandName As String = "LightType"
        Dim commonRoutines As New CommonRoutines()
        Dim targetPath As String = commonRoutines.GetNetworkPathForDll("2025AddIns.dll")

        FileRoutines.GetFileUpdates(sourceFilePath, targetPath)

        Dim assembly As Reflection.Assembly = Reflection.Assembly.LoadFrom(sourceFilePath)
        ' Loading the same sourceFilePath again on later runs reuses the assembly already held by
        ' the process rather than producing a second copy of its types.
        Dim instance As Object = assembly.CreateInstance(commandClassName)
        Dim parameters(2) As Object
        parameters(0) = revit
        parameters(1) = commandName
        parameters(2) = elements
        Dim result As Result = instance.GetType.InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, instance, parameters)
        Return result
    End Function

End Class

<Autodesk.Revit.Attributes.Transaction(Attributes.TransactionMode.Manual),
 Autodesk.Revit.Attributes.Regeneration(Attributes.RegenerationOption.Manual),
 Autodesk.Revit.Attributes.Journaling(Attributes.JournalingMode.NoCommandData)>
Public Class UpdateCreate3DViews : Implements IExternalCommand

    Public Function Execute(revit As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        'Load common paths
        Dim inquiry As Integer = FileRoutines.GetInquiry()
        If inquiry = 3 Then Return Nothing

        'Declare dynamic vars
        Dim commandClassName As String = "Revit.GARRILOR.Create3DViews"
        Dim sourceFilePath As String = GetType(UpdateCreate3DViews).Assembly.Location.Replace("2025Bridge.dll", "2025AddIns.dll")
        Dim commandName As String = ""
        Dim commonRoutines As New CommonRoutines()
        Dim targetPath As String = commonRoutines.GetNetworkPathForDll("2025AddIns.dll")

        FileRoutines.GetFileUpdates(sourceFilePath, targetPath)

        Dim assembly As Reflection.Assembly = Reflection.Assembly.LoadFrom(sourceFilePath)
        Dim instance As Object = assembly.CreateInstance(commandClassName)
        Dim parameters(2) As Object
        parameters(0) = revit
        parameters(1) = commandName
        parameters(2) = elements
        Dim result As Result = instance.GetType.InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, instance, parameters)
        Return result
    End Function

End Class

<Autodesk.Revit.Attributes.Transaction(Attributes.TransactionMode.Manual),
 Autodesk.Revit.Attributes.Regeneration(Attributes.RegenerationOption.Manual),
 Autodesk.Revit.Attributes.Journaling(Attributes.JournalingMode.NoCommandData)>
Public Class UpdateCreate3DViewsLevelOnly : Implements IExternalCommand

    Public Function Execute(revit As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        'Load common paths
        Dim inquiry As Integer = FileRoutines.GetInquiry()
        If inquiry = 3 Then Return Nothing

        'Declare dynamic vars
        Dim commandClassName As String = "Revit.GARRILOR.Create3DViews"
        Dim sourceFilePath As String = GetType(UpdateCreate3DViewsLevelOnly).Assembly.Location.Replace("2025Bridge.dll", "2025AddIns.dll")
        ' "LevelOnly" reaches Create3DViews through the message slot exactly as the MultiTag
        ' variants do; only the class name and string change.
        Dim commandName As String = "LevelOnly"
        Dim commonRoutines As New CommonRoutines()
        Dim targetPath As String = commonRoutines.GetNetworkPathForDll("2025AddIns.dll")

        FileRoutines.GetFileUpdates(sourceFilePath, targetPath)

        Dim assembly As Reflection.Assembly = Reflection.Assembly.LoadFrom(sourceFilePath)
        Dim instance As Object = assembly.CreateInstance(commandClassName)
        Dim parameters(2) As Object
        parameters(0) = revit
        parameters(1) = commandName
        parameters(2) = elements
        Dim result As Result = instance.GetType.InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, instance, parameters)
        Return result
    End Function

End Class

<Autodesk.Revit.Attributes.Transaction(Attributes.TransactionMode.Manual),
 Autodesk.Revit.Attributes.Regeneration(Attributes.RegenerationOption.Manual),
 Autodesk.Revit.Attributes.Journaling(Attributes.JournalingMode.NoCommandData)>
Public Class UpdateCreate3DViewsDrawBoxShowCutPlane : Implements IExternalCommand

    Public Function Execute(revit As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        'Load common paths
        Dim inquiry As Integer = FileRoutines.GetInquiry()
        If inquiry = 3 Then Return Nothing

        'Declare dynamic vars
        Dim commandClassName As String = "Revit.GARRILOR.Create3DViews"
        Dim sourceFilePath As String = GetType(UpdateCreate3DViewsDrawBoxShowCutPlane).Assembly.Location.Replace("2025Bridge.dll", "2025AddIns.dll")
        ' This variant string contains spaces and a hyphen and is passed exactly as written, so
        ' its spacing is part of the value.
        Dim commandName As String = "DrawBox - ShowCutPlane"
        Dim commonRoutines As New CommonRoutines()
        Dim targetPath As String = commonRoutines.GetNetworkPathForDll("2025AddIns.dll")

        FileRoutines.GetFileUpdates(sourceFilePath, targetPath)

        Dim assembly As Reflection.Assembly = Reflection.Assembly.LoadFrom(sourceFilePath)
        Dim instance As Object = assembly.CreateInstance(commandClassName)
        Dim parameters(2) As Object
        parameters(0) = revit
        parameters(1) = commandName
        parameters(2) = elements
        Dim result As Result = instance.GetType.InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, instance, parameters)
        Return result
    End Function

End Class

<Autodesk.Revit.Attributes.Transaction(Attributes.TransactionMode.Manual),
 Autodesk.Revit.Attributes.Regeneration(Attributes.RegenerationOption.Manual),
 Autodesk.Revit.Attributes.Journaling(Attributes.JournalingMode.NoCommandData)>
Public Class UpdateCreate3DViewsDrawBox : Implements IExternalCommand

    Public Function Execute(revit As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        'Load common paths
        Dim inquiry As Integer = FileRoutines.GetInquiry()
        If inquiry = 3 Then Return Nothing

        'Declare dynamic vars
        Dim commandClassName As String = "Revit.GARRILOR.Create3DViews"
        Dim sourceFilePath As String = GetType(UpdateCreate3DViewsDrawBox).Assembly.Location.Replace("2025Bridge.dll", "2025AddIns.dll")
        ' "DrawBox" and "DrawBox - ShowCutPlane" are distinct values sent by distinct commands,
        ' even though one begins with the other.
        Dim commandName As String = "DrawBox"
        Dim commonRoutines As New CommonRoutines()
        Dim targetPath As String = commonRoutines.GetNetworkPathForDll("2025AddIns.dll")

        FileRoutines.GetFileUpdates(sourceFilePath, targetPath)

        Dim assembly As Reflection.Assembly = Reflection.Assembly.LoadFrom(sourceFilePath)
        Dim instance As Object = assembly.CreateInstance(commandClassName)
        Dim parameters(2) As Object
        parameters(0) = revit
        parameters(1) = commandName
        parameters(2) = elements
        Dim result As Result = instance.GetType.InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, instance, parameters)
        Return result
    End Function

End Class

<Autodesk.Revit.Attributes.Transaction(Attributes.TransactionMode.Manual),
 Autodesk.Revit.Attributes.Regeneration(Attributes.RegenerationOption.Manual),
 Autodesk.Revit.Attributes.Journaling(Attributes.JournalingMode.NoCommandData)>
Public Class UpdateCreate3DViewsSelectedItems : Implements IExternalCommand

    Public Function Execute(revit As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        'Load common paths
        Dim inquiry As Integer = FileRoutines.GetInquiry()
        If inquiry = 3 Then Return Nothing

        'Declare dynamic vars
        Dim commandClassName As String = "Revit.GARRILOR.Create3DViews"
        Dim sourceFilePath As String = GetType(UpdateCreate3DViewsSelectedItems).Assembly.Location.Replace("2025Bridge.dll", "2025AddIns.dll")
        ' The ElementSet Revit passed in is forwarded untouched in the third slot; this forwarder
        ' itself does nothing with it.
        Dim commandName As String = "SelectedItems"
        Dim commonRoutines As New CommonRoutines()
        Dim targetPath As String = commonRoutines.GetNetworkPathForDll("2025AddIns.dll")

        FileRoutines.GetFileUpdates(sourceFilePath, targetPath)

        Dim assembly As Reflection.Assembly = Reflection.Assembly.LoadFrom(sourceFilePath)
        Dim instance As Object = assembly.CreateInstance(commandClassName)
        Dim parameters(2) As Object
        parameters(0) = revit
        parameters(1) = commandName
        parameters(2) = elements
        Dim result As Result = instance.GetType.InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, instance, parameters)
        Return result
    End Function

End Class

<Autodesk.Revit.Attributes.Transaction(Attributes.TransactionMode.Manual),
 Autodesk.Revit.Attributes.Regeneration(Attributes.RegenerationOption.Manual),
 Autodesk.Revit.Attributes.Journaling(Attributes.JournalingMode.NoCommandData)>
Public Class UpdateCreate3DViewsCeiling : Implements IExternalCommand

    Public Function Execute(revit As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        'Load common paths
        Dim inquiry As Integer = FileRoutines.GetInquiry()
        If inquiry = 3 Then Return Nothing

        'Declare dynamic vars
        Dim commandClassName As String = "Revit.GARRILOR.Create3DViews"
        Dim sourceFilePath As String = GetType(UpdateCreate3DViewsCeiling).Assembly.Location.Replace("2025Bridge.dll", "2025AddIns.dll")
        ' "Ceiling" is the last Create3DViews variant; the remaining classes target other command
        ' classes.
        Dim commandName As String = "Ceiling"
        Dim commonRoutines As New CommonRoutines()
        Dim targetPath As String = commonRoutines.GetNetworkPathForDll("2025AddIns.dll")

        FileRoutines.GetFileUpdates(sourceFilePath, targetPath)

        Dim assembly As Reflection.Assembly = Reflection.Assembly.LoadFrom(sourceFilePath)
        Dim instance As Object = assembly.CreateInstance(commandClassName)
        Dim parameters(2) As Object
        parameters(0) = revit
        parameters(1) = commandName
        parameters(2) = elements
        Dim result As Result = instance.GetType.InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, instance, parameters)
        Return result
    End Function

End Class

<Autodesk.Revit.Attributes.Transaction(Attributes.TransactionMode.Manual),
 Autodesk.Revit.Attributes.Regeneration(Attributes.RegenerationOption.Manual),
 Autodesk.Revit.Attributes.Journaling(Attributes.JournalingMode.NoCommandData)>
Public Class UpdateShowSelection : Implements IExternalCommand

    Public Function Execute(revit As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        'Load common paths
        Dim inquiry As Integer = FileRoutines.GetInquiry()
        If inquiry = 3 Then Return Nothing

        'Declare dynamic vars
        Dim commandClassName As String = "Revit.GARRILOR.ShowSelection"
        Dim sourceFilePath As String = GetType(UpdateShowSelection).Assembly.Location.Replace("2025Bridge.dll", "2025AddIns.dll")
        ' Unlike the fixed-name forwarders, this one passes on whatever message Revit supplied, so
        ' the incoming message becomes the input the target receives.
        Dim commandName As String = message
        Dim commonRoutines As New CommonRoutines()
        Dim targetPath As String = commonRoutines.GetNetworkPathForDll("2025AddIns.dll")

        FileRoutines.GetFileUpdates(sourceFilePath, targetPath)

        Dim assembly As Reflection.Assembly = Reflection.Assembly.LoadFrom(sourceFilePath)
        Dim instance As Object = assembly.CreateInstance(commandClassName)
        Dim parameters(2) As Object
        parameters(0) = revit
        parameters(1) = commandName
        parameters(2) = elements
        Dim result As Result = instance.GetType.InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, instance, parameters)
        ' Reflection writes a ByRef parameter's final value back into the argument array, so
        ' reading parameters(1) after the call picks up anything the target assigned to its
        ' message and returns it to Revit, which shows message to the user when the command
        ' returns Failed.
        message = CStr(parameters(1))
        Return result
    End Function

End Class

<Autodesk.Revit.Attributes.Transaction(Attributes.TransactionMode.Manual),
 Autodesk.Revit.Attributes.Regeneration(Attributes.RegenerationOption.Manual),
 Autodesk.Revit.Attributes.Journaling(Attributes.JournalingMode.NoCommandData)>
Public Class UpdateCktNameAndRating : Implements IExternalCommand

    Public Function Execute(revit As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        'Load common paths
        Dim inquiry As Integer = FileRoutines.GetInquiry()
        If inquiry = 3 Then Return Nothing

        'Declare dynamic vars
        Dim commandClassName As String = "Revit.GARRILOR.CktNameAndRating"
        Dim sourceFilePath As String = GetType(UpdateCktNameAndRating).Assembly.Location.Replace("2025Bridge.dll", "2025AddIns.dll")
        Dim commandName As String = message
        Dim commonRoutines As New CommonRoutines()
        Dim targetPath As String = commonRoutines.GetNetworkPathForDll("2025AddIns.dll")

        FileRoutines.GetFileUpdates(sourceFilePath, targetPath)

        Dim assembly As Reflection.Assembly = Reflection.Assembly.LoadFrom(sourceFilePath)
        Dim instance As Object = assembly.CreateInstance(commandClassName)
        Dim parameters(2) As Object
        parameters(0) = revit
        parameters(1) = commandName
        parameters(2) = elements
        Dim result As Result = instance.GetType.InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, instance, parameters)
        ' The message round trip matches ShowSelection: the target's final value for its message
        ' argument replaces the one Revit passed in.
        message = CStr(parameters(1))
        Return result
    End Function

End Class

<Autodesk.Revit.Attributes.Transaction(Attributes.TransactionMode.Manual),
 Autodesk.Revit.Attributes.Regeneration(Attributes.RegenerationOption.Manual),
 Autodesk.Revit.Attributes.Journaling(Attributes.JournalingMode.NoCommandData)>
Public Class UpdateFamilyParamScheduler : Implements IExternalCommand

    Public Function Execute(revit As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        'Load common paths
        Dim inquiry As Integer = FileRoutines.GetInquiry()
        If inquiry = 3 Then Return Nothing

        'Declare dynamic vars
        Dim commandClassName As String = "Revit.GARRILOR.FamilyParamScheduler"
        Dim sourceFilePath As String = GetType(UpdateFamilyParamScheduler).Assembly.Location.Replace("2025Bridge.dll", "2025AddIns.dll")
        ' "RFProjects" is the only variant sent to FamilyParamScheduler; here, unlike the two
        ' forwarders above, the target's message output is not copied back to Revit.
        Dim commandName As String = "RFProjects"
        Dim commonRoutines As New CommonRoutines()
        Dim targetPath As String = commonRoutines.GetNetworkPathForDll("2025AddIns.dll")

        FileRoutines.GetFileUpdates(sourceFilePath, targetPath)

        Dim assembly As Reflection.Assembly = Reflection.Assembly.LoadFrom(sourceFilePath)
        Dim instance As Object = assembly.CreateInstance(commandClassName)
        Dim parameters(2) As Object
        parameters(0) = revit
        parameters(1) = commandName
        parameters(2) = elements
        Dim result As Result = instance.GetType.InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, instance, parameters)
        ' The Result returned is the target's own, so success, failure or cancellation reported by
        ' FamilyParamScheduler is what Revit sees for this command.
        Return result
    End Function

End Class
