' Defines three Revit commands. Two open a form modally and return Succeeded, because their
' ReturnValue is never assigned and keeps the Result default of 0. The third forwards to a class
' in 2025AddIns.dll, in the same way as the bridge commands that load their targets by reflection.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB

<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual),
 Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual),
 Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.UsingCommandData)>
Public Class UpdateLicenseInfo
    Implements IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) _
        As Result _
        Implements IExternalCommand.Execute

        ' Keeps its default, Result.Succeeded, whatever happens in the form.
        Dim ReturnValue As Result


        Dim myForm As New LicenseInfoForm
        ' ShowDialog blocks Revit's command until the form closes; its DialogResult is not read.
        myForm.ShowDialog()


        Return ReturnValue
    End Function
End Class
'##################################################################
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual),
 Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual),
 Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.UsingCommandData)>
Public Class ConfigureToolbar
    Implements IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) _
        As Result _
        Implements IExternalCommand.Execute

        Dim ReturnValue As Result
        ' Using disposes the options form once its dialog closes, even if ShowDialog throws.
        Using myForm As New RFOptionsForm

            myForm.ShowDialog()
        End Using

        Return ReturnValue
    End Function
End Class
'##################################################################

<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual),
 Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual),
 Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.UsingCommandData)>
Public Class UpdateReferenceDB
    Implements IExternalCommand

    ''' <summary>
    ''' Forwards to Revit.GARRILOR.ReferenceDB in 2025AddIns.dll using the same steps as the
    ''' commands in Revit_GetExternalApplications.vb. Answer 3 exits with Succeeded before anything
    ''' is loaded.
    ''' </summary>
    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) _
        As Result _
        Implements IExternalCommand.Execute

        Dim ReturnValue As Result
        Dim InquiryAns As Integer = FileRoutines.GetInquiry

        If InquiryAns = 3 Then Exit Function

        Dim [myClass] As String = "Revit.GARRILOR.ReferenceDB"
        ' The target is found beside the running assembly, and the Replace takes effect only when
        ' that assembly's file is named 2025Bridge.dll.
        Dim myPath As String = System.Reflection.Assembly.GetExecutingAssembly.Location.Replace("2025Bridge.dll", "2025AddIns.dll")
        Dim myNetworkPath As String
        Dim CommonCalls As New CommonRoutines
        myNetworkPath = CommonCalls.GetNetworkPathForDll("2025AddIns.dll")
        FileRoutines.GetFileUpdates(myPath, myNetworkPath)
        Dim myAssembly As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(myPath)
        Dim myAddIn As Object = myAssembly.CreateInstance([myClass])
        Dim invokeArgs As Object() = New Object() {revit, message, elements}
        ReturnValue = myAddIn.GetType.InvokeMember("Execute", System.Reflection.BindingFlags.InvokeMethod, Nothing, myAddIn, invokeArgs)
        ' Reflection wrote the target's ByRef message into index 1; copying it here returns it to
        ' Revit.
        message = CStr(invokeArgs(1))

        Return ReturnValue

    End Function
End Class
