' Stand-in for the host API's Autodesk.Revit.UI: add-in entry points (IExternalApplication,
' IExternalCommand, external events), the UI application and documents, command data and TaskDialog.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.ApplicationServices

Namespace Autodesk.Revit.UI

    Public Enum Result
        Failed = -1
        Succeeded = 0
        Cancelled = 1
    End Enum

    Public Interface IExternalApplication
        Function OnStartup(application As UIControlledApplication) As Result
        Function OnShutdown(application As UIControlledApplication) As Result
    End Interface

    Public Interface IExternalCommand
        Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result
    End Interface

    Public Interface IExternalEventHandler
        Sub Execute(app As UIApplication)
        Function GetName() As String
    End Interface

    Public Enum ExternalEventRequest
        Accepted = 0
        Pending = 1
        Denied = 2
        TimedOut = 3
    End Enum

    ''' <summary>An event an add-in raises from a modeless window; the host runs its handler when it is idle.</summary>
    Public Class ExternalEvent
        ''' <summary>Raised events waiting for the host (shared by the process, like the host's own queue).</summary>
        Friend Shared ReadOnly Raised As New List(Of ExternalEvent)
        Private ReadOnly mHandler As IExternalEventHandler

        Private Sub New(handler As IExternalEventHandler)
            mHandler = handler
        End Sub

        Public Shared Function Create(handler As IExternalEventHandler) As ExternalEvent
            If handler Is Nothing Then Throw New ArgumentNullException(NameOf(handler))
            Return New ExternalEvent(handler)
        End Function

        Public Function Raise() As ExternalEventRequest
            SyncLock Raised
                If Raised.Contains(Me) Then Return ExternalEventRequest.Pending
                Raised.Add(Me)
            End SyncLock
            Return ExternalEventRequest.Accepted
        End Function

        ''' <summary>Runs every raised event's handler once (called by the host); returns how many ran.</summary>
        Friend Shared Function RunRaised(uiapp As UIApplication) As Integer
            Dim batch As List(Of ExternalEvent)
            SyncLock Raised
                batch = New List(Of ExternalEvent)(Raised)
                Raised.Clear()
            End SyncLock
            For Each ev In batch
                ev.mHandler.Execute(uiapp)
            Next
            Return batch.Count
        End Function
    End Class

    Public Class ExternalCommandData
        Friend Sub New(app As UIApplication)
            Application = app
        End Sub
        Public Property Application As UIApplication
    End Class

    Public Class UIApplication
        Public Sub New(app As Autodesk.Revit.ApplicationServices.Application)
            Application = app
        End Sub

        Public ReadOnly Property Application As Autodesk.Revit.ApplicationServices.Application

        Public ReadOnly Property ActiveAddInId As AddInId
            Get
                Return Application.ActiveAddInId
            End Get
        End Property

        Public ReadOnly Property ActiveUIDocument As UIDocument
            Get
                If Application.ActiveDocument Is Nothing Then Return Nothing
                Return New UIDocument(Application.ActiveDocument)
            End Get
        End Property

        Public Function OpenAndActivateDocument(fileName As String) As UIDocument
            Return New UIDocument(Application.OpenDocument(fileName, True))
        End Function
        ''' <summary>Opens the model at the path (a cloud path names no file here, so it fails as a missing file).</summary>
        Public Function OpenAndActivateDocument(modelPath As ModelPath, openOptions As OpenOptions, detachAndPrompt As Boolean) As UIDocument
            Return OpenAndActivateDocument(ModelPathUtils.ConvertModelPathToUserVisiblePath(modelPath))
        End Function
        Public Function OpenAndActivateDocument(modelPath As ModelPath, openOptions As OpenOptions, detachAndPrompt As Boolean, openFromCloudCallback As IOpenFromCloudCallback) As UIDocument
            Return OpenAndActivateDocument(modelPath, openOptions, detachAndPrompt)
        End Function

        Public Custom Event Idling As EventHandler(Of Autodesk.Revit.UI.Events.IdlingEventArgs)
            AddHandler(value As EventHandler(Of Autodesk.Revit.UI.Events.IdlingEventArgs))
                AddHandler Application.Idling, value
            End AddHandler
            RemoveHandler(value As EventHandler(Of Autodesk.Revit.UI.Events.IdlingEventArgs))
                RemoveHandler Application.Idling, value
            End RemoveHandler
            RaiseEvent(sender As Object, e As Autodesk.Revit.UI.Events.IdlingEventArgs)
            End RaiseEvent
        End Event

        Public Custom Event DialogBoxShowing As EventHandler(Of Autodesk.Revit.UI.Events.DialogBoxShowingEventArgs)
            AddHandler(value As EventHandler(Of Autodesk.Revit.UI.Events.DialogBoxShowingEventArgs))
                AddHandler Application.DialogBoxShowing, value
            End AddHandler
            RemoveHandler(value As EventHandler(Of Autodesk.Revit.UI.Events.DialogBoxShowingEventArgs))
                RemoveHandler Application.DialogBoxShowing, value
            End RemoveHandler
            RaiseEvent(sender As Object, e As Autodesk.Revit.UI.Events.DialogBoxShowingEventArgs)
            End RaiseEvent
        End Event
    End Class

    Public Class UIDocument
        Public Sub New(doc As Document)
            Document = doc
        End Sub

        Public ReadOnly Property Document As Document

        Public ReadOnly Property Application As UIApplication
            Get
                Return New UIApplication(Document.Application)
            End Get
        End Property

        Public ReadOnly Property Selection As Autodesk.Revit.UI.Selection.Selection
            Get
                Return New Autodesk.Revit.UI.Selection.Selection(Document)
            End Get
        End Property

        Public Property ActiveView As View
            Get
                Return Document.ActiveView
            End Get
            Set(value As View)
                ' The view is switched at once, with no check, whereas the public setter refuses
                ' to change the active view while a transaction is open.
                Document.ActiveViewId = value.Id
            End Set
        End Property

        ''' <summary>Zooms to the elements: here it makes them the selection shown.</summary>
        Public Sub ShowElements(elementIds As ICollection(Of ElementId))
            If elementIds Is Nothing OrElse elementIds.Count = 0 Then Throw New Autodesk.Revit.Exceptions.ArgumentException("No elements to show.")
            Document.ShownIds.Clear()
            Document.ShownIds.AddRange(elementIds)
        End Sub
        Public Sub ShowElements(elements As ElementSet)
            ShowElements(elements.mItems.Select(Function(e) e.Id).ToList())
        End Sub

        ''' <summary>Places instances of the type, each at a point the user gives, until a pick is cancelled (which throws).</summary>
        Public Sub PromptForFamilyInstancePlacement(familySymbol As FamilySymbol, options As PromptForFamilyInstancePlacementOptions)
            ' The options are ignored, and each instance goes through PlaceInstance in its own
            ' transaction. As in the public method, the loop ends only when a pick is cancelled,
            ' and the resulting OperationCanceledException reaches the caller.
            Do
                PlaceInstance(familySymbol)
            Loop
        End Sub
        ''' <summary>Queues a placement of the type; the host runs it when the command has returned (HostSession.RunPostedPlacements).</summary>
        Public Sub PostRequestForElementTypePlacement(elementType As ElementType)
            Document.Application.PostedPlacements.Add(elementType)
        End Sub
        ''' <summary>One instance of the type at a point the user picks, in a transaction of its own.</summary>
        Friend Sub PlaceInstance(symbol As FamilySymbol)
            Dim point = Selection.PickPoint(Autodesk.Revit.UI.Selection.ObjectSnapTypes.None, "Place " & symbol.Name)
            Using t As New Transaction(Document, "Place " & symbol.Name)
                t.Start()
                Document.Create.NewFamilyInstance(point, symbol, Autodesk.Revit.DB.Structure.StructuralType.NonStructural)
                t.Commit()
            End Using
        End Sub
    End Class

    Public Class PromptForFamilyInstancePlacementOptions
    End Class

    ''' <summary>What an IExternalApplication gets at start-up and shut-down: the ribbon and the application's events.</summary>
    Public Class UIControlledApplication
        Private ReadOnly mApp As Autodesk.Revit.ApplicationServices.Application

        Friend Sub New(app As Autodesk.Revit.ApplicationServices.Application)
            mApp = app
            ControlledApplication = New ControlledApplication(app)
        End Sub

        Public ReadOnly Property ControlledApplication As ControlledApplication

        Private Function FindTab(tabName As String) As RibbonTab
            Return mApp.RibbonTabs.FirstOrDefault(Function(t) t.Name = tabName)
        End Function

        Public Sub CreateRibbonTab(tabName As String)
            If String.IsNullOrEmpty(tabName) Then Throw New ArgumentNullException(NameOf(tabName))
            If FindTab(tabName) IsNot Nothing Then Throw New Autodesk.Revit.Exceptions.ArgumentException("Tab """ & tabName & """ already exists.")
            mApp.RibbonTabs.Add(New RibbonTab(tabName))
        End Sub

        Public Function CreateRibbonPanel(tabName As String, panelName As String) As RibbonPanel
            Dim tab = FindTab(tabName)
            If tab Is Nothing Then Throw New Autodesk.Revit.Exceptions.ArgumentException("Tab """ & tabName & """ does not exist.")
            If tab.Panels.Any(Function(p) p.Name = panelName) Then Throw New Autodesk.Revit.Exceptions.ArgumentException("Panel """ & panelName & """ already exists in tab """ & tabName & """.")
            Dim panel As New RibbonPanel(panelName)
            tab.Panels.Add(panel)
            Return panel
        End Function
    End Class

    Public Enum TaskDialogResult
        None = 0
        Ok = 1
        Cancel = 2
        Retry = 4
        Yes = 6
        No = 7
        Close = 8
    End Enum

    ''' <summary>The host's message dialog, shown here as a message box.</summary>
    Public Class TaskDialog
        ''' <summary>Shows the message with an OK button; Ok, or Close when the box was cancelled.</summary>
        Public Shared Function Show(title As String, mainInstruction As String) As TaskDialogResult
            ' With these two arguments the public TaskDialog.Show shows a Close button and returns
            ' Close. This stub shows an OK message box and returns Ok unless the box reports
            ' Cancel.
            Return If(System.Windows.Forms.MessageBox.Show(mainInstruction, title) = System.Windows.Forms.DialogResult.Cancel, TaskDialogResult.Close, TaskDialogResult.Ok)
        End Function
    End Class

End Namespace
