Imports System.IO
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.Windows.Forms
Imports System
Imports System.Runtime.InteropServices

''' <summary>
''' A thin command in the bridge assembly. It checks the license status, works out the path of a
''' sibling add-ins DLL, asks for that file to be refreshed from its network copy, and then forwards
''' Revit's Execute call to a type in that DLL by late binding. The classes that follow repeat this
''' pattern with other type names.
''' </summary>
<Autodesk.Revit.Attributes.Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.NoCommandData)> _
Public Class UpdateRaytraceMoveDown
    Implements IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, _
        ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim Inquiry As Integer
        Dim UpdaterPath, VSTRDisplayName, NetworkDLLPath As String
        Dim objAssembly As System.Reflection.Assembly
        Dim objInstance As Object

        ' A status of 3 ends the command before any file is touched. Exit Function then returns
        ' Result's default value and leaves message unchanged.
        Inquiry = GetInquiry()
        If Inquiry = 3 Then
            Exit Function
        End If

        VSTRDisplayName = "Revit.GARRILOR.RaytraceMoveDown"
        ' The target DLL sits beside this assembly, so only the file name is swapped. For example,
        ' "C:\Addins\2024Bridge.dll" becomes "C:\Addins\2024Addins.dll". String.Replace is
        ' case-sensitive, so the bridge file must carry exactly this name for the path to change.
        UpdaterPath = GetType(UpdateRaytraceMoveDown).Assembly.Location
        UpdaterPath = UpdaterPath.Replace("2024Bridge.dll", "2024Addins.dll")
        Dim Routines As New CommonRoutines()
        NetworkDLLPath = Routines.GetNetworkPathForDll("2024Addins.dll")
        ' The network copy's path comes from CommonRoutines. The refresh runs before LoadFrom, so
        ' any update to the local file comes ahead of loading it into the process.
        GetFileUpdates(UpdaterPath, NetworkDLLPath)
        objAssembly = System.Reflection.Assembly.LoadFrom(UpdaterPath)
        ' CreateInstance looks up the type by its full name and returns Nothing when no public
        ' type has that name. The string must therefore match the namespace and class in the
        ' add-ins DLL exactly.
        objInstance = objAssembly.CreateInstance(VSTRDisplayName)
        Dim args As Object() = New Object() {revit, message, elements}
        ' InvokeMember calls the target's Execute through reflection with the same three arguments
        ' Revit supplied. Its return value is cast back to Result, so the target must return that
        ' enum.
        Dim cmdResult As Result = CType(objInstance.GetType().InvokeMember("Execute", System.Reflection.BindingFlags.InvokeMethod, Nothing, objInstance, args), Result)
        ' Because the target's message parameter is ByRef, reflection writes its final value back
        ' into args(1). Copying it out passes any text the target set on to Revit.
        message = CStr(args(1))
        Return cmdResult


    End Function
End Class
''' <summary>
''' Same forwarding as the previous command, aimed at the RaytraceMoveUp type in the same add-ins
''' DLL.
''' </summary>
<Autodesk.Revit.Attributes.Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.NoCommandData)> _
Public Class UpdateRaytraceMoveUp
    Implements IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, _
        ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim Inquiry As Integer
        Dim UpdaterPath, VSTRDisplayName, NetworkDLLPath As String
        Dim objAssembly As System.Reflection.Assembly
        Dim objInstance As Object

        Inquiry = GetInquiry()
        If Inquiry = 3 Then
            Exit Function
        End If

        VSTRDisplayName = "Revit.GARRILOR.RaytraceMoveUp"
        ' The path is taken from this class's own assembly and renamed the same way as before.
        UpdaterPath = GetType(UpdateRaytraceMoveUp).Assembly.Location
        UpdaterPath = UpdaterPath.Replace("2024Bridge.dll", "2024Addins.dll")
        Dim Routines As New CommonRoutines()
        NetworkDLLPath = Routines.GetNetworkPathForDll("2024Addins.dll")
        GetFileUpdates(UpdaterPath, NetworkDLLPath)
        objAssembly = System.Reflection.Assembly.LoadFrom(UpdaterPath)
        objInstance = objAssembly.CreateInstance(VSTRDisplayName)
        Dim args As Object() = New Object() {revit, message, elements}
        Dim cmdResult As Result = CType(objInstance.GetType().InvokeMember("Execute", System.Reflection.BindingFlags.InvokeMethod, Nothing, objInstance, args), Result)
        message = CStr(args(1))
        Return cmdResult


    End Function
