' Launches Revit commands that live in other libraries. Each Execute first checks
' FileRoutines.GetInquiry. It then derives a sibling library's path from this assembly's own
' location and asks FileRoutines.GetFileUpdates to refresh that file, using a path from
' CommonRoutines. Next it loads the file with Assembly.LoadFrom, creates a command type by its
' full name and calls that type's Execute by reflection. Ten loaders target 2022AddIns.dll, while
' UpdateRunRFAutomator and UpdateRFAutomation target 2022ParameterXfmr.dll. The three-argument
' loaders pass Revit's arguments through and copy the message back. None of the classes holds
' fields, so every run rebuilds its paths and helper objects from scratch.
#Region "Imports"

Imports System
Imports System.Reflection

Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Analysis
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Plumbing
Imports Autodesk.Revit.DB.Structure

Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
#End Region

''' <summary>
''' Carries no fields, so each loader creates a throwaway instance only to call
''' GetNetworkPathForDll.
''' </summary>
Public Class CommonRoutines
    ''' <summary>
    ''' Returns the same constant whatever myDllName holds, and never reads the argument. Every
    ''' loader in this file hands this result unchanged to FileRoutines.GetFileUpdates as its second
    ''' argument, so editing this method changes the update source for all of them at once.
    ''' </summary>
    Public Function GetNetworkPathForDll(ByVal myDllName As String) As String
        Return ""
    End Function
    ''' <summary>
    ''' Shows a message box and then returns True for any ParameterName, which is never read, so
    ''' every caller gets the same answer.
    ''' </summary>
    Public Function CheckVersionUpdate(ByVal ParameterName As String) As Boolean
        MsgBox("Entering check version.")
        Return True
    End Function
End Class
#Region "EditKeyNotes"
''' <summary>
''' Manual transaction mode means Revit opens no transaction for this command, so the invoked target
''' must start its own before changing the model; NoCommandData keeps command data out of the
''' journal. Every IExternalCommand class in this file carries these same three attributes.
''' </summary>
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)> _
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)> _
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)> _
Public Class UpdateEditKeynotes
    Implements Autodesk.Revit.UI.IExternalCommand

    ''' <summary>
    ''' Hands the command over to Revit.GARRILOR.EditKeynotes in the sibling 2022AddIns.dll. The
    ''' steps run in a fixed order: inquiry check, path, update request, load, then invoke.
    ''' </summary>
    Public Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        ' GetInquiry runs on every invocation before anything else. Its result is only compared
        ' with 3, and no other value changes the path taken.
        Dim iInquiry As Integer = FileRoutines.GetInquiry
        If iInquiry = 3 Then
            ' Leaving here skips the update, load and invoke steps. The function then returns
            ' Result's zero value, Result.Succeeded, and message keeps whatever Revit passed in.
            Exit Function
        End If

        ' Must be the full namespace-qualified type name as it exists in the target library,
        ' because CreateInstance(String) matches it exactly and case-sensitively.
        Dim myCmdName As String = "Revit.GARRILOR.EditKeynotes"
        ' Location is the full path of the file this code was loaded from, so the target library
        ' is looked for in the same folder rather than on any search path.
        Dim myDllName As String = System.Reflection.Assembly.GetExecutingAssembly.Location
        ' String.Replace is ordinal and replaces every match: C:\Addins\2022Bridge.dll becomes
        ' C:\Addins\2022AddIns.dll. If the bridge file is renamed so that this text is absent, the
        ' path stays unchanged and the next steps act on this bridge assembly itself.
        myDllName = myDllName.Replace("2022Bridge.dll", "2022AddIns.dll")

        Dim myNewDLL As String
        Dim myCommonRoutines As New CommonRoutines
        myNewDLL = myCommonRoutines.GetNetworkPathForDll("2022AddIns.dll")
        ' Runs before LoadFrom so that any change GetFileUpdates makes to the file at myDllName is
        ' in place when the assembly is read. The first argument is the local target path; the
        ' second is the value from GetNetworkPathForDll.
        FileRoutines.GetFileUpdates(myDllName, myNewDLL)

        ' Once an assembly with the same identity is loaded in the session, a later LoadFrom
        ' returns that loaded assembly. File changes made by GetFileUpdates on later runs
        ' therefore do not replace code that is already loaded.
        Dim myAssembly As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(myDllName)
        ' CreateInstance calls the type's public parameterless constructor. When no type matches
        ' it returns Nothing, and the GetType call below then raises a NullReferenceException.
        Dim myCMDClass As Object = myAssembly.CreateInstance(myCmdName)
        ' Declaring myArgs(2) gives three slots, indexes 0 to 2, which match the target's
        ' Execute(ExternalCommandData, ByRef String, ElementSet) in that order.
        Dim myArgs(2) As Object
        myArgs(0) = revit
        myArgs(1) = message
        myArgs(2) = elements
        ' A late-bound call by name, whose returned object becomes this command's Result.
        ' InvokeMember writes ByRef outputs back into myArgs, and an exception thrown inside the
        ' target arrives wrapped in a TargetInvocationException.
        Execute = myCMDClass.GetType.InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, myCMDClass, myArgs)
        ' Copies the target's message from myArgs(1) into the ByRef parameter so Revit can show
        ' it. Without this step, whatever the target set would be lost.
        message = CStr(myArgs(1))
    End Function
