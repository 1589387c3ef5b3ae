' Lets a user run C# source inside Revit. A CSharpRunner dialog collects the code, and once it
' reports ReadyToRunCode the text is compiled in memory against this add-in's assembly and every
' assembly it references. The class is then created by name, and its Execute method is called
' through reflection with "Built" and the current UIApplication. If there is no code, a monthly
' log file under My Documents records it when the dialog is running automation; otherwise a
' message box reports it. Compile and run errors go to message boxes.
Imports Autodesk.Revit

<Autodesk.Revit.Attributes.Transaction(Attributes.TransactionMode.Manual)>
<Autodesk.Revit.Attributes.Regeneration(Attributes.RegenerationOption.Manual)>
<Autodesk.Revit.Attributes.Journaling(Attributes.JournalingMode.UsingCommandData)>
Public Class CSRunner : Implements Autodesk.Revit.UI.IExternalCommand

    Public Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute

        ' The Using block disposes the dialog on every exit, including the Exit Function calls
        ' below, which leave Execute's Result at its default value.
        Using controls As New CSharpRunner(revit, "RFProjects")

        ' Select gives the path button focus, so it is the active control when the modal dialog
        ' opens.
        controls.OpenCSPathButton.Select()
        controls.ShowDialog()

        ' If the dialog closes without setting ReadyToRunCode, the command ends before any log
        ' folder is created or any code is compiled.
        If controls.ReadyToRunCode = False Then
            Exit Function
        End If

        Dim uiapp As Autodesk.Revit.UI.UIApplication = revit.Application

        Dim appDataPath As String
        appDataPath = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        Dim logPath As String = appDataPath & "\BradeRia Files\RFAutomation\Logs\"

        ' CreateDirectory also creates missing parent folders and does nothing when the folder
        ' already exists, so it can run on every call.
        My.Computer.FileSystem.CreateDirectory(logPath) 'Create the file path if it doesn't exist

        ' The month is not zero-padded, so a March log ends "-3_RFAutomationLog.txt"; all entries
        ' for one month go into one file.
        Dim logFileName As String = logPath & Date.Now.Year.ToString & "-" & Date.Now.Month.ToString & "_RFAutomationLog.txt"

        ' Code-box text equal to "File not found: " followed by the path box text counts as no
        ' code to run, as does an empty box; VB's Or evaluates both tests.
        If controls.CodeRichTextBox.Text = "File not found: " & controls.CSFilePathTextBox.Text Or controls.CodeRichTextBox.Text = "" Then
            If controls.RunningAutomation = True Then
                FileRoutines.WriteorCreateLog(logFileName, "[Revit " & uiapp.Application.VersionNumber & ": C# File Missing]" & vbTab & controls.CSFilePathTextBox.Text & " does not exist.")
            Else
                MsgBox("Please select or write code to run.", , "No Code Selected")
            End If
            Exit Function
        End If

        Dim errList As New List(Of String)
        'Compile the C# Code
        Dim objCSharp As Object
        Dim objParams As Object
        Dim objCompileResults As Object

        ' The provider is asked for compiler version v4.0 and is held As Object, like the other
        ' compile objects, so the calls below bind at run time.
        objCSharp = New Microsoft.CSharp.CSharpCodeProvider( _
        New Dictionary(Of String, String) From {{"CompilerVersion", "v4.0"}})
        ' GenerateInMemory writes no assembly file; the result is reached only through
        ' CompiledAssembly.
        objParams = New System.CodeDom.Compiler.CompilerParameters With {.GenerateExecutable = False, .GenerateInMemory = True}

        Dim Runtimescreen As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly

        ' Referencing this add-in and everything it references lets the script use its types and
        ' the Revit API without listing any references itself.
        objParams.ReferencedAssemblies.Add(Runtimescreen.Location) 'add this application to the references
        Dim asm As System.Reflection.AssemblyName() = Runtimescreen.GetReferencedAssemblies
        For Each asmname In asm
            ' Assembly.Load resolves each name to a loaded assembly to get its file Location; a
            ' failure here throws out of Execute, because it is outside the Try.
            objParams.ReferencedAssemblies.Add(System.Reflection.Assembly.Load(asmname).Location)
        Next

        With controls
            objCompileResults = objCSharp.CompileAssemblyFromSource(objParams, .CodeRichTextBox.Text)
        End With

        ' The Errors collection also holds warnings, so a warning also stops the run and appears
        ' in the list below.
        If objCompileResults.Errors.Count = 0 Then
            Try
                ' CreateInstance takes a full type name, so the script's class must be named
                ' BradeRiaAutomation with no namespace.
                Dim inst As Object = objCompileResults.CompiledAssembly.CreateInstance("BradeRiaAutomation") 'namespace.classname
                ' CreateInstance returns Nothing, rather than throwing, when the assembly has no
                ' type of that name.
                If inst Is Nothing Then
                    MsgBox("Class name 'BradeRiaAutomation' is missing which is required for the tool to function.", , "Class Missing")
                    Exit Function
                End If
                ' The script's public Execute must accept these two arguments, a String and the
                ' UIApplication; a missing method or a mismatched signature throws into the Catch.
                Dim parameters As Object() = {"Built", uiapp}
                inst.GetType().GetMethod("Execute").Invoke(inst, parameters)
            Catch ex As Exception
                MsgBox(ex.Message, , "Error in Executing C# Code")
            End Try
        Else
            Dim errText As String = ""
            'Output Errors from parsing:
            For Each ex As Object In objCompileResults.Errors
                errList.Add(ex.ToString)
                errText = errText & vbCrLf & ex.ToString
            Next
            MsgBox("Compile Errors:" & errText, , "Compile Errors in C# Code")
        End If

        End Using
    End Function

End Class