End Class
''' <summary>
''' Forwards to the CADLineWeightFile type in the shared add-ins DLL, with the same license check
''' and refresh step.
''' </summary>
<Autodesk.Revit.Attributes.Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.NoCommandData)> _
Public Class UpdateCADLineWeightFile
    Implements IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, _
        ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim Inquiry As Integer
        Dim UpdaterPath, VSTRDisplayName, NetworkDLLPath As String
        Dim objAssembly As System.Reflection.Assembly
        Dim objInstance As Object

        Inquiry = GetInquiry()
        If Inquiry = 3 Then
            Exit Function
        End If

        VSTRDisplayName = "Revit.GARRILOR.CADLineWeightFile"
        ' The starting location comes from the assembly that holds UpdateOtherTool2 rather than
        ' from this class. The file-name swap only has an effect if that location ends in
        ' "2024Bridge.dll".
        UpdaterPath = GetType(UpdateOtherTool2).Assembly.Location
        UpdaterPath = UpdaterPath.Replace("2024Bridge.dll", "2024Addins.dll")
        Dim Routines As New CommonRoutines()
        NetworkDLLPath = Routines.GetNetworkPathForDll("2024Addins.dll")
        GetFileUpdates(UpdaterPath, NetworkDLLPath)
        objAssembly = System.Reflection.Assembly.LoadFrom(UpdaterPath)
        objInstance = objAssembly.CreateInstance(VSTRDisplayName)
        Dim args As Object() = New Object() {revit, message, elements}
        Dim cmdResult As Result = CType(objInstance.GetType().InvokeMember("Execute", System.Reflection.BindingFlags.InvokeMethod, Nothing, objInstance, args), Result)
        message = CStr(args(1))
        Return cmdResult


    End Function
End Class