End Class
#End Region


#Region "Keynotes"
''' <summary>
''' Hands over to Revit.GARRILOR.RefreshKeynoteDB in 2022AddIns.dll, using the same steps as
''' UpdateEditKeynotes.
''' </summary>
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)> _
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)> _
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)> _
Public Class UpdateRefreshKeynoteDB
    Implements Autodesk.Revit.UI.IExternalCommand

    Public Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        Dim iInquiry As Integer = FileRoutines.GetInquiry
        If iInquiry = 3 Then
            Exit Function
        End If

        ' Only this name differs from UpdateEditKeynotes. The path, update and invoke steps are
        ' written out again in each loader, so a change to them has to be made in every class.
        Dim myCmdName As String = "Revit.GARRILOR.RefreshKeynoteDB"
        Dim myDllName As String = System.Reflection.Assembly.GetExecutingAssembly.Location
        myDllName = myDllName.Replace("2022Bridge.dll", "2022AddIns.dll")

        Dim myNewDLL As String
        Dim myCommonRoutines As New CommonRoutines
        myNewDLL = myCommonRoutines.GetNetworkPathForDll("2022AddIns.dll")
        FileRoutines.GetFileUpdates(myDllName, myNewDLL)

        Dim myAssembly As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(myDllName)
        Dim myCMDClass As Object = myAssembly.CreateInstance(myCmdName)
        Dim myArgs(2) As Object
        myArgs(0) = revit
        myArgs(1) = message
        myArgs(2) = elements
        ' The ElementSet passed in is the same object Revit supplied, so elements the target adds
        ' to it are seen by Revit after the call returns.
        Execute = myCMDClass.GetType.InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, myCMDClass, myArgs)
        message = CStr(myArgs(1))
    End Function
End Class
#End Region


#Region "OpenProjectFolder"
''' <summary>
''' Hands over to Revit.GARRILOR.OpenProjectFolder in 2022AddIns.dll, using the same steps as
''' UpdateEditKeynotes.
''' </summary>
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)> _
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)> _
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)> _
Public Class UpdateOpenProjectFolder
    Implements Autodesk.Revit.UI.IExternalCommand

    Public Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        Dim iInquiry As Integer = FileRoutines.GetInquiry
        If iInquiry = 3 Then
            Exit Function
        End If

        ' Resolved in 2022AddIns.dll, the library that ten of the twelve loaders in this file use.
        Dim myCmdName As String = "Revit.GARRILOR.OpenProjectFolder"
        Dim myDllName As String = System.Reflection.Assembly.GetExecutingAssembly.Location
        myDllName = myDllName.Replace("2022Bridge.dll", "2022AddIns.dll")

        Dim myNewDLL As String
        Dim myCommonRoutines As New CommonRoutines
        myNewDLL = myCommonRoutines.GetNetworkPathForDll("2022AddIns.dll")
        FileRoutines.GetFileUpdates(myDllName, myNewDLL)

        Dim myAssembly As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(myDllName)
        Dim myCMDClass As Object = myAssembly.CreateInstance(myCmdName)
        Dim myArgs(2) As Object
        myArgs(0) = revit
        myArgs(1) = message
        myArgs(2) = elements
        ' The same ExternalCommandData object reaches the target, so it works with the Revit
        ' session this command was started from.
        Execute = myCMDClass.GetType.InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, myCMDClass, myArgs)
        message = CStr(myArgs(1))
    End Function
