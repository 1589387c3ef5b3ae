Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
''' <summary>
''' Revit command that hands its work to the class named in sFullAddonName inside 2022Addins.dll,
''' which sits in the same folder as this assembly. The attributes leave transactions and
''' regeneration to that loaded command, and they keep command data out of the journal.
''' </summary>
<Regeneration(RegenerationOption.Manual)> _
<Transaction(TransactionMode.Manual)> _
<Journaling(JournalingMode.NoCommandData)> _
Public Class UpdateRaytraceMoveDown
    Implements IExternalCommand

    ''' <summary>
    ''' The result comes from the loaded command's own Execute. This method only puts the license
    ''' gate and the path lookups in front of that call.
    ''' </summary>
    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute

        ' GetInquiry may already have shown a license dialog by the time it returns 3, so this
        ' gate runs after the user has closed it.
        Dim inquiryvalue As Integer = GetInquiry()
        ' -2 - None, 1−Permanent, 0−Trial, -1−Expired, 2−Borrowed 3-NoResponse, 4-FileNotFound
        If inquiryvalue = 3 Then

            ' A status of 3 ends the command as Succeeded without loading anything. Every other
            ' status, including -1 and -2, falls through to the loaded command.
            Return Autodesk.Revit.UI.Result.Succeeded
        End If
        ' === Determine File paths ===

        Dim sFullAddonName As String = "Revit.GARRILOR.RaytraceMoveDown"
        ' This is the local path of the DLL that gets loaded, built from the location this
        ' assembly was loaded from.
        Dim sUpdaterPath As String

        sUpdaterPath = GetType(UpdateRaytraceMoveDown).Assembly.Location
        ' Only the file name changes: for example, ...\2022Bridge.dll becomes ...\2022Addins.dll
        ' in the same folder. If the location lacks that exact text, Replace returns it unchanged
        ' and the path still names this assembly.
        sUpdaterPath = sUpdaterPath.Replace("2022Bridge.dll", "2022Addins.dll")

        Dim sNetworkDLLPath As String
        ' CommonRoutines supplies the network copy's path. That path is only passed to
        ' GetFileUpdates and is never loaded directly.
        Dim cmdNetworkPath As New CommonRoutines

        sNetworkDLLPath = cmdNetworkPath.GetNetworkPathForDll("2022Addins.dll")

        ' === Call GetFileUpdates ===

        FileRoutines.GetFileUpdates(sUpdaterPath, sNetworkDLLPath)


        ' === Load DLL into memory space ===

        Dim asmCommand As System.Reflection.Assembly

        ' LoadFrom reads the file at the local path. Once an assembly from a path is in the
        ' process, later loads return that same assembly, so a file replaced on disk is not seen
        ' again in the same Revit session.
        asmCommand = System.Reflection.Assembly.LoadFrom(sUpdaterPath)


        ' === Get instance of Command Class ===

        Dim MyInstance As Object

        ' This holds the late-bound return value of Execute. The assignment below depends on
        ' implicit conversion from Object.
        Dim result As Autodesk.Revit.UI.Result

        ' CreateInstance needs the namespace-qualified type name and a public parameterless
        ' constructor. If no such type exists it returns Nothing, and the GetType call below then
        ' throws.
        MyInstance = asmCommand.CreateInstance(sFullAddonName)


        ' === Invoke the Execute command from the loaded assembly ===

        Dim parameters(2) As Object

        ' The order follows the IExternalCommand.Execute signature: command data, then message,
        ' then elements.
        parameters(0) = revit
        parameters(1) = message
        parameters(2) = elements
        ' InvokeMember calls the public instance method named Execute. When the target declares
        ' message ByRef, reflection writes the new value back into parameters(1).
        result = MyInstance.GetType.InvokeMember("Execute", BindingFlags.InvokeMethod, Nothing, MyInstance, parameters)
        ' This copies any message set by the loaded command back to Revit, which shows it when the
        ' result is Failed.
        message = CStr(parameters(1))

        Return result
    End Function
End Class

''' <summary>
''' Forwards the same way as UpdateRaytraceMoveDown, but to the RaytraceMoveUp class in the same
''' 2022Addins.dll.
''' </summary>
<Transaction(TransactionMode.Manual)> _
 <Regeneration(RegenerationOption.Manual)> _
 <Journaling(JournalingMode.NoCommandData)> _
Public Class UpdateRaytraceMoveUp
    Implements IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        ' Status 3 returns Succeeded here before any file or reflection work starts.
        Dim inquiryvalue As Integer = GetInquiry()
        ' -2 - None, 1−Permanent, 0−Trial, -1−Expired, 2−Borrowed 3-NoResponse, 4-FileNotFound
        If inquiryvalue = 3 Then

            Return Autodesk.Revit.UI.Result.Succeeded
        End If

        Dim sFullAddonName As String = "Revit.GARRILOR.RaytraceMoveUp"
        Dim sUpdaterPath As String

        sUpdaterPath = GetType(UpdateRaytraceMoveUp).Assembly.Location
        ' This uses the same name swap as the other commands, so each tool forwarded to
        ' 2022Addins.dll needs that file beside this assembly.
        sUpdaterPath = sUpdaterPath.Replace("2022Bridge.dll", "2022Addins.dll")

        Dim sNetworkDLLPath As String
        Dim cmdNetworkPath As New CommonRoutines

        sNetworkDLLPath = cmdNetworkPath.GetNetworkPathForDll("2022Addins.dll")

        ' === Call GetFileUpdates ===

        FileRoutines.GetFileUpdates(sUpdaterPath, sNetworkDLLPath)

        ' === Load DLL into memory space ===

        Dim asmCommand As System.Reflection.Assembly

        asmCommand = System.Reflection.Assembly.LoadFrom(sUpdaterPath)

        ' === Get instance of Command Class ===

        Dim MyInstance As Object

        Dim result As Autodesk.Revit.UI.Result

        ' This overload matches type names case-sensitively, so "Revit.GARRILOR.RaytraceMoveUp"
        ' must match the declared name exactly.
        MyInstance = asmCommand.CreateInstance(sFullAddonName)


        ' === Invoke the Execute command from the loaded assembly ===

        Dim parameters(2) As Object

        parameters(0) = revit
        parameters(1) = message
        parameters(2) = elements
        ' An exception thrown inside the loaded Execute reaches here wrapped in a
        ' TargetInvocationException, not as the original exception.
        result = MyInstance.GetType.InvokeMember("Execute", BindingFlags.InvokeMethod, Nothing, MyInstance, parameters)
        ' Without this copy, text written by the loaded command would stay in the array, and Revit
        ' would keep the original message.
        message = CStr(parameters(1))

        Return result
    End Function
End Class

''' <summary>
''' Forwards to CADLineWeightFile in 2022Addins.dll through the same license gate and reflection
''' call.
''' </summary>
<Journaling(JournalingMode.NoCommandData)> _
<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)> _
Public Class UpdateCADLineWeightFile : Implements IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData, _
                            ByRef message As String, _
                            ByVal elements As ElementSet) _
                            As Autodesk.Revit.UI.Result _
                            Implements Autodesk.Revit.UI.IExternalCommand.Execute

        Dim inquiryvalue As Integer = GetInquiry()
        ' -2 - None, 1−Permanent, 0−Trial, -1−Expired, 2−Borrowed 3-NoResponse, 4-FileNotFound
        If inquiryvalue = 3 Then

            Return Autodesk.Revit.UI.Result.Succeeded
        End If

        Dim sFullAddonName As String = "Revit.GARRILOR.CADLineWeightFile"
        Dim sUpdaterPath As String

        ' The folder is taken from the assembly that holds UpdateOtherTool2. The Replace below
        ' only changes the path when that location contains 2022Bridge.dll.
        sUpdaterPath = GetType(UpdateOtherTool2).Assembly.Location
        sUpdaterPath = sUpdaterPath.Replace("2022Bridge.dll", "2022Addins.dll")

        Dim sNetworkDLLPath As String
        Dim cmdNetworkPath As New CommonRoutines
        sNetworkDLLPath = cmdNetworkPath.GetNetworkPathForDll("2022Addins.dll")

        ' === Call GetFileUpdates ===
        FileRoutines.GetFileUpdates(sUpdaterPath, sNetworkDLLPath)

        ' === Load DLL into memory space ===
        Dim asmCommand As System.Reflection.Assembly
        asmCommand = System.Reflection.Assembly.LoadFrom(sUpdaterPath)

        ' === Get instance of Command Class ===
        Dim MyInstance As Object
        Dim result As Autodesk.Revit.UI.Result
        MyInstance = asmCommand.CreateInstance(sFullAddonName)

        ' === Invoke the Execute command from the loaded assembly ===
        Dim parameters(2) As Object
        parameters(0) = revit
        parameters(1) = message
        parameters(2) = elements
        ' Arguments are matched by position. A target Execute with a different parameter count
        ' makes InvokeMember throw MissingMethodException.
        result = MyInstance.GetType.InvokeMember("Execute", BindingFlags.InvokeMethod, Nothing, MyInstance, parameters)
        message = CStr(parameters(1))

        Return result
    End Function
End Class

''' <summary>
''' Forwards to ElecFixtureCktTagger in 2022Addins.dll, taking its location from the same source as
''' UpdateCADLineWeightFile.
''' </summary>
<Regeneration(RegenerationOption.Manual)> _
<Transaction(TransactionMode.Manual)> _
<Journaling(JournalingMode.NoCommandData)> _
Public Class UpdateElecFixtureCktTagger : Implements IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData, _
                            ByRef message As String, _
                            ByVal elements As ElementSet) _
                            As Autodesk.Revit.UI.Result _
                            Implements Autodesk.Revit.UI.IExternalCommand.Execute

        Dim inquiryvalue As Integer = GetInquiry()
        ' -2 - None, 1−Permanent, 0−Trial, -1−Expired, 2−Borrowed 3-NoResponse, 4-FileNotFound
        If inquiryvalue = 3 Then

            Return Autodesk.Revit.UI.Result.Succeeded
        End If

        Dim sFullAddonName As String = "Revit.GARRILOR.ElecFixtureCktTagger"
        Dim sUpdaterPath As String

        ' As in UpdateCADLineWeightFile, the base location is UpdateOtherTool2's assembly.
        sUpdaterPath = GetType(UpdateOtherTool2).Assembly.Location
        sUpdaterPath = sUpdaterPath.Replace("2022Bridge.dll", "2022Addins.dll")

        Dim sNetworkDLLPath As String
        Dim cmdNetworkPath As New CommonRoutines
        sNetworkDLLPath = cmdNetworkPath.GetNetworkPathForDll("2022Addins.dll")

        ' === Call GetFileUpdates ===
        FileRoutines.GetFileUpdates(sUpdaterPath, sNetworkDLLPath)

        ' === Load DLL into memory space ===
        Dim asmCommand As System.Reflection.Assembly
        asmCommand = System.Reflection.Assembly.LoadFrom(sUpdaterPath)

        ' === Get instance of Command Class ===
        Dim MyInstance As Object
        Dim result As Autodesk.Revit.UI.Result
        MyInstance = asmCommand.CreateInstance(sFullAddonName)

        ' === Invoke the Execute command from the loaded assembly ===
        Dim parameters(2) As Object
        parameters(0) = revit
        parameters(1) = message
        parameters(2) = elements
        result = MyInstance.GetType.InvokeMember("Execute", BindingFlags.InvokeMethod, Nothing, MyInstance, parameters)
        ' The message is carried back the same way as in the other forwarding commands.
        message = CStr(parameters(1))

        Return result
    End Function
End Class

''' <summary>
''' Forwards to HomeRunCreator in 2022Addins.dll, taking the location from this class's own
''' assembly.
''' </summary>
<Regeneration(RegenerationOption.Manual)> _
<Transaction(TransactionMode.Manual)> _
<Journaling(JournalingMode.NoCommandData)> _
Public Class UpdateHomeRunCreator
    Implements IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute

        Dim inquiryvalue As Integer = GetInquiry()
        ' -2 - None, 1−Permanent, 0−Trial, -1−Expired, 2−Borrowed 3-NoResponse, 4-FileNotFound
        If inquiryvalue = 3 Then

            ' This is the only early exit: after it, a missing DLL or type surfaces as an
            ' exception from LoadFrom or CreateInstance.
            Return Autodesk.Revit.UI.Result.Succeeded
        End If
        Dim sFullAddonName As String = "Revit.GARRILOR.HomeRunCreator"
        Dim sUpdaterPath As String

        sUpdaterPath = GetType(UpdateHomeRunCreator).Assembly.Location
        sUpdaterPath = sUpdaterPath.Replace("2022Bridge.dll", "2022Addins.dll")

        Dim sNetworkDLLPath As String
        Dim cmdNetworkPath As New CommonRoutines

        sNetworkDLLPath = cmdNetworkPath.GetNetworkPathForDll("2022Addins.dll")

        ' === Call GetFileUpdates ===

        FileRoutines.GetFileUpdates(sUpdaterPath, sNetworkDLLPath)


        ' === Load DLL into memory space ===

        Dim asmCommand As System.Reflection.Assembly

        asmCommand = System.Reflection.Assembly.LoadFrom(sUpdaterPath)


        ' === Get instance of Command Class ===

        Dim MyInstance As Object

        Dim result As Autodesk.Revit.UI.Result

        ' A class missing from the loaded assembly shows up here as Nothing, not as an exception.
        MyInstance = asmCommand.CreateInstance(sFullAddonName)


        ' === Invoke the Execute command from the loaded assembly ===

        Dim parameters(2) As Object

        parameters(0) = revit
        parameters(1) = message
        parameters(2) = elements
        result = MyInstance.GetType.InvokeMember("Execute", BindingFlags.InvokeMethod, Nothing, MyInstance, parameters)
        message = CStr(parameters(1))

        Return result
    End Function
End Class

''' <summary>
''' Forwards to TrainingSurvey in 2022Addins.dll with the same sequence: license gate, path swap,
''' GetFileUpdates, load, invoke.
''' </summary>
<Transaction(TransactionMode.Manual)> _
 <Regeneration(RegenerationOption.Manual)> _
 <Journaling(JournalingMode.NoCommandData)> _
Public Class UpdateTrainingSurvey
    Implements IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute

        Dim inquiryvalue As Integer = GetInquiry()
        ' -2 - None, 1−Permanent, 0−Trial, -1−Expired, 2−Borrowed 3-NoResponse, 4-FileNotFound
        If inquiryvalue = 3 Then

            ' The NoResponse case stops here after the license dialog, so the survey class is
            ' never created.
            Return Autodesk.Revit.UI.Result.Succeeded
        End If
        Dim sFullAddonName As String = "Revit.GARRILOR.TrainingSurvey"
        Dim sUpdaterPath As String

        sUpdaterPath = GetType(UpdateTrainingSurvey).Assembly.Location
        sUpdaterPath = sUpdaterPath.Replace("2022Bridge.dll", "2022Addins.dll")

        Dim sNetworkDLLPath As String
        Dim cmdNetworkPath As New CommonRoutines

        sNetworkDLLPath = cmdNetworkPath.GetNetworkPathForDll("2022Addins.dll")

        ' === Call GetFileUpdates ===

        FileRoutines.GetFileUpdates(sUpdaterPath, sNetworkDLLPath)


        ' === Load DLL into memory space ===

        Dim asmCommand As System.Reflection.Assembly

        asmCommand = System.Reflection.Assembly.LoadFrom(sUpdaterPath)


        ' === Get instance of Command Class ===

        Dim MyInstance As Object

        Dim result As Autodesk.Revit.UI.Result

        MyInstance = asmCommand.CreateInstance(sFullAddonName)


        ' === Invoke the Execute command from the loaded assembly ===

        Dim parameters(2) As Object

        parameters(0) = revit
        parameters(1) = message
        parameters(2) = elements
        ' The loaded command sees Revit's own ExternalCommandData and ElementSet objects, not
        ' copies built here.
        result = MyInstance.GetType.InvokeMember("Execute", BindingFlags.InvokeMethod, Nothing, MyInstance, parameters)
        message = CStr(parameters(1))

        Return result
    End Function
End Class

''' <summary>
''' Forwards to FamilyLoadForm in 2022Addins.dll, but first checks that the local DLL exists.
''' </summary>
<Regeneration(RegenerationOption.Manual)> _
<Transaction(TransactionMode.Manual)> _
<Journaling(JournalingMode.NoCommandData)> _
Public Class UpdateFamilyLoadForm : Implements IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData,
                            ByRef message As String,
                            ByVal elements As ElementSet) _
                            As Autodesk.Revit.UI.Result _
                            Implements Autodesk.Revit.UI.IExternalCommand.Execute

        Dim inquiryvalue As Integer = GetInquiry()
        ' -2 - None, 1−Permanent, 0−Trial, -1−Expired, 2−Borrowed 3-NoResponse, 4-FileNotFound
        If inquiryvalue = 3 Then

            Return Autodesk.Revit.UI.Result.Succeeded
        End If
        Dim sFullAddonName As String = "Revit.GARRILOR.FamilyLoadForm"
        Dim sUpdaterPath As String

        sUpdaterPath = GetType(UpdateFamilyLoadForm).Assembly.Location
        sUpdaterPath = sUpdaterPath.Replace("2022Bridge.dll", "2022Addins.dll")

        Dim sNetworkDLLPath As String
        Dim cmdNetworkPath As New CommonRoutines

        sNetworkDLLPath = cmdNetworkPath.GetNetworkPathForDll("2022Addins.dll")

        ' Dir returns an empty string when no file matches the path. A missing 2022Addins.dll
        ' therefore ends the command here, before GetFileUpdates and without using the network
        ' path.
        If Dir(sUpdaterPath) = "" Then
            MsgBox("This tool has not been completed yet and will be updated at a later time.")
            ' Returning Succeeded, not Failed, keeps Revit from showing an error dialog of its own
            ' after the message box.
            Return Autodesk.Revit.UI.Result.Succeeded
        End If

        ' === Call GetFileUpdates ===

        FileRoutines.GetFileUpdates(sUpdaterPath, sNetworkDLLPath)


        ' === Load DLL into memory space ===

        Dim asmCommand As System.Reflection.Assembly

        asmCommand = System.Reflection.Assembly.LoadFrom(sUpdaterPath)


        ' === Get instance of Command Class ===

        Dim MyInstance As Object

        Dim result As Autodesk.Revit.UI.Result

        MyInstance = asmCommand.CreateInstance(sFullAddonName)


        ' === Invoke the Execute command from the loaded assembly ===

        Dim parameters(2) As Object

        parameters(0) = revit
        parameters(1) = message
        parameters(2) = elements
        result = MyInstance.GetType.InvokeMember("Execute", BindingFlags.InvokeMethod, Nothing, MyInstance, parameters)
        message = CStr(parameters(1))

        Return result
    End Function
