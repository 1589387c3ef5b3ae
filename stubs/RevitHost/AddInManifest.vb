' Stand-in for the host program's add-in manifest reading (.addin files):
'   <RevitAddIns>
'     <AddIn Type="Application">   (or Type="Command")
'       <Name/> <Assembly/> <FullClassName/> <AddInId/> <VendorId/> <Text/> (Text: a command's menu text)
'     </AddIn>
'   </RevitAddIns>
' A relative Assembly path is relative to the manifest's folder.
Imports System.IO
Imports System.Xml.Linq

''' <summary>One &lt;AddIn&gt; entry of a manifest.</summary>
Public Class AddInEntry
    Public Property Type As String = ""
    Public Property Name As String = ""
    ''' <summary>The assembly's full path.</summary>
    Public Property Assembly As String = ""
    Public Property FullClassName As String = ""
    Public Property AddInId As String = ""
    Public Property VendorId As String = ""
    Public Property Text As String = ""
    Public Property ManifestPath As String = ""

    Public ReadOnly Property IsApplication As Boolean
        Get
            Return String.Equals(Type, "Application", StringComparison.OrdinalIgnoreCase)
        End Get
    End Property
    Public ReadOnly Property IsCommand As Boolean
        Get
            Return String.Equals(Type, "Command", StringComparison.OrdinalIgnoreCase)
        End Get
    End Property

    ''' <summary>What a menu shows: the Text, else the Name, else the class name.</summary>
    Public ReadOnly Property DisplayText As String
        Get
            If Text <> "" Then Return Text
            If Name <> "" Then Return Name
            Return FullClassName
        End Get
    End Property
End Class

Public NotInheritable Class AddInManifest
    Private Sub New()
    End Sub

    ''' <summary>The places the host reads manifests from, for version 2025.</summary>
    Public Shared Function DefaultFolders() As List(Of String)
        Dim appData = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
        Dim programData = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
        Return New List(Of String) From {
            Path.Combine(appData, "Autodesk", "Revit", "Addins", "2025"),
            Path.Combine(programData, "Autodesk", "Revit", "Addins", "2025"),
            Path.Combine(programData, "Autodesk", "ApplicationPlugins")}
    End Function

    ''' <summary>The manifest files of the folders: *.addin in each folder itself, and at any depth inside its *.bundle folders.</summary>
    Public Shared Function FindManifests(folders As IEnumerable(Of String)) As List(Of String)
        Dim found As New List(Of String)
        For Each folder In folders
            If Not Directory.Exists(folder) Then Continue For
            found.AddRange(Directory.GetFiles(folder, "*.addin").OrderBy(Function(f) f, StringComparer.OrdinalIgnoreCase))
            For Each bundle In Directory.GetDirectories(folder, "*.bundle").OrderBy(Function(f) f, StringComparer.OrdinalIgnoreCase)
                found.AddRange(Directory.GetFiles(bundle, "*.addin", SearchOption.AllDirectories).OrderBy(Function(f) f, StringComparer.OrdinalIgnoreCase))
            Next
        Next
        Return found
    End Function

    ''' <summary>Reads the entries of one manifest file.</summary>
    Public Shared Function Read(manifestPath As String) As List(Of AddInEntry)
        Dim entries As New List(Of AddInEntry)
        Dim root = XDocument.Load(manifestPath).Root
        Dim folder = Path.GetDirectoryName(Path.GetFullPath(manifestPath))
        For Each a In root.Elements("AddIn")
            Dim e As New AddInEntry With {
                .Type = If(CStr(a.Attribute("Type")), ""),
                .Name = Value(a, "Name"),
                .FullClassName = Value(a, "FullClassName"),
                .AddInId = Value(a, "AddInId"),
                .VendorId = Value(a, "VendorId"),
                .Text = Value(a, "Text"),
                .ManifestPath = manifestPath}
            Dim asm = Value(a, "Assembly")
            If Path.DirectorySeparatorChar = "/"c Then asm = asm.Replace("\"c, "/"c)
            e.Assembly = If(asm = "", "", Path.GetFullPath(Path.Combine(folder, asm)))
            entries.Add(e)
        Next
        Return entries
    End Function

    Private Shared Function Value(a As XElement, name As String) As String
        Dim x = a.Element(name)
        Return If(x Is Nothing, "", x.Value.Trim())
    End Function
End Class