End Class
#End Region


#Region "OpenRFAutomation"
''' <summary>
''' Unlike the other loaders, this class implements no interface and has no Revit command
''' attributes. Callers invoke Execute directly with a UIApplication.
''' </summary>
Public Class UpdateRFAutomation
    ''' <summary>
    ''' Returns Object rather than Result. The value is Nothing when GetInquiry reports 3; otherwise
    ''' it is the target's result converted to Result and then boxed.
    ''' </summary>
    Public Function Execute(ByVal ReceivedApp As Autodesk.Revit.UI.UIApplication) As Object
        Dim iInquiry As Integer = FileRoutines.GetInquiry
        If iInquiry = 3 Then
            Exit Function
        End If

        Dim myCmdName As String = "Revit.GARRILOR.RFAutomation"
        ' Takes the location from a type declared in this file, which gives the same file that
        ' GetExecutingAssembly gives in the other loaders.
        Dim myAddIn As String = GetType(UpdateOpenProjectFolder).Assembly.Location

        ' Replaces only the shorter text Bridge.dll and keeps the prefix before it.
        ' C:\Addins\2022Bridge.dll becomes C:\Addins\2022ParameterXfmr.dll, the file name given to
        ' GetNetworkPathForDll below.
        Dim myDllName As String = myAddIn.Replace("Bridge.dll", "ParameterXfmr.dll")

        Dim myNewDLL As String
        Dim myCommonRoutines As New CommonRoutines
        myNewDLL = myCommonRoutines.GetNetworkPathForDll("2022ParameterXfmr.dll")
        FileRoutines.GetFileUpdates(myDllName, myNewDLL)

        Dim myAssembly As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(myDllName)
        Dim myCMDClass As Object = myAssembly.CreateInstance(myCmdName)
        ' One slot only, because this target's Execute takes the UIApplication alone. No ByRef
        ' value is copied back afterwards.
        Dim myArgs(0) As Object
        myArgs(0) = ReceivedApp
        Return CType(myCMDClass.GetType.InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, myCMDClass, myArgs), Autodesk.Revit.UI.Result)
    End Function
End Class
#End Region

#Region "RunRFAutomation"
''' <summary>
''' Hands over to Revit.GARRILOR.RunRFAutomator in 2022ParameterXfmr.dll, not 2022AddIns.dll.
''' The path replacement and the update request both name that library.
''' </summary>
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)> _
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)> _
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)> _
Public Class UpdateRunRFAutomator
    Implements Autodesk.Revit.UI.IExternalCommand

    Public Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        Dim iInquiry As Integer = FileRoutines.GetInquiry
        If iInquiry = 3 Then
            Exit Function
        End If

        ' Looked up in 2022ParameterXfmr.dll; a type of this name in 2022AddIns.dll would not be
        ' found by this loader.
        Dim myCmdName As String = "Revit.GARRILOR.RunRFAutomator"
        Dim myDllName As String = System.Reflection.Assembly.GetExecutingAssembly.Location
        ' C:\Addins\2022Bridge.dll becomes C:\Addins\2022ParameterXfmr.dll, the same file
        ' UpdateRFAutomation reaches by replacing only Bridge.dll.
        myDllName = myDllName.Replace("2022Bridge.dll", "2022ParameterXfmr.dll")

        Dim myNewDLL As String
        Dim myCommonRoutines As New CommonRoutines
        myNewDLL = myCommonRoutines.GetNetworkPathForDll("2022ParameterXfmr.dll")
        FileRoutines.GetFileUpdates(myDllName, myNewDLL)

        Dim myAssembly As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(myDllName)
        Dim myCMDClass As Object = myAssembly.CreateInstance(myCmdName)
        Dim myArgs(2) As Object
        myArgs(0) = revit
        myArgs(1) = message
        myArgs(2) = elements
        Execute = myCMDClass.GetType.InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, myCMDClass, myArgs)
        message = CStr(myArgs(1))
    End Function
