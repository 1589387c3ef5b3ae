' Bridges Revit toolbar commands to classes in DLLs loaded at run time. Each command first asks
' FileRoutines.GetInquiry and stops when the answer is 3. Otherwise it builds the target DLL's
' path next to the running assembly and lets FileRoutines.GetFileUpdates act on that path. It then
' loads the DLL with Assembly.LoadFrom, creates the named class and calls that class's Execute by
' reflection. Nothing here refers to the target types at compile time, so a renamed target class
' or DLL fails only at run time. The target's Result, and for the three-argument commands its
' message, pass back to Revit.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB

''' <summary>
''' Toolbar command that forwards to Revit.GARRILOR.EditKeynotes in 2025AddIns.dll, passing Revit's
''' command data, message and elements unchanged. Manual transaction mode means this bridge opens no
''' transaction, so the forwarded command must start its own before changing the document.
''' </summary>
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual),
Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual),
Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.UsingCommandData)>
Public Class UpdateEditKeynotes
    Implements IExternalCommand

    ''' <summary>
    ''' Revit calls this on each button press, and every step below runs again on each press: the
    ''' inquiry, the update call, LoadFrom and a fresh instance of the target class.
    ''' </summary>
    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) _
        As Result _
        Implements IExternalCommand.Execute

        ' Holds the target's Result; the early exit below does not use it and returns the
        ' function's implicit value instead.
        Dim ReturnValue As Result
        ' GetInquiry is asked before anything is loaded, so its answer decides whether the target
        ' DLL is touched at all.
        Dim InquiryAns As Integer = FileRoutines.GetInquiry

        ' Exit Function returns the function's implicit value, the Result default of 0, which is
        ' Result.Succeeded, so Revit records a success although no target code ran; every other
        ' answer continues.
        If InquiryAns = 3 Then Exit Function


        ' Namespace-qualified type name looked up in the loaded assembly; CreateInstance matches
        ' it case-sensitively, so it must equal the target class name exactly.
        Dim [myClass] As String = "Revit.GARRILOR.EditKeynotes"
        ' Derives the target path from this assembly's own location, so both DLLs must sit in one
        ' folder: a bridge at ...\Tools\2025Bridge.dll gives ...\Tools\2025AddIns.dll. Replace is
        ' case-sensitive, and if the bridge file carries another name, myPath stays the bridge's
        ' own path.
        Dim myPath As String = System.Reflection.Assembly.GetExecutingAssembly.Location.Replace("2025Bridge.dll", "2025AddIns.dll")
        Dim myNetworkPath As String
        Dim CommonCalls As New CommonRoutines
        ' As shown, CommonRoutines returns an empty string for any name, and that value is passed
        ' on unchanged to GetFileUpdates.
        myNetworkPath = CommonCalls.GetNetworkPathForDll("2025AddIns.dll")
        ' Runs before LoadFrom, so whatever GetFileUpdates does to the file at myPath is done
        ' before that file is loaded into the Revit process.
        FileRoutines.GetFileUpdates(myPath, myNetworkPath)
        ' A missing or unloadable file makes LoadFrom throw, and the exception propagates out of
        ' Execute to Revit.
        Dim myAssembly As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(myPath)
        ' CreateInstance needs a public parameterless constructor; if no type has this name it
        ' returns Nothing, and the GetType call below then throws NullReferenceException.
        Dim myAddIn As Object = myAssembly.CreateInstance([myClass])
        ' Kept in a variable rather than built inline because reflection writes ByRef results back
        ' into the array; message sits at index 1.
        Dim invokeArgs As Object() = New Object() {revit, message, elements}
        ' Late-bound call to the target's public Execute, chosen by the runtime types of the three
        ' arguments; an exception inside the target arrives wrapped in TargetInvocationException,
        ' and the returned Object is converted to Result.
        ReturnValue = myAddIn.GetType.InvokeMember("Execute", System.Reflection.BindingFlags.InvokeMethod, Nothing, myAddIn, invokeArgs)
        ' Copies back the text the target stored in its ByRef message, so the message Revit
        ' reports after a Failed result is the target's own.
        message = CStr(invokeArgs(1))

        Return ReturnValue

    End Function
End Class
'##################################################################


<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual),
Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual),
Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.UsingCommandData)>
Public Class UpdateRefreshKeynoteDB
    Implements IExternalCommand

    ''' <summary>
    ''' Uses the same steps as UpdateEditKeynotes to forward to Revit.GARRILOR.RefreshKeynoteDB in
    ''' 2025AddIns.dll.
    ''' </summary>
    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) _
        As Result _
        Implements IExternalCommand.Execute

        Dim ReturnValue As Result
        Dim InquiryAns As Integer = FileRoutines.GetInquiry

        ' Same early exit as UpdateEditKeynotes: answer 3 returns Succeeded without loading
        ' 2025AddIns.dll.
        If InquiryAns = 3 Then Exit Function


        ' Only this class name differs from UpdateEditKeynotes; the DLL, the path rule and the
        ' argument passing are the same.
        Dim [myClass] As String = "Revit.GARRILOR.RefreshKeynoteDB"
        Dim myPath As String = System.Reflection.Assembly.GetExecutingAssembly.Location.Replace("2025Bridge.dll", "2025AddIns.dll")
        Dim myNetworkPath As String
        Dim CommonCalls As New CommonRoutines
        myNetworkPath = CommonCalls.GetNetworkPathForDll("2025AddIns.dll")
        FileRoutines.GetFileUpdates(myPath, myNetworkPath)
        Dim myAssembly As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(myPath)
        Dim myAddIn As Object = myAssembly.CreateInstance([myClass])
        Dim invokeArgs As Object() = New Object() {revit, message, elements}
        ReturnValue = myAddIn.GetType.InvokeMember("Execute", System.Reflection.BindingFlags.InvokeMethod, Nothing, myAddIn, invokeArgs)
        ' Without this copy Revit would keep the message it passed in, because message entered the
        ' array by value.
        message = CStr(invokeArgs(1))

        Return ReturnValue

    End Function
End Class

''' <summary>
''' Revit reads these attributes from the class it invokes, so each bridge class carries its own
''' copy; attributes on the forwarded target class play no part in how Revit runs the command.
''' </summary>
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual),
Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual),
Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.UsingCommandData)>
Public Class UpdateOpenProjectFolder
    Implements IExternalCommand

    ''' <summary>
    ''' Uses the same steps to forward to Revit.GARRILOR.OpenProjectFolder in 2025AddIns.dll.
    ''' </summary>
    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) _
        As Result _
        Implements IExternalCommand.Execute

        Dim ReturnValue As Result
        Dim InquiryAns As Integer = FileRoutines.GetInquiry

        If InquiryAns = 3 Then Exit Function


        ' Target class for this button; a misspelling surfaces only at run time, as the
        ' NullReferenceException after CreateInstance.
        Dim [myClass] As String = "Revit.GARRILOR.OpenProjectFolder"
        Dim myPath As String = System.Reflection.Assembly.GetExecutingAssembly.Location.Replace("2025Bridge.dll", "2025AddIns.dll")
        Dim myNetworkPath As String
        Dim CommonCalls As New CommonRoutines
        myNetworkPath = CommonCalls.GetNetworkPathForDll("2025AddIns.dll")
        ' Called on every press, before LoadFrom, with the same two paths as the other
        ' 2025AddIns.dll commands.
        FileRoutines.GetFileUpdates(myPath, myNetworkPath)
        Dim myAssembly As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(myPath)
        Dim myAddIn As Object = myAssembly.CreateInstance([myClass])
        Dim invokeArgs As Object() = New Object() {revit, message, elements}
        ReturnValue = myAddIn.GetType.InvokeMember("Execute", System.Reflection.BindingFlags.InvokeMethod, Nothing, myAddIn, invokeArgs)
        message = CStr(invokeArgs(1))

        Return ReturnValue

    End Function