End Class

''' <summary>
''' Forwards to parametermodifier, but from 2022ParameterXfmr.dll, and also passes 2022FormGraph.dll
''' through GetFileUpdates.
''' </summary>
<Regeneration(RegenerationOption.Manual)> _
<Transaction(TransactionMode.Manual)> _
<Journaling(JournalingMode.NoCommandData)> _
Public Class Updateparametermodifier : Implements IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData, _
                            ByRef message As String, _
                            ByVal elements As ElementSet) _
                            As Autodesk.Revit.UI.Result _
                            Implements Autodesk.Revit.UI.IExternalCommand.Execute

        Dim inquiryvalue As Integer = GetInquiry()
        ' -2 - None, 1−Permanent, 0−Trial, -1−Expired, 2−Borrowed 3-NoResponse, 4-FileNotFound
        If inquiryvalue = 3 Then

            Return Autodesk.Revit.UI.Result.Succeeded
        End If

        Dim sFullAddonName As String = "Revit.GARRILOR.parametermodifier"

        Dim sUpdaterPath As String
        Dim sUpdaterPath2 As String
        sUpdaterPath = GetType(Updateparametermodifier).Assembly.Location
        ' Both local paths share this assembly's folder. The first is the one that gets loaded;
        ' the second is only passed to GetFileUpdates.
        sUpdaterPath = sUpdaterPath.Replace("2022Bridge.dll", "2022ParameterXfmr.dll")
        sUpdaterPath2 = GetType(Updateparametermodifier).Assembly.Location
        sUpdaterPath2 = sUpdaterPath2.Replace("2022Bridge.dll", "2022FormGraph.dll")

        Dim sNetworkDLLPath As String
        Dim sNetworkDLLPath2 As String
        Dim cmdNetworkPath As New CommonRoutines
        sNetworkDLLPath = cmdNetworkPath.GetNetworkPathForDll("2022ParameterXfmr.dll")
        sNetworkDLLPath2 = cmdNetworkPath.GetNetworkPathForDll("2022FormGraph.dll")

        ' === Call GetFileUpdates ===
        FileRoutines.GetFileUpdates(sUpdaterPath, sNetworkDLLPath)
        ' Both path pairs go through GetFileUpdates before 2022ParameterXfmr.dll is loaded.
        FileRoutines.GetFileUpdates(sUpdaterPath2, sNetworkDLLPath2)

        ' === Load DLL into memory space ===
        Dim asmCommand As System.Reflection.Assembly
        asmCommand = System.Reflection.Assembly.LoadFrom(sUpdaterPath)

        ' === Get instance of Command Class ===
        Dim MyInstance As Object
        Dim result As Autodesk.Revit.UI.Result
        MyInstance = asmCommand.CreateInstance(sFullAddonName)

        ' === Invoke the Execute command from the loaded assembly ===
        Dim parameters(2) As Object
        parameters(0) = revit
        ' The message slot carries the fixed string "RFProjects" instead of Revit's message.
        ' Nothing is read back from the array, so Revit's message stays as it came in.
        parameters(1) = "RFProjects"
        parameters(2) = elements
        result = MyInstance.GetType.InvokeMember("Execute", BindingFlags.InvokeMethod, Nothing, MyInstance, parameters)

        Return result
    End Function
