Imports Microsoft.CodeAnalysis.CSharp
Imports Microsoft.CodeAnalysis
Imports System.Reflection
Imports System.Linq

Public Class CompilerRunner
    Public Shared Function CompileAndRunCSharpCode(code As String, MyUIApp As Autodesk.Revit.UI.UIApplication) As String
        ' The return value stays empty on success; every failure surfaces as an exception instead.
        CompileAndRunCSharpCode = ""
        ' Create compilation compilerOptions
        Dim compilerOptions As New CSharpCompilationOptions(OutputKind.DynamicallyLinkedLibrary)

        ' Parse the C# code into a syntax tree
        Dim syntaxTree = CSharpSyntaxTree.ParseText(code)

        ' Create the C# compilation unit
        Dim compilation = CSharpCompilation.Create("DynamicAssembly", New SyntaxTree() {syntaxTree}, GetReferencedAssemblies(), compilerOptions)

        ' Create a memory stream to store the compiled assembly
        Dim ms As New IO.MemoryStream()

        ' Emit the compiled code to the memory stream
        Dim result = compilation.Emit(ms)

        ' Check for compilation errors
        If Not result.Success Then
            ' Only errors and warnings promoted to errors are reported; plain warnings never block
            ' or appear.
            Dim errors As IEnumerable(Of Diagnostic) = result.Diagnostics.Where(Function(diagnostic) diagnostic.IsWarningAsError Or diagnostic.Severity = DiagnosticSeverity.Error)
            Dim errorMessage As String = ""
            For Each errorEntry In errors
                errorMessage &= $"{errorEntry.Id}: {errorEntry.GetMessage()} {vbCrLf}"
            Next
            ' Each diagnostic becomes one line, such as "CS0103: The name 'x' does not exist in
            ' the current context".
            Throw New Exception($"Compilation failed:{vbCrLf}{errorMessage}")
        End If

        ' Seek to the beginning of the memory stream
        ms.Seek(0, IO.SeekOrigin.Begin)

        ' Load the compiled assembly
        Dim assembly As Assembly = Assembly.Load(ms.ToArray())

        ' Find the class by name
        Dim classType As Type = assembly.[GetType]("BradeRiaAutomation")
        ' The lookup uses the full type name, so the class must be declared outside any namespace.
        If classType IsNot Nothing Then
            ' Create an instance of the class
            Dim instance As Object = Activator.CreateInstance(classType)

            ' Find the method by name
            Dim methodInfo As MethodInfo = classType.GetMethod("Execute")
            If methodInfo IsNot Nothing Then
                ' Invoke the method on the instance
                Dim args As Object() = {"Built", MyUIApp} ' Arguments passed to the method Execute
                Dim result1 As Object = methodInfo.Invoke(instance, args)
                ' Process the result if necessary
            Else
                Throw New Exception($"Unable to find or start method 'Execute' in the provided code.")
            End If
        Else
            Throw New Exception($"Unable to find or start class 'BradeRiaAutomation' in the provided code.")
        End If
    End Function

    ''' <summary>
    ''' Scripts can use any assembly already loaded in the process, Revit API included.
    ''' </summary>
    Private Shared Function GetReferencedAssemblies() As IEnumerable(Of MetadataReference)
        Dim references As New List(Of MetadataReference)()

        ' Add references to the necessary assemblies
        For Each assembly In AppDomain.CurrentDomain.GetAssemblies()
            ' Assemblies loaded from bytes, including earlier scripts, have no file path and
            ' cannot be referenced.
            If Not assembly.IsDynamic AndAlso Not String.IsNullOrWhiteSpace(assembly.Location) Then
                references.Add(MetadataReference.CreateFromFile(assembly.Location))
            End If
        Next

        Return references
    End Function
End Class