End Class
'#################################################################################################
''' <summary>
''' RF Automation
''' </summary>
Public Class UpdateRFAutomation

    ''' <summary>
    ''' Not an IExternalCommand and without command attributes, so Revit does not run it from a
    ''' button; the calling code hands it a UIApplication. With no As clause the function returns
    ''' Object.
    ''' </summary>
    Function Execute(ByVal ReceivedApp As UIApplication)
        Dim ReturnValue As Result

        Dim InquiryAns As Integer = FileRoutines.GetInquiry

        ' Here Exit Function returns Nothing, the Object default, rather than Result.Succeeded as
        ' in the command classes.
        If InquiryAns = 3 Then Exit Function

        Dim [myClass] As String = "Revit.GARRILOR.RFAutomation"
        ' Targets 2025ParameterXfmr.dll instead of 2025AddIns.dll but finds it by the same
        ' same-folder Replace rule.
        Dim myPath As String = System.Reflection.Assembly.GetExecutingAssembly.Location.Replace("2025Bridge.dll", "2025ParameterXfmr.dll")
        Dim myNetworkPath As String
        Dim CommonCalls As New CommonRoutines
        myNetworkPath = CommonCalls.GetNetworkPathForDll("2025ParameterXfmr.dll")
        FileRoutines.GetFileUpdates(myPath, myNetworkPath)
        Dim myAssembly As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(myPath)
        Dim myAddIn As Object = myAssembly.CreateInstance([myClass])
        ' Passes the UIApplication as the only argument, so the target's Execute must take one
        ' parameter of that type; nothing is passed ByRef, so no message comes back. The Object
        ' result is converted to Result on assignment and boxed again on return.
        ReturnValue = myAddIn.GetType.InvokeMember("Execute", System.Reflection.BindingFlags.InvokeMethod, Nothing, myAddIn, New Object() {ReceivedApp})

        Return ReturnValue
    End Function