End Class

''' <summary>
''' Forwards to QuickClash using the same DLL pair as Updateparametermodifier: 2022ParameterXfmr.dll
''' is loaded and 2022FormGraph.dll is only passed to GetFileUpdates.
''' </summary>
<Journaling(JournalingMode.NoCommandData)> _
<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)> _
Public Class UpdateQuickClash : Implements IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData, _
                            ByRef message As String, _
                            ByVal elements As ElementSet) _
                            As Autodesk.Revit.UI.Result _
                            Implements Autodesk.Revit.UI.IExternalCommand.Execute

        Dim inquiryvalue As Integer = GetInquiry()
        ' -2 - None, 1−Permanent, 0−Trial, -1−Expired, 2−Borrowed 3-NoResponse, 4-FileNotFound
        If inquiryvalue = 3 Then

            Return Autodesk.Revit.UI.Result.Succeeded
        End If

        Dim sFullAddonName As String = "Revit.GARRILOR.QuickClash"

        Dim sUpdaterPath As String
        Dim sUpdaterPath2 As String
        sUpdaterPath = GetType(UpdateQuickClash).Assembly.Location
        sUpdaterPath = sUpdaterPath.Replace("2022Bridge.dll", "2022ParameterXfmr.dll")
        sUpdaterPath2 = GetType(UpdateQuickClash).Assembly.Location
        sUpdaterPath2 = sUpdaterPath2.Replace("2022Bridge.dll", "2022FormGraph.dll")


        Dim sNetworkDLLPath As String
        Dim sNetworkDLLPath2 As String
        Dim cmdNetworkPath As New CommonRoutines
        sNetworkDLLPath = cmdNetworkPath.GetNetworkPathForDll("2022ParameterXfmr.dll")
        sNetworkDLLPath2 = cmdNetworkPath.GetNetworkPathForDll("2022FormGraph.dll")

        ' === Call GetFileUpdates ===
        FileRoutines.GetFileUpdates(sUpdaterPath, sNetworkDLLPath)
        FileRoutines.GetFileUpdates(sUpdaterPath2, sNetworkDLLPath2)

        ' === Load DLL into memory space ===
        Dim asmCommand As System.Reflection.Assembly
        asmCommand = System.Reflection.Assembly.LoadFrom(sUpdaterPath)

        ' === Get instance of Command Class ===
        Dim MyInstance As Object
        Dim result As Autodesk.Revit.UI.Result
        MyInstance = asmCommand.CreateInstance(sFullAddonName)

        ' === Invoke the Execute command from the loaded assembly ===
        Dim parameters(2) As Object
        parameters(0) = revit
        ' As in Updateparametermodifier, "RFProjects" fills the message slot and the result is
        ' returned without copying any message back.
        parameters(1) = "RFProjects"
        parameters(2) = elements
        result = MyInstance.GetType.InvokeMember("Execute", BindingFlags.InvokeMethod, Nothing, MyInstance, parameters)

        Return result
    End Function
