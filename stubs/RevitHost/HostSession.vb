' Stand-in for the host program's session (the part of Revit.exe that runs add-ins), without a window:
' it reads the manifests, loads each application and calls OnStartup, opens model files, runs commands
' with ExternalCommandData on the active document, raises Idling and runs raised external events, and
' calls OnShutdown. MainForm is a thin window over it; tests drive it directly.
Imports System.IO
Imports System.Reflection
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

''' <summary>An application add-in that was loaded, with what its OnStartup returned.</summary>
Public Class LoadedApplication
    Public Property Entry As AddInEntry
    Public Property Instance As IExternalApplication
    Public Property StartupResult As Result
    ''' <summary>The exception OnStartup threw (Nothing when it returned).</summary>
    Public Property StartupError As Exception
End Class

Public Class HostSession
    Private ReadOnly mUIControlledApp As UIControlledApplication
    Private mStarted, mShutDown As Boolean

    Public Sub New()
        Application = New Autodesk.Revit.ApplicationServices.Application()
        UIApplication = New UIApplication(Application)
        mUIControlledApp = New UIControlledApplication(Application)
        AddHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf ResolveLoaded
    End Sub

    Public ReadOnly Property Application As Autodesk.Revit.ApplicationServices.Application
    Public ReadOnly Property UIApplication As UIApplication

    ''' <summary>Where manifests are read from; the host's places unless changed before Start.</summary>
    Public Property ManifestFolders As List(Of String) = AddInManifest.DefaultFolders()
    ''' <summary>Every manifest entry read at Start (applications and commands).</summary>
    Public ReadOnly Property AddIns As New List(Of AddInEntry)
    Public ReadOnly Property Applications As New List(Of LoadedApplication)
    ''' <summary>What the session did and what failed, a line each.</summary>
    Public ReadOnly Property Log As New List(Of String)
    ''' <summary>The message the last command gave back.</summary>
    Public Property LastMessage As String = ""

    Public ReadOnly Property Commands As List(Of AddInEntry)
        Get
            Return AddIns.Where(Function(a) a.IsCommand).ToList()
        End Get
    End Property

    Private Sub Note(text As String)
        Log.Add(text)
        Trace.WriteLine("RevitHost: " & text)
    End Sub

    ''' <summary>Folders of the add-in assemblies loaded so far.</summary>
    Private ReadOnly mAddInFolders As New List(Of String)

    Private Function LoadAddIn(path As String) As [Assembly]
        Dim asm = [Assembly].LoadFrom(path)
        Dim folder = IO.Path.GetDirectoryName(asm.Location)
        If Not mAddInFolders.Contains(folder) Then mAddInFolders.Add(folder)
        Return asm
    End Function

    ''' <summary>
    ''' An assembly the add-ins need that was not found: one already loaded (RevitAPI, another add-in) by name,
    ''' else a file of that name beside the add-ins (for example a resource reader that Type.GetType asks for).
    ''' </summary>
    Private Function ResolveLoaded(sender As Object, e As ResolveEventArgs) As [Assembly]
        Dim name = New AssemblyName(e.Name).Name
        Dim loaded = AppDomain.CurrentDomain.GetAssemblies().FirstOrDefault(Function(a) a.GetName().Name = name)
        If loaded IsNot Nothing Then Return loaded
        For Each folder In mAddInFolders.ToList()
            Dim candidate = IO.Path.Combine(folder, name & ".dll")
            If File.Exists(candidate) Then Return [Assembly].LoadFrom(candidate)
        Next
        Return Nothing
    End Function

    ''' <summary>Reads the manifests, calls each application's OnStartup, then raises ApplicationInitialized.</summary>
    Public Sub Start()
        If mStarted Then Throw New InvalidOperationException("The session has already started.")
        mStarted = True
        For Each manifest In AddInManifest.FindManifests(ManifestFolders)
            Try
                AddIns.AddRange(AddInManifest.Read(manifest))
            Catch ex As Exception
                Note("Manifest " & manifest & " could not be read: " & ex.Message)
            End Try
        Next
        For Each entry In AddIns.Where(Function(a) a.IsApplication)
            Dim loaded As New LoadedApplication With {.Entry = entry, .StartupResult = Result.Failed}
            Try
                Dim asm = LoadAddIn(entry.Assembly)
                loaded.Instance = DirectCast(asm.CreateInstance(entry.FullClassName), IExternalApplication)
                If loaded.Instance Is Nothing Then Throw New TypeLoadException("Class " & entry.FullClassName & " is not in " & entry.Assembly & ".")
                loaded.StartupResult = loaded.Instance.OnStartup(mUIControlledApp)
                Note("OnStartup " & entry.FullClassName & ": " & loaded.StartupResult.ToString())
            Catch ex As Exception
                loaded.StartupError = ex
                Note("Add-in " & entry.Name & " (" & entry.FullClassName & ") failed to start: " & ex.ToString())
            End Try
            Applications.Add(loaded)
        Next
        Application.RaiseApplicationInitialized()
    End Sub

    '---------------------------------------------------------------- documents

    Public ReadOnly Property ActiveDocument As Document
        Get
            Return Application.ActiveDocument
        End Get
    End Property

    ''' <summary>Opens a model file, makes it the active document and raises DocumentOpened.</summary>
    Public Function OpenDocument(path As String) As Document
        Dim doc = Application.OpenDocument(IO.Path.GetFullPath(path), True)
        Note("Opened " & doc.PathName)
        Return doc
    End Function

    Public Sub SaveDocument()
        ActiveDocument.Save()
        Note("Saved " & ActiveDocument.PathName)
    End Sub

    Public Sub CloseDocument()
        Dim doc = ActiveDocument
        Application.CloseDocument(doc)
        Note("Closed " & doc.PathName)
    End Sub

    ''' <summary>
    ''' Answers for the next picks, each taken in turn instead of asking in the pick dialog: an XYZ for a point
    ''' (two for PickBox's corners), an ElementId, Element or Reference for PickObject, a list of them for
    ''' PickObjects; Nothing cancels that pick.
    ''' </summary>
    Public ReadOnly Property PickAnswers As Queue(Of Object)
        Get
            Return Application.PickAnswers
        End Get
    End Property

    ''' <summary>Makes these elements the active document's selection (what commands find in Selection).</summary>
    Public Sub SelectElements(ids As IEnumerable(Of ElementId))
        UIApplication.ActiveUIDocument.Selection.SetElementIds(ids.ToList())
    End Sub

    ''' <summary>The elements that the active document's view was last zoomed to (UIDocument.ShowElements).</summary>
    Public ReadOnly Property ShownElementIds As List(Of ElementId)
        Get
            Return New List(Of ElementId)(ActiveDocument.ShownIds)
        End Get
    End Property

    '---------------------------------------------------------------- ribbon

    Public ReadOnly Property TabNames As List(Of String)
        Get
            Return Application.RibbonTabs.Select(Function(t) t.Name).ToList()
        End Get
    End Property

    Public Function GetPanels(tabName As String) As List(Of RibbonPanel)
        Return Application.RibbonTabs.First(Function(t) t.Name = tabName).Panels.ToList()
    End Function

    ''' <summary>Every push button of the ribbon, those in pull-downs included.</summary>
    Public Function AllPushButtons() As List(Of PushButton)
        Dim buttons As New List(Of PushButton)
        For Each ribbonTab In Application.RibbonTabs
            For Each panel In ribbonTab.Panels
                For Each item In panel.GetItems()
                    If TypeOf item Is PushButton Then buttons.Add(DirectCast(item, PushButton))
                    If TypeOf item Is PulldownButton Then buttons.AddRange(DirectCast(item, PulldownButton).GetItems())
                Next
            Next
        Next
        Return buttons
    End Function

    ''' <summary>The push button with this name (or, failing that, this text with line breaks as spaces).</summary>
    Public Function FindButton(nameOrText As String) As PushButton
        Dim all = AllPushButtons()
        Dim b = all.FirstOrDefault(Function(p) p.Name = nameOrText)
        If b Is Nothing Then b = all.FirstOrDefault(Function(p) If(p.ItemText, "").Replace(vbLf, " ").Trim() = nameOrText)
        Return b
    End Function

    '---------------------------------------------------------------- commands

    ''' <summary>Runs the command of the ribbon button with this name or text, as a click does.</summary>
    Public Function ClickButton(nameOrText As String) As Result
        Dim b = FindButton(nameOrText)
        If b Is Nothing Then Throw New ArgumentException("No ribbon button """ & nameOrText & """.")
        Return RunCommand(b.AssemblyName, b.ClassName)
    End Function

    ''' <summary>
    ''' Loads the assembly (Assembly.LoadFrom), makes the class and calls its Execute with command data on the
    ''' active document and an empty element set. Exceptions from the command are passed on to the caller.
    ''' </summary>
    Public Function RunCommand(assemblyPath As String, className As String) As Result
        Dim asm = LoadAddIn(assemblyPath)
        Dim command = TryCast(asm.CreateInstance(className), IExternalCommand)
        If command Is Nothing Then Throw New TypeLoadException("Class " & className & " in " & assemblyPath & " is not an external command.")
        Dim data As New ExternalCommandData(UIApplication)
        Dim message As String = ""
        Dim elements As New ElementSet()
        Dim result = command.Execute(data, message, elements)
        LastMessage = If(message, "")
        Note("Command " & className & ": " & result.ToString() & If(LastMessage <> "", " (" & LastMessage & ")", ""))
        RunPostedPlacements()
        Return result
    End Function

    ''' <summary>Runs the placements the command posted: one instance of each type, at a point the user picks.</summary>
    Public Sub RunPostedPlacements()
        Do While Application.PostedPlacements.Count > 0
            Dim type = Application.PostedPlacements(0)
            Application.PostedPlacements.RemoveAt(0)
            Try
                If TypeOf type Is FamilySymbol Then Call New UIDocument(type.Document).PlaceInstance(DirectCast(type, FamilySymbol))
            Catch ex As Autodesk.Revit.Exceptions.OperationCanceledException
                Note("Placement of " & type.Name & " cancelled")
            End Try
        Loop
    End Sub

    '---------------------------------------------------------------- idling, external events, shut-down

    ''' <summary>Raises Idling, then runs the external events that were raised; returns how many ran.</summary>
    Public Function RaiseIdling() As Integer
        Application.RaiseIdling(UIApplication)
        Return RunExternalEvents()
    End Function

    ''' <summary>Runs the handlers of the raised external events; returns how many ran.</summary>
    Public Function RunExternalEvents() As Integer
        Return ExternalEvent.RunRaised(UIApplication)
    End Function

    ''' <summary>Calls OnShutdown of every application that started, in start order.</summary>
    Public Sub Shutdown()
        If mShutDown Then Return
        mShutDown = True
        For Each loaded In Applications.Where(Function(a) a.Instance IsNot Nothing AndAlso a.StartupError Is Nothing)
            Try
                Dim r = loaded.Instance.OnShutdown(mUIControlledApp)
                Note("OnShutdown " & loaded.Entry.FullClassName & ": " & r.ToString())
            Catch ex As Exception
                Note("OnShutdown " & loaded.Entry.FullClassName & " failed: " & ex.ToString())
            End Try
        Next
        RemoveHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf ResolveLoaded
    End Sub
End Class