End Class

<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual),
Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual),
Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.UsingCommandData)>
Public Class UpdateRunRFAutomator
    Implements IExternalCommand

    ''' <summary>
    ''' Forwards to Revit.GARRILOR.RunRFAutomator in 2025ParameterXfmr.dll with the three command
    ''' arguments, unlike UpdateRFAutomation.
    ''' </summary>
    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) _
        As Result _
        Implements IExternalCommand.Execute

        Dim ReturnValue As Result
        Dim InquiryAns As Integer = FileRoutines.GetInquiry

        ' Answer 3 returns Result.Succeeded here, because this Execute is declared As Result.
        If InquiryAns = 3 Then Exit Function

        Dim [myClass] As String = "Revit.GARRILOR.RunRFAutomator"
        ' Shares the 2025ParameterXfmr.dll path with UpdateRFAutomation, so both load and update
        ' the same file.
        Dim myPath As String = System.Reflection.Assembly.GetExecutingAssembly.Location.Replace("2025Bridge.dll", "2025ParameterXfmr.dll")
        Dim myNetworkPath As String
        Dim CommonCalls As New CommonRoutines
        myNetworkPath = CommonCalls.GetNetworkPathForDll("2025ParameterXfmr.dll")
        FileRoutines.GetFileUpdates(myPath, myNetworkPath)
        Dim myAssembly As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(myPath)
        Dim myAddIn As Object = myAssembly.CreateInstance([myClass])
        ' Unlike UpdateRFAutomation, passes all three command arguments, so the target's message
        ' comes back through index 1.
        Dim invokeArgs As Object() = New Object() {revit, message, elements}
        ReturnValue = myAddIn.GetType.InvokeMember("Execute", System.Reflection.BindingFlags.InvokeMethod, Nothing, myAddIn, invokeArgs)
        message = CStr(invokeArgs(1))

        Return ReturnValue

    End Function