End Class
#End Region


#Region "Circuit Balancing Schedule Updater"

''' <summary>
''' Hands over to Revit.GARRILOR.CSRunner in 2022AddIns.dll, using the same steps as
''' UpdateEditKeynotes.
''' </summary>
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)> _
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)> _
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)> _
Public Class UpdateCSRunner
    Implements Autodesk.Revit.UI.IExternalCommand

    Public Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        Dim iInquiry As Integer = FileRoutines.GetInquiry
        If iInquiry = 3 Then
            Exit Function
        End If

        ' The target type must expose an Execute that accepts these three arguments in this order;
        ' otherwise InvokeMember raises a MissingMethodException.
        Dim myCmdName As String = "Revit.GARRILOR.CSRunner"
        Dim myDllName As String = System.Reflection.Assembly.GetExecutingAssembly.Location
        myDllName = myDllName.Replace("2022Bridge.dll", "2022AddIns.dll")

        Dim myNewDLL As String
        Dim myCommonRoutines As New CommonRoutines
        myNewDLL = myCommonRoutines.GetNetworkPathForDll("2022AddIns.dll")
        FileRoutines.GetFileUpdates(myDllName, myNewDLL)

        Dim myAssembly As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(myDllName)
        Dim myCMDClass As Object = myAssembly.CreateInstance(myCmdName)
        Dim myArgs(2) As Object
        myArgs(0) = revit
        myArgs(1) = message
        myArgs(2) = elements
        Execute = myCMDClass.GetType.InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, myCMDClass, myArgs)
        message = CStr(myArgs(1))
    End Function
End Class

#End Region