End Class

''' <summary>
''' Forwards to AshraeGraphicsCommand in ADNPlugin-RMEAshraeViewer.dll. This command has no license
''' gate and tries to put the DLL in place locally when it is missing.
''' </summary>
<Transaction(TransactionMode.Manual)> _
 <Regeneration(RegenerationOption.Manual)> _
 <Journaling(JournalingMode.NoCommandData)> _
Public Class UpdateAshraeViewer
    Implements IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute

        Dim sFullAddonName As String = "ADNPlugin.Revit.RMEAshraeViewer.AshraeGraphicsCommand"
        Dim sUpdaterPath As String

        sUpdaterPath = GetType(UpdateAshraeViewer).Assembly.Location
        sUpdaterPath = sUpdaterPath.Replace("2022Bridge.dll", "ADNPlugin-RMEAshraeViewer.dll")

        Dim sNetworkDLLPath As String
        Dim cmdNetworkPath As New CommonRoutines

        sNetworkDLLPath = cmdNetworkPath.GetNetworkPathForDll("ADNPlugin-RMEAshraeViewer.dll")

        ' A missing local DLL is copied from the network path. Any copy error is swallowed, and
        ' the existence check below decides what happens next.
        If System.IO.File.Exists(sUpdaterPath) = False Then
            Try
                FileCopy(sNetworkDLLPath, sUpdaterPath)
            Catch ex As Exception
            End Try
        End If

        ' The file is checked again after the copy attempt, so loading only runs when a local file
        ' exists.
        If System.IO.File.Exists(sUpdaterPath) = True Then

            ' === Call GetFileUpdates ===

            FileRoutines.GetFileUpdates(sUpdaterPath, sNetworkDLLPath)


            ' === Load DLL into memory space ===

            Dim asmCommand As System.Reflection.Assembly

            asmCommand = System.Reflection.Assembly.LoadFrom(sUpdaterPath)


            ' === Get instance of Command Class ===

            Dim MyInstance As Object

            Dim result As Autodesk.Revit.UI.Result

            MyInstance = asmCommand.CreateInstance(sFullAddonName)


            ' === Invoke the Execute command from the loaded assembly ===

            Dim parameters(2) As Object

            parameters(0) = revit
            parameters(1) = message
            parameters(2) = elements
            result = MyInstance.GetType.InvokeMember("Execute", BindingFlags.InvokeMethod, Nothing, MyInstance, parameters)
            message = CStr(parameters(1))

            Return result
        Else
            ' Nothing converts to the Result enum's zero value. No message is set and nothing is
            ' loaded.
            Return Nothing
        End If
    End Function
End Class