''' <summary>
''' Forwards to the ElecFixtureCktTagger type after the same license and refresh steps.
''' </summary>
<Autodesk.Revit.Attributes.Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.NoCommandData)> _
Public Class UpdateElecFixtureCktTagger
    Implements IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, _
        ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim Inquiry As Integer
        Dim UpdaterPath, VSTRDisplayName, NetworkDLLPath As String
        Dim objAssembly As System.Reflection.Assembly
        Dim objInstance As Object

        Inquiry = GetInquiry()
        If Inquiry = 3 Then
            Exit Function
        End If

        VSTRDisplayName = "Revit.GARRILOR.ElecFixtureCktTagger"
        ' This location also comes from UpdateOtherTool2's assembly, as in the line-weight
        ' command.
        UpdaterPath = GetType(UpdateOtherTool2).Assembly.Location
        UpdaterPath = UpdaterPath.Replace("2024Bridge.dll", "2024Addins.dll")
        Dim Routines As New CommonRoutines()
        NetworkDLLPath = Routines.GetNetworkPathForDll("2024Addins.dll")
        GetFileUpdates(UpdaterPath, NetworkDLLPath)
        objAssembly = System.Reflection.Assembly.LoadFrom(UpdaterPath)
        objInstance = objAssembly.CreateInstance(VSTRDisplayName)
        Dim args As Object() = New Object() {revit, message, elements}
        Dim cmdResult As Result = CType(objInstance.GetType().InvokeMember("Execute", System.Reflection.BindingFlags.InvokeMethod, Nothing, objInstance, args), Result)
        message = CStr(args(1))
        Return cmdResult


    End Function
End Class

''' <summary>
''' Forwards to the HomeRunCreator type. Its path is derived from its own assembly, like the
''' raytrace commands.
''' </summary>
<Autodesk.Revit.Attributes.Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.NoCommandData)> _
Public Class UpdateHomeRunCreator
    Implements IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, _
        ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim Inquiry As Integer
        Dim UpdaterPath, VSTRDisplayName, NetworkDLLPath As String
        Dim objAssembly As System.Reflection.Assembly
        Dim objInstance As Object

        Inquiry = GetInquiry()
        If Inquiry = 3 Then
            Exit Function
        End If

        VSTRDisplayName = "Revit.GARRILOR.HomeRunCreator"
        UpdaterPath = GetType(UpdateHomeRunCreator).Assembly.Location
        UpdaterPath = UpdaterPath.Replace("2024Bridge.dll", "2024Addins.dll")
        Dim Routines As New CommonRoutines()
        NetworkDLLPath = Routines.GetNetworkPathForDll("2024Addins.dll")
        GetFileUpdates(UpdaterPath, NetworkDLLPath)
        objAssembly = System.Reflection.Assembly.LoadFrom(UpdaterPath)
        objInstance = objAssembly.CreateInstance(VSTRDisplayName)
        Dim args As Object() = New Object() {revit, message, elements}
        Dim cmdResult As Result = CType(objInstance.GetType().InvokeMember("Execute", System.Reflection.BindingFlags.InvokeMethod, Nothing, objInstance, args), Result)
        message = CStr(args(1))
        Return cmdResult


    End Function
End Class


''' <summary>
''' Forwards to the TrainingSurvey type in the shared add-ins DLL, following the same sequence.
''' </summary>
<Autodesk.Revit.Attributes.Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.NoCommandData)> _
Public Class UpdateTrainingSurvey
    Implements IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, _
        ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim Inquiry As Integer
        Dim UpdaterPath, VSTRDisplayName, NetworkDLLPath As String
        Dim objAssembly As System.Reflection.Assembly
        Dim objInstance As Object

        Inquiry = GetInquiry()
        If Inquiry = 3 Then
            Exit Function
        End If

        VSTRDisplayName = "Revit.GARRILOR.TrainingSurvey"
        UpdaterPath = GetType(UpdateTrainingSurvey).Assembly.Location
        UpdaterPath = UpdaterPath.Replace("2024Bridge.dll", "2024Addins.dll")
        Dim Routines As New CommonRoutines()
        NetworkDLLPath = Routines.GetNetworkPathForDll("2024Addins.dll")
        GetFileUpdates(UpdaterPath, NetworkDLLPath)
        objAssembly = System.Reflection.Assembly.LoadFrom(UpdaterPath)
        objInstance = objAssembly.CreateInstance(VSTRDisplayName)
        Dim args As Object() = New Object() {revit, message, elements}
        Dim cmdResult As Result = CType(objInstance.GetType().InvokeMember("Execute", System.Reflection.BindingFlags.InvokeMethod, Nothing, objInstance, args), Result)
        message = CStr(args(1))
        Return cmdResult


    End Function
End Class