''' <summary>
''' Deriving from MarshalByRefObject lets an instance be used from another application domain
''' through a proxy rather than a copy. Its one method only shows a message box, and none of the
''' loaders in this file create it.
''' </summary>
Friend Class DavidsAssemblyProxy
    Inherits MarshalByRefObject
    Public Sub RunStuff()
        MsgBox("going stuff")
    End Sub
End Class
#Region "PowerSuite"
''' <summary>
''' Hands over to Revit.GARRILOR.PowerSuite in 2022AddIns.dll, using the same steps as
''' UpdateEditKeynotes.
''' </summary>
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)> _
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)> _
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)> _
Public Class UpdatePowerSuite
    Implements Autodesk.Revit.UI.IExternalCommand

    Public Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        Dim iInquiry As Integer = FileRoutines.GetInquiry
        If iInquiry = 3 Then
            Exit Function
        End If

        Dim myCmdName As String = "Revit.GARRILOR.PowerSuite"
        Dim myDllName As String = System.Reflection.Assembly.GetExecutingAssembly.Location
        myDllName = myDllName.Replace("2022Bridge.dll", "2022AddIns.dll")

        Dim myNewDLL As String
        Dim myCommonRoutines As New CommonRoutines
        myNewDLL = myCommonRoutines.GetNetworkPathForDll("2022AddIns.dll")
        ' Requested on every run, not once per session, so each invocation calls
        ' FileRoutines.GetFileUpdates again before loading.
        FileRoutines.GetFileUpdates(myDllName, myNewDLL)

        Dim myAssembly As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(myDllName)
        Dim myCMDClass As Object = myAssembly.CreateInstance(myCmdName)
        Dim myArgs(2) As Object
        myArgs(0) = revit
        myArgs(1) = message
        myArgs(2) = elements
        Execute = myCMDClass.GetType.InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, myCMDClass, myArgs)
        message = CStr(myArgs(1))
    End Function
End Class
#End Region


#Region "RetrieveDBChanges"
''' <summary>
''' Hands over to Revit.GARRILOR.RetrieveDBChanges in 2022AddIns.dll, using the same steps as
''' UpdateEditKeynotes.
''' </summary>
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)> _
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)> _
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)> _
Public Class UpdateRetrieveDBChanges
    Implements Autodesk.Revit.UI.IExternalCommand

    Public Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        Dim iInquiry As Integer = FileRoutines.GetInquiry
        If iInquiry = 3 Then
            Exit Function
        End If

        Dim myCmdName As String = "Revit.GARRILOR.RetrieveDBChanges"
        Dim myDllName As String = System.Reflection.Assembly.GetExecutingAssembly.Location
        myDllName = myDllName.Replace("2022Bridge.dll", "2022AddIns.dll")

        Dim myNewDLL As String
        Dim myCommonRoutines As New CommonRoutines
        myNewDLL = myCommonRoutines.GetNetworkPathForDll("2022AddIns.dll")
        FileRoutines.GetFileUpdates(myDllName, myNewDLL)

        Dim myAssembly As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(myDllName)
        ' Each run builds a new instance of the target type, so no field values on that instance
        ' carry over from one run to the next.
        Dim myCMDClass As Object = myAssembly.CreateInstance(myCmdName)
        Dim myArgs(2) As Object
        myArgs(0) = revit
        myArgs(1) = message
        myArgs(2) = elements
        Execute = myCMDClass.GetType.InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, myCMDClass, myArgs)
        message = CStr(myArgs(1))
    End Function
End Class
#End Region


#Region "RemoveFromCkt"

''' <summary>
''' Hands over to Revit.GARRILOR.RemoveFromCkt in 2022AddIns.dll, using the same steps as
''' UpdateEditKeynotes.
''' </summary>
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)> _
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)> _
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)> _
Public Class UpdateRemoveFromCkt
    Implements Autodesk.Revit.UI.IExternalCommand

    Public Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        Dim iInquiry As Integer = FileRoutines.GetInquiry
        If iInquiry = 3 Then
            Exit Function
        End If

        Dim myCmdName As String = "Revit.GARRILOR.RemoveFromCkt"
        Dim myDllName As String = System.Reflection.Assembly.GetExecutingAssembly.Location
        myDllName = myDllName.Replace("2022Bridge.dll", "2022AddIns.dll")

        Dim myNewDLL As String
        Dim myCommonRoutines As New CommonRoutines
        myNewDLL = myCommonRoutines.GetNetworkPathForDll("2022AddIns.dll")
        FileRoutines.GetFileUpdates(myDllName, myNewDLL)

        ' If no file exists at myDllName, LoadFrom throws a FileNotFoundException, which reaches
        ' Revit as an exception because nothing here catches it.
        Dim myAssembly As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(myDllName)
        Dim myCMDClass As Object = myAssembly.CreateInstance(myCmdName)
        Dim myArgs(2) As Object
        myArgs(0) = revit
        myArgs(1) = message
        myArgs(2) = elements
        Execute = myCMDClass.GetType.InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, myCMDClass, myArgs)
        message = CStr(myArgs(1))
    End Function
End Class
#End Region


#Region "MergeCkts"
''' <summary>
''' Hands over to Revit.GARRILOR.MergeCkts in 2022AddIns.dll, using the same steps as
''' UpdateEditKeynotes.
''' </summary>
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)> _
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)> _
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)> _
Public Class UpdateMergeCkts
    Implements Autodesk.Revit.UI.IExternalCommand

    Public Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        Dim iInquiry As Integer = FileRoutines.GetInquiry
        If iInquiry = 3 Then
            Exit Function
        End If

        Dim myCmdName As String = "Revit.GARRILOR.MergeCkts"
        Dim myDllName As String = System.Reflection.Assembly.GetExecutingAssembly.Location
        myDllName = myDllName.Replace("2022Bridge.dll", "2022AddIns.dll")

        Dim myNewDLL As String
        Dim myCommonRoutines As New CommonRoutines
        myNewDLL = myCommonRoutines.GetNetworkPathForDll("2022AddIns.dll")
        FileRoutines.GetFileUpdates(myDllName, myNewDLL)

        Dim myAssembly As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(myDllName)
        Dim myCMDClass As Object = myAssembly.CreateInstance(myCmdName)
        Dim myArgs(2) As Object
        myArgs(0) = revit
        myArgs(1) = message
        myArgs(2) = elements
        ' The target's returned object is converted to Result on assignment. An integral value
        ' that matches no Result member still converts, because enum ranges are not checked.
        Execute = myCMDClass.GetType.InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, myCMDClass, myArgs)
        message = CStr(myArgs(1))
    End Function
End Class
#End Region


#Region "WorksetMerge"
''' <summary>
''' Hands over to Revit.GARRILOR.WorksetMerge in 2022AddIns.dll, using the same steps as
''' UpdateEditKeynotes.
''' </summary>
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)> _
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)> _
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)> _
Public Class UpdateWorksetMerge
    Implements Autodesk.Revit.UI.IExternalCommand

    Public Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        Dim iInquiry As Integer = FileRoutines.GetInquiry
        If iInquiry = 3 Then
            Exit Function
        End If

        Dim myCmdName As String = "Revit.GARRILOR.WorksetMerge"
        Dim myDllName As String = System.Reflection.Assembly.GetExecutingAssembly.Location
        myDllName = myDllName.Replace("2022Bridge.dll", "2022AddIns.dll")

        Dim myNewDLL As String
        Dim myCommonRoutines As New CommonRoutines
        myNewDLL = myCommonRoutines.GetNetworkPathForDll("2022AddIns.dll")
        ' If GetFileUpdates throws, nothing is loaded or run, and the exception goes straight to
        ' Revit because no step here catches it.
        FileRoutines.GetFileUpdates(myDllName, myNewDLL)

        Dim myAssembly As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(myDllName)
        Dim myCMDClass As Object = myAssembly.CreateInstance(myCmdName)
        Dim myArgs(2) As Object
        myArgs(0) = revit
        myArgs(1) = message
        myArgs(2) = elements
        Execute = myCMDClass.GetType.InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, myCMDClass, myArgs)
        message = CStr(myArgs(1))
    End Function
End Class
#End Region


#Region "SpaceAndZoneTools"

''' <summary>
''' Hands over to Revit.GARRILOR.SpaceAndZoneTools in 2022AddIns.dll, using the same steps as
''' UpdateEditKeynotes.
''' </summary>
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)> _
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)> _
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)> _
Public Class UpdateSpaceAndZoneTools
    Implements Autodesk.Revit.UI.IExternalCommand

    Public Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        Dim iInquiry As Integer = FileRoutines.GetInquiry
        If iInquiry = 3 Then
            Exit Function
        End If

        Dim myCmdName As String = "Revit.GARRILOR.SpaceAndZoneTools"
        Dim myDllName As String = System.Reflection.Assembly.GetExecutingAssembly.Location
        myDllName = myDllName.Replace("2022Bridge.dll", "2022AddIns.dll")

        Dim myNewDLL As String
        Dim myCommonRoutines As New CommonRoutines
        myNewDLL = myCommonRoutines.GetNetworkPathForDll("2022AddIns.dll")
        FileRoutines.GetFileUpdates(myDllName, myNewDLL)

        Dim myAssembly As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(myDllName)
        Dim myCMDClass As Object = myAssembly.CreateInstance(myCmdName)
        Dim myArgs(2) As Object
        myArgs(0) = revit
        myArgs(1) = message
        myArgs(2) = elements
        Execute = myCMDClass.GetType.InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, myCMDClass, myArgs)
        ' This is the last step in every three-argument loader and runs only after the target
        ' returns normally. If the target throws, message stays as Revit passed it.
        message = CStr(myArgs(1))
    End Function
End Class
#End Region
