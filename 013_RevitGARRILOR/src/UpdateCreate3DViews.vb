#Region "Imports"
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
#End Region

''' <summary>
''' Every command class in this file hands off to the same add-in type,
''' Revit.GARRILOR.Create3DViews. The classes differ only in the mode text they place in the second
''' slot of the argument array.
''' </summary>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.NoCommandData)>
Public Class UpdateCreate3DViews
    Implements IExternalCommand

    ''' <summary>
    ''' Execute refreshes the add-in DLL, loads it, builds the add-in object and calls that object's
    ''' own Execute late-bound. The calls run in a fixed order: inquiry, path, update, load, create,
    ''' invoke.
    ''' </summary>
    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        ' When GetInquiry returns 3, Exit Function leaves before anything is updated or loaded.
        ' Execute then hands Revit the default Result, Succeeded, and the add-in never runs.
        Dim inquiry As Integer = FileRoutines.GetInquiry() : If inquiry = 3 Then Exit Function
        Dim methodName As String = "Revit.GARRILOR.Create3DViews"
        ' The add-in DLL is located beside this assembly by swapping the file name, so a location
        ' ending in Tools2022Bridge.dll becomes Tools2022AddIns.dll. Replace is case-sensitive, so
        ' the text must match exactly for the path to change.
        Dim addinDll As String = GetType(UpdateCreate3DViews).Assembly.Location.Replace("2022Bridge.dll", "2022AddIns.dll")
        Dim networkFileName As String
        Dim network = New CommonRoutines
        ' CommonRoutines supplies the network counterpart for the same DLL name. That path is used
        ' only as the second argument to GetFileUpdates.
        networkFileName = network.GetNetworkPathForDll("2022AddIns.dll")
        ' This update step runs before LoadFrom, so whatever file sits at addinDll when it
        ' finishes is the one loaded into Revit's process.
        FileRoutines.GetFileUpdates(addinDll, networkFileName)
        ' LoadFrom takes the full local path built above, not an assembly name, so the DLL is
        ' found only at that location.
        Dim addinAsm As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(addinDll)
        ' Despite its name, methodName holds a full type name. CreateInstance can build the object
        ' only if that type exists in the loaded assembly and has a public parameterless
        ' constructor.
        Dim membersAreRoutines As Object = addinAsm.CreateInstance(methodName)
        ' The array mirrors the IExternalCommand.Execute signature. The second slot, normally the
        ' message, carries the mode text instead, and it is empty for this plain command.
        Dim oParams() As Object = {revit, "", elements}
        ' The add-in's Execute is called by name. The object it returns is converted to this
        ' command's Result, so success, failure or cancel from the add-in reaches Revit unchanged.
        Return membersAreRoutines.GetType.InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod,
                                                       Nothing, membersAreRoutines, oParams)
    End Function
End Class

<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.NoCommandData)>
Public Class UpdateCreate3DViewsLevelOnly
    Implements IExternalCommand

    ''' <summary>
    ''' This uses the same sequence as UpdateCreate3DViews, with only the mode argument changed.
    ''' </summary>
    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim inquiry As Integer = FileRoutines.GetInquiry() : If inquiry = 3 Then Exit Function
        Dim methodName As String = "Revit.GARRILOR.Create3DViews"
        ' GetType on any class here gives the same assembly, so this path resolves to the same
        ' add-in DLL as the other commands.
        Dim addinDll As String = GetType(UpdateCreate3DViewsLevelOnly).Assembly.Location.Replace("2022Bridge.dll", "2022AddIns.dll")
        Dim networkFileName As String
        Dim network = New CommonRoutines
        networkFileName = network.GetNetworkPathForDll("2022AddIns.dll")
        FileRoutines.GetFileUpdates(addinDll, networkFileName)
        Dim addinAsm As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(addinDll)
        Dim membersAreRoutines As Object = addinAsm.CreateInstance(methodName)
        ' LevelOnly is passed where the add-in's Execute expects its mode text.
        Dim oParams() As Object = {revit, "LevelOnly", elements}
        Return membersAreRoutines.GetType.InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod,
                                                       Nothing, membersAreRoutines, oParams)
    End Function
End Class

<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.NoCommandData)>
Public Class UpdateCreate3DViewsDrawBoxShowCutPlane
    Implements IExternalCommand

    ''' <summary>
    ''' This is the same forwarding sequence, selecting the add-in's DrawBox - ShowCutPlane mode.
    ''' </summary>
    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim inquiry As Integer = FileRoutines.GetInquiry() : If inquiry = 3 Then Exit Function
        Dim methodName As String = "Revit.GARRILOR.Create3DViews"
        Dim addinDll As String = GetType(UpdateCreate3DViewsDrawBoxShowCutPlane).Assembly.Location.Replace("2022Bridge.dll", "2022AddIns.dll")
        Dim networkFileName As String
        Dim network = New CommonRoutines
        networkFileName = network.GetNetworkPathForDll("2022AddIns.dll")
        FileRoutines.GetFileUpdates(addinDll, networkFileName)
        Dim addinAsm As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(addinDll)
        Dim membersAreRoutines As Object = addinAsm.CreateInstance(methodName)
        ' The mode text includes spaces and a hyphen, so it must match the add-in's expected
        ' string character for character.
        Dim oParams() As Object = {revit, "DrawBox - ShowCutPlane", elements}
        Return membersAreRoutines.GetType.InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod,
                                                       Nothing, membersAreRoutines, oParams)
    End Function