End Class
'#################################################################################################
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual),
Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual),
Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.UsingCommandData)>
Public Class UpdateCSRunner
    Implements IExternalCommand

    ''' <summary>
    ''' Forwards to Revit.GARRILOR.CSRunner in 2025AddIns.dll using the same steps.
    ''' </summary>
    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) _
        As Result _
        Implements IExternalCommand.Execute

        Dim ReturnValue As Result
        Dim InquiryAns As Integer = FileRoutines.GetInquiry

        If InquiryAns = 3 Then Exit Function

        ' Reached through 2025AddIns.dll like the keynote commands.
        Dim [myClass] As String = "Revit.GARRILOR.CSRunner"
        Dim myPath As String = System.Reflection.Assembly.GetExecutingAssembly.Location.Replace("2025Bridge.dll", "2025AddIns.dll")
        Dim myNetworkPath As String
        Dim CommonCalls As New CommonRoutines
        myNetworkPath = CommonCalls.GetNetworkPathForDll("2025AddIns.dll")
        FileRoutines.GetFileUpdates(myPath, myNetworkPath)
        Dim myAssembly As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(myPath)
        Dim myAddIn As Object = myAssembly.CreateInstance([myClass])
        Dim invokeArgs As Object() = New Object() {revit, message, elements}
        ' If the target's Execute throws, the exception propagates out of this Execute and the
        ' message copy below never runs.
        ReturnValue = myAddIn.GetType.InvokeMember("Execute", System.Reflection.BindingFlags.InvokeMethod, Nothing, myAddIn, invokeArgs)
        message = CStr(invokeArgs(1))

        Return ReturnValue

    End Function
End Class
'#################################################################################################
''' <summary>
''' Derives from MarshalByRefObject, so callers in another AppDomain reach an instance through a
''' proxy.
''' </summary>
Class DavidsAssemblyProxy
    Inherits MarshalByRefObject

    ''' <summary>
    ''' Shows a fixed message box and returns.
    ''' </summary>
    Sub RunStuff()
        MsgBox("going stuff")
    End Sub
End Class
'#################################################################################################
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual),
Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual),
Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.UsingCommandData)>
Public Class UpdatePowerSuite
    Implements IExternalCommand

    ''' <summary>
    ''' Forwards to Revit.GARRILOR.PowerSuite in 2025AddIns.dll using the same steps.
    ''' </summary>
    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) _
        As Result _
        Implements IExternalCommand.Execute

        Dim ReturnValue As Result
        Dim InquiryAns As Integer = FileRoutines.GetInquiry

        If InquiryAns = 3 Then Exit Function

        ' Target class for this button in 2025AddIns.dll.
        Dim [myClass] As String = "Revit.GARRILOR.PowerSuite"
        Dim myPath As String = System.Reflection.Assembly.GetExecutingAssembly.Location.Replace("2025Bridge.dll", "2025AddIns.dll")
        Dim myNetworkPath As String
        Dim CommonCalls As New CommonRoutines
        myNetworkPath = CommonCalls.GetNetworkPathForDll("2025AddIns.dll")
        FileRoutines.GetFileUpdates(myPath, myNetworkPath)
        Dim myAssembly As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(myPath)
        ' A new instance is made on each press, so state held in the target's instance fields does
        ' not survive from one press to the next.
        Dim myAddIn As Object = myAssembly.CreateInstance([myClass])
        Dim invokeArgs As Object() = New Object() {revit, message, elements}
        ReturnValue = myAddIn.GetType.InvokeMember("Execute", System.Reflection.BindingFlags.InvokeMethod, Nothing, myAddIn, invokeArgs)
        message = CStr(invokeArgs(1))

        Return ReturnValue

    End Function
End Class
'#################################################################################################
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual),
Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual),
Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.UsingCommandData)>
Public Class UpdateRetrieveDBChanges
    Implements IExternalCommand

    ''' <summary>
    ''' Forwards to Revit.GARRILOR.RetrieveDBChanges in 2025AddIns.dll using the same steps.
    ''' </summary>
    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) _
        As Result _
        Implements IExternalCommand.Execute

        Dim ReturnValue As Result
        Dim InquiryAns As Integer = FileRoutines.GetInquiry

        If InquiryAns = 3 Then Exit Function

        Dim [myClass] As String = "Revit.GARRILOR.RetrieveDBChanges"
        ' Same path as the other 2025AddIns.dll commands, so they all load one file, and
        ' GetFileUpdates runs against it on each press.
        Dim myPath As String = System.Reflection.Assembly.GetExecutingAssembly.Location.Replace("2025Bridge.dll", "2025AddIns.dll")
        Dim myNetworkPath As String
        Dim CommonCalls As New CommonRoutines
        myNetworkPath = CommonCalls.GetNetworkPathForDll("2025AddIns.dll")
        FileRoutines.GetFileUpdates(myPath, myNetworkPath)
        Dim myAssembly As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(myPath)
        Dim myAddIn As Object = myAssembly.CreateInstance([myClass])
        Dim invokeArgs As Object() = New Object() {revit, message, elements}
        ReturnValue = myAddIn.GetType.InvokeMember("Execute", System.Reflection.BindingFlags.InvokeMethod, Nothing, myAddIn, invokeArgs)
        message = CStr(invokeArgs(1))

        Return ReturnValue


    End Function