''' <summary>
''' Forwards to the FamilyLoadForm type, but first checks that the local add-ins DLL exists.
''' </summary>
<Autodesk.Revit.Attributes.Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.NoCommandData)> _
Public Class UpdateFamilyLoadForm
    Implements IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, _
        ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim Inquiry As Integer
        Dim UpdaterPath, VSTRDisplayName, NetworkDLLPath As String
        Dim objAssembly As System.Reflection.Assembly
        Dim objInstance As Object

        Inquiry = GetInquiry()
        If Inquiry = 3 Then
            Exit Function
        End If

        VSTRDisplayName = "Revit.GARRILOR.FamilyLoadForm"
        UpdaterPath = GetType(UpdateFamilyLoadForm).Assembly.Location
        UpdaterPath = UpdaterPath.Replace("2024Bridge.dll", "2024Addins.dll")
        Dim Routines As New CommonRoutines()
        NetworkDLLPath = Routines.GetNetworkPathForDll("2024Addins.dll")

        ' Dir returns "" when the file is absent, so a missing local DLL ends the command with a
        ' notice. This check comes before GetFileUpdates, so a missing local file is never fetched
        ' here, and the command then returns Result's default value.
        If Dir(UpdaterPath) = "" Then
            MsgBox("This tool has not been completed yet and will be updated at a later time.")
            Exit Function
        End If

        GetFileUpdates(UpdaterPath, NetworkDLLPath)
        objAssembly = System.Reflection.Assembly.LoadFrom(UpdaterPath)
        objInstance = objAssembly.CreateInstance(VSTRDisplayName)
        Dim args As Object() = New Object() {revit, message, elements}
        Dim cmdResult As Result = CType(objInstance.GetType().InvokeMember("Execute", System.Reflection.BindingFlags.InvokeMethod, Nothing, objInstance, args), Result)
        message = CStr(args(1))
        Return cmdResult


    End Function
End Class
''' <summary>
''' Forwards to the parametermodifier type, which lives in its own DLL. A second DLL beside it is
''' also refreshed before loading.
''' </summary>
<Autodesk.Revit.Attributes.Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.NoCommandData)> _
Public Class Updateparametermodifier
    Implements IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, _
        ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim Inquiry As Integer
        Dim UpdaterPath, VSTRDisplayName, ProjectDLLPath As String
        Dim objAssembly As System.Reflection.Assembly
        Dim objInstance As Object
        Dim ParameterDLLInNetwork, GraphDLLInNetwork As String

        Inquiry = GetInquiry()
        If Inquiry = 3 Then
            Exit Function
        End If

        VSTRDisplayName = "Revit.GARRILOR.parametermodifier"
        UpdaterPath = GetType(Updateparametermodifier).Assembly.Location
        ' The command type is loaded from ParameterXfmr, so only this path feeds LoadFrom.
        UpdaterPath = UpdaterPath.Replace("2024Bridge.dll", "2024ParameterXfmr.dll")
        ProjectDLLPath = GetType(Updateparametermodifier).Assembly.Location
        ' The FormGraph path is built the same way but is only passed to the refresh step.
        ProjectDLLPath = ProjectDLLPath.Replace("2024Bridge.dll", "2024FormGraph.dll")
        Dim Routines As New CommonRoutines()
        ParameterDLLInNetwork = Routines.GetNetworkPathForDll("2024ParameterXfmr.dll")
        GraphDLLInNetwork = Routines.GetNetworkPathForDll("2024FormGraph.dll")
        GetFileUpdates(UpdaterPath, ParameterDLLInNetwork)
        ' Both files are refreshed before the load. FormGraph is updated alongside ParameterXfmr
        ' even though this method does not load it.
        GetFileUpdates(ProjectDLLPath, GraphDLLInNetwork)
        objAssembly = System.Reflection.Assembly.LoadFrom(UpdaterPath)
        objInstance = objAssembly.CreateInstance(VSTRDisplayName)
        ' The literal "RFProjects" is passed in the message slot instead of the caller's message.
        ' Whatever the target writes to that argument stays in the temporary array, so Revit's
        ' message is left as it came in.
        Dim cmdResult As Result = CType(objInstance.GetType().InvokeMember("Execute", System.Reflection.BindingFlags.InvokeMethod, Nothing, objInstance, New Object() {revit, "RFProjects", elements}), Result)
        Return cmdResult


    End Function
End Class

''' <summary>
''' Forwards to the QuickClash type using the same two-DLL pattern as the parameter modifier.
''' </summary>
<Autodesk.Revit.Attributes.Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.NoCommandData)> _
Public Class UpdateQuickClash
    Implements IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, _
        ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim Inquiry As Integer
        Dim UpdaterPath, VSTRDisplayName, ProjectDLLPath As String
        Dim objAssembly As System.Reflection.Assembly
        Dim objInstance As Object
        Dim ParameterDLLInNetwork, GraphDLLInNetwork As String

        Inquiry = GetInquiry()
        If Inquiry = 3 Then
            Exit Function
        End If

        VSTRDisplayName = "Revit.GARRILOR.QuickClash"
        UpdaterPath = GetType(UpdateQuickClash).Assembly.Location
        ' QuickClash is also loaded from the ParameterXfmr DLL, while FormGraph is only refreshed.
        UpdaterPath = UpdaterPath.Replace("2024Bridge.dll", "2024ParameterXfmr.dll")
        ProjectDLLPath = GetType(UpdateQuickClash).Assembly.Location
        ProjectDLLPath = ProjectDLLPath.Replace("2024Bridge.dll", "2024FormGraph.dll")
        Dim Routines As New CommonRoutines()
        ParameterDLLInNetwork = Routines.GetNetworkPathForDll("2024ParameterXfmr.dll")
        GraphDLLInNetwork = Routines.GetNetworkPathForDll("2024FormGraph.dll")
        GetFileUpdates(UpdaterPath, ParameterDLLInNetwork)
        GetFileUpdates(ProjectDLLPath, GraphDLLInNetwork)
        objAssembly = System.Reflection.Assembly.LoadFrom(UpdaterPath)
        objInstance = objAssembly.CreateInstance(VSTRDisplayName)
        ' As before, "RFProjects" fills the message argument, so the caller's message is not
        ' updated from the target.
        Dim cmdResult As Result = CType(objInstance.GetType().InvokeMember("Execute", System.Reflection.BindingFlags.InvokeMethod, Nothing, objInstance, New Object() {revit, "RFProjects", elements}), Result)
        Return cmdResult


    End Function