End Class

<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.NoCommandData)>
Public Class UpdateCreate3DViewsDrawBox
    Implements IExternalCommand

    ''' <summary>
    ''' This is the same forwarding sequence with the DrawBox mode.
    ''' </summary>
    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim inquiry As Integer = FileRoutines.GetInquiry() : If inquiry = 3 Then Exit Function
        Dim methodName As String = "Revit.GARRILOR.Create3DViews"
        Dim addinDll As String = GetType(UpdateCreate3DViewsDrawBox).Assembly.Location.Replace("2022Bridge.dll", "2022AddIns.dll")
        Dim networkFileName As String
        Dim network = New CommonRoutines
        networkFileName = network.GetNetworkPathForDll("2022AddIns.dll")
        FileRoutines.GetFileUpdates(addinDll, networkFileName)
        Dim addinAsm As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(addinDll)
        Dim membersAreRoutines As Object = addinAsm.CreateInstance(methodName)
        ' DrawBox differs from the previous command's text only by the missing suffix, so the two
        ' strings stay distinct.
        Dim oParams() As Object = {revit, "DrawBox", elements}
        Return membersAreRoutines.GetType.InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod,
                                                       Nothing, membersAreRoutines, oParams)
    End Function
End Class

<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.NoCommandData)>
Public Class UpdateCreate3DViewsSelectedItems
    Implements IExternalCommand

    ''' <summary>
    ''' This is the same forwarding sequence with the SelectedItems mode. The elements set Revit
    ''' passed in still travels unchanged in the third slot.
    ''' </summary>
    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim inquiry As Integer = FileRoutines.GetInquiry() : If inquiry = 3 Then Exit Function
        Dim methodName As String = "Revit.GARRILOR.Create3DViews"
        Dim addinDll As String = GetType(UpdateCreate3DViewsSelectedItems).Assembly.Location.Replace("2022Bridge.dll", "2022AddIns.dll")
        Dim networkFileName As String
        Dim network = New CommonRoutines
        networkFileName = network.GetNetworkPathForDll("2022AddIns.dll")
        FileRoutines.GetFileUpdates(addinDll, networkFileName)
        Dim addinAsm As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(addinDll)
        Dim membersAreRoutines As Object = addinAsm.CreateInstance(methodName)
        ' SelectedItems is sent as the mode. The add-in receives Revit's own revit and elements
        ' objects alongside it.
        Dim oParams() As Object = {revit, "SelectedItems", elements}
        Return membersAreRoutines.GetType.InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod,
                                                       Nothing, membersAreRoutines, oParams)
    End Function
End Class

<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.NoCommandData)>
Public Class UpdateCreate3DViewsCeiling
    Implements IExternalCommand

    ''' <summary>
    ''' This is the same forwarding sequence with the Ceiling mode.
    ''' </summary>
    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim inquiry As Integer = FileRoutines.GetInquiry() : If inquiry = 3 Then Exit Function
        Dim methodName As String = "Revit.GARRILOR.Create3DViews"
        Dim addinDll As String = GetType(UpdateCreate3DViewsCeiling).Assembly.Location.Replace("2022Bridge.dll", "2022AddIns.dll")
        Dim networkFileName As String
        Dim network = New CommonRoutines
        networkFileName = network.GetNetworkPathForDll("2022AddIns.dll")
        FileRoutines.GetFileUpdates(addinDll, networkFileName)
        Dim addinAsm As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(addinDll)
        Dim membersAreRoutines As Object = addinAsm.CreateInstance(methodName)
        ' Ceiling is the last mode string in this file. Each class maps one ribbon command to one
        ' string for the shared add-in type.
        Dim oParams() As Object = {revit, "Ceiling", elements}
        Return membersAreRoutines.GetType.InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod,
                                                       Nothing, membersAreRoutines, oParams)
    End Function
End Class