End Class
'#################################################################################################
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual),
Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual),
Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.UsingCommandData)>
Public Class UpdateRemoveFromCkt
    Implements IExternalCommand

    ''' <summary>
    ''' Forwards to Revit.GARRILOR.RemoveFromCkt in 2025AddIns.dll using the same steps.
    ''' </summary>
    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) _
        As Result _
        Implements IExternalCommand.Execute

        Dim ReturnValue As Result
        Dim InquiryAns As Integer = FileRoutines.GetInquiry

        If InquiryAns = 3 Then Exit Function

        ' Target class for this button in 2025AddIns.dll.
        Dim [myClass] As String = "Revit.GARRILOR.RemoveFromCkt"
        Dim myPath As String = System.Reflection.Assembly.GetExecutingAssembly.Location.Replace("2025Bridge.dll", "2025AddIns.dll")
        Dim myNetworkPath As String
        Dim CommonCalls As New CommonRoutines
        myNetworkPath = CommonCalls.GetNetworkPathForDll("2025AddIns.dll")
        FileRoutines.GetFileUpdates(myPath, myNetworkPath)
        Dim myAssembly As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(myPath)
        Dim myAddIn As Object = myAssembly.CreateInstance([myClass])
        ' message goes in holding the text Revit supplied, and the target may overwrite it.
        Dim invokeArgs As Object() = New Object() {revit, message, elements}
        ReturnValue = myAddIn.GetType.InvokeMember("Execute", System.Reflection.BindingFlags.InvokeMethod, Nothing, myAddIn, invokeArgs)
        message = CStr(invokeArgs(1))

        Return ReturnValue

    End Function
End Class
'#################################################################################################
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual),
Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual),
Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.UsingCommandData)>
Public Class UpdateMergeCkts
    Implements IExternalCommand

    ''' <summary>
    ''' Forwards to Revit.GARRILOR.MergeCkts in 2025AddIns.dll using the same steps.
    ''' </summary>
    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) _
        As Result _
        Implements IExternalCommand.Execute

        ' Result from the target, or unused when answer 3 leaves early.
        Dim ReturnValue As Result
        Dim InquiryAns As Integer = FileRoutines.GetInquiry

        If InquiryAns = 3 Then Exit Function

        Dim [myClass] As String = "Revit.GARRILOR.MergeCkts"
        Dim myPath As String = System.Reflection.Assembly.GetExecutingAssembly.Location.Replace("2025Bridge.dll", "2025AddIns.dll")
        Dim myNetworkPath As String
        Dim CommonCalls As New CommonRoutines
        myNetworkPath = CommonCalls.GetNetworkPathForDll("2025AddIns.dll")
        FileRoutines.GetFileUpdates(myPath, myNetworkPath)
        Dim myAssembly As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(myPath)
        Dim myAddIn As Object = myAssembly.CreateInstance([myClass])
        Dim invokeArgs As Object() = New Object() {revit, message, elements}
        ' If the target has no public Execute that accepts these three argument types,
        ' InvokeMember throws MissingMethodException.
        ReturnValue = myAddIn.GetType.InvokeMember("Execute", System.Reflection.BindingFlags.InvokeMethod, Nothing, myAddIn, invokeArgs)
        message = CStr(invokeArgs(1))

        Return ReturnValue

    End Function