End Class

''' <summary>
''' Forwards to a viewer command in a separately named DLL. Unlike the commands above, it skips the
''' license check and can create the local file from its network copy.
''' </summary>
<Autodesk.Revit.Attributes.Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.NoCommandData)> _
Public Class UpdateAshraeViewer
    Implements IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, _
        ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim VSTRDisplayName, UpdaterPath, NetworkDLLPath As String
        Dim objAssembly As System.Reflection.Assembly
        VSTRDisplayName = "ADNPlugin.Revit.RMEAshraeViewer.AshraeGraphicsCommand"
        UpdaterPath = GetType(UpdateAshraeViewer).Assembly.Location
        UpdaterPath = UpdaterPath.Replace("2024Bridge.dll", "ADNPlugin-RMEAshraeViewer.dll")
        Dim Routines As New CommonRoutines()
        NetworkDLLPath = Routines.GetNetworkPathForDll("ADNPlugin-RMEAshraeViewer.dll")

        ' When the local copy is missing, the network file is copied into place. A failed copy is
        ' swallowed, and the existence test below decides what happens next.
        If Not File.Exists(UpdaterPath) Then
            Try
                FileCopy(NetworkDLLPath, UpdaterPath)
            Catch ex As Exception
            End Try
        End If

        ' Only an existing local file is refreshed and loaded. Otherwise the command returns
        ' Result's default value without calling the viewer.
        If File.Exists(UpdaterPath) Then
            GetFileUpdates(UpdaterPath, NetworkDLLPath)
            objAssembly = System.Reflection.Assembly.LoadFrom(UpdaterPath)
        Else
            Exit Function
        End If
        ' objAssembly is set here only through the branch above, because the Else branch has
        ' already left the function.
        Dim objInstance As Object = objAssembly.CreateInstance(VSTRDisplayName)
        Dim args As Object() = New Object() {revit, message, elements}
        Dim cmdResult As Result = CType(objInstance.GetType().InvokeMember("Execute", System.Reflection.BindingFlags.InvokeMethod, Nothing, objInstance, args), Result)
        ' The ByRef message written by the viewer's Execute is copied back from the argument
        ' array, as in the first commands.
        message = CStr(args(1))
        Return cmdResult
    End Function
End Class