End Class
'#################################################################################################
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual),
Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual),
Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.UsingCommandData)>
Public Class UpdateWorksetMerge
    Implements IExternalCommand

    ''' <summary>
    ''' Forwards to Revit.GARRILOR.WorksetMerge in 2025AddIns.dll using the same steps.
    ''' </summary>
    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) _
        As Result _
        Implements IExternalCommand.Execute

        Dim ReturnValue As Result
        Dim InquiryAns As Integer = FileRoutines.GetInquiry

        If InquiryAns = 3 Then Exit Function

        ' Target class for this button in 2025AddIns.dll.
        Dim [myClass] As String = "Revit.GARRILOR.WorksetMerge"
        Dim myPath As String = System.Reflection.Assembly.GetExecutingAssembly.Location.Replace("2025Bridge.dll", "2025AddIns.dll")
        Dim myNetworkPath As String
        Dim CommonCalls As New CommonRoutines
        myNetworkPath = CommonCalls.GetNetworkPathForDll("2025AddIns.dll")
        FileRoutines.GetFileUpdates(myPath, myNetworkPath)
        Dim myAssembly As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(myPath)
        Dim myAddIn As Object = myAssembly.CreateInstance([myClass])
        Dim invokeArgs As Object() = New Object() {revit, message, elements}
        ReturnValue = myAddIn.GetType.InvokeMember("Execute", System.Reflection.BindingFlags.InvokeMethod, Nothing, myAddIn, invokeArgs)
        ' Hands the target's message to Revit through this method's ByRef parameter.
        message = CStr(invokeArgs(1))

        Return ReturnValue

    End Function
End Class
'#################################################################################################
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual),
Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual),
Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.UsingCommandData)>
Public Class UpdateSpaceAndZoneTools
    Implements IExternalCommand

    ''' <summary>
    ''' Forwards to Revit.GARRILOR.SpaceAndZoneTools in 2025AddIns.dll using the same steps.
    ''' </summary>
    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) _
        As Result _
        Implements IExternalCommand.Execute

        Dim ReturnValue As Result
        Dim InquiryAns As Integer = FileRoutines.GetInquiry

        If InquiryAns = 3 Then Exit Function

        Dim [myClass] As String = "Revit.GARRILOR.SpaceAndZoneTools"
        ' The target DLL must sit beside the bridge DLL, as in the other commands.
        Dim myPath As String = System.Reflection.Assembly.GetExecutingAssembly.Location.Replace("2025Bridge.dll", "2025AddIns.dll")
        Dim myNetworkPath As String
        Dim CommonCalls As New CommonRoutines
        myNetworkPath = CommonCalls.GetNetworkPathForDll("2025AddIns.dll")
        FileRoutines.GetFileUpdates(myPath, myNetworkPath)
        Dim myAssembly As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(myPath)
        Dim myAddIn As Object = myAssembly.CreateInstance([myClass])
        Dim invokeArgs As Object() = New Object() {revit, message, elements}
        ReturnValue = myAddIn.GetType.InvokeMember("Execute", System.Reflection.BindingFlags.InvokeMethod, Nothing, myAddIn, invokeArgs)
        message = CStr(invokeArgs(1))

        ' Returns whatever Result the target's Execute returned, converted from Object.
        Return ReturnValue
    End Function
End Class
'#################################################################################################
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual),
Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual),
Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.UsingCommandData)>
Public Class UpdateRaytraceCopyWindows
    Implements IExternalCommand

    ''' <summary>
    ''' Forwards to Revit.GARRILOR.RaytraceCopyWindows in 2025AddIns.dll using the same steps.
    ''' </summary>
    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) _
        As Result _
        Implements IExternalCommand.Execute

        Dim ReturnValue As Result
        Dim InquiryAns As Integer = FileRoutines.GetInquiry

        If InquiryAns = 3 Then Exit Function

        ' Target class for this button in 2025AddIns.dll.
        Dim [myClass] As String = "Revit.GARRILOR.RaytraceCopyWindows"
        Dim myPath As String = System.Reflection.Assembly.GetExecutingAssembly.Location.Replace("2025Bridge.dll", "2025AddIns.dll")
        Dim myNetworkPath As String
        Dim CommonCalls As New CommonRoutines
        myNetworkPath = CommonCalls.GetNetworkPathForDll("2025AddIns.dll")
        FileRoutines.GetFileUpdates(myPath, myNetworkPath)
        Dim myAssembly As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(myPath)
        Dim myAddIn As Object = myAssembly.CreateInstance([myClass])
        Dim invokeArgs As Object() = New Object() {revit, message, elements}
        ReturnValue = myAddIn.GetType.InvokeMember("Execute", System.Reflection.BindingFlags.InvokeMethod, Nothing, myAddIn, invokeArgs)
        message = CStr(invokeArgs(1))

        ' Passes the target's Result to Revit unchanged.
        Return ReturnValue

    End Function
End Class
