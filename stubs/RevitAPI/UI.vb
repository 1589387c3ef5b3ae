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
        Implements IDisposable

        ''' <summary>Raised events waiting for the host (shared by the process, like the host's own queue).</summary>
        Friend Shared ReadOnly Raised As New List(Of ExternalEvent)
        Private ReadOnly mHandler As IExternalEventHandler
        Private mDisposed As Boolean

        Private Sub New(handler As IExternalEventHandler)
            mHandler = handler
        End Sub

        Public Shared Function Create(handler As IExternalEventHandler) As ExternalEvent
            If handler Is Nothing Then Throw New ArgumentNullException(NameOf(handler))
            Return New ExternalEvent(handler)
        End Function

        Public ReadOnly Property IsPending As Boolean
            Get
                SyncLock Raised
                    Return Raised.Contains(Me)
                End SyncLock
            End Get
        End Property

        Public Function Raise() As ExternalEventRequest
            If mDisposed Then Return ExternalEventRequest.Denied
            SyncLock Raised
                If Raised.Contains(Me) Then Return ExternalEventRequest.Pending
                Raised.Add(Me)
            End SyncLock
            Return ExternalEventRequest.Accepted
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            mDisposed = True
            SyncLock Raised
                Raised.Remove(Me)
            End SyncLock
        End Sub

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
        Public ReadOnly Property JournalData As IDictionary(Of String, String) = New Dictionary(Of String, String)
        Public ReadOnly Property View As View
            Get
                If Application.ActiveUIDocument Is Nothing Then Return Nothing
                Return Application.ActiveUIDocument.ActiveView
            End Get
        End Property
    End Class

    Public Class UIApplication
        Public Sub New(app As Autodesk.Revit.ApplicationServices.Application)
            Application = app
        End Sub

        Public ReadOnly Property Application As Autodesk.Revit.ApplicationServices.Application

        Public ReadOnly Property ActiveUIDocument As UIDocument
            Get
                If Application.ActiveDocument Is Nothing Then Return Nothing
                Return New UIDocument(Application.ActiveDocument)
            End Get
        End Property

        Public Function OpenAndActivateDocument(fileName As String) As UIDocument
            Return New UIDocument(Application.OpenDocument(fileName, True))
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
                Document.ActiveViewId = value.Id
            End Set
        End Property

        Public Sub RefreshActiveView()
        End Sub

        ''' <summary>Zooms to the elements: here it makes them the selection shown.</summary>
        Public Sub ShowElements(elementIds As ICollection(Of ElementId))
            If elementIds Is Nothing OrElse elementIds.Count = 0 Then Throw New Autodesk.Revit.Exceptions.ArgumentException("No elements to show.")
            Document.ShownIds.Clear()
            Document.ShownIds.AddRange(elementIds)
        End Sub
        Public Sub ShowElements(elementId As ElementId)
            ShowElements(New List(Of ElementId) From {elementId})
        End Sub
        Public Sub ShowElements(elements As ElementSet)
            ShowElements(elements.mItems.Select(Function(e) e.Id).ToList())
        End Sub
    End Class

    ''' <summary>What an IExternalApplication gets at start-up and shut-down: the ribbon and the application's events.</summary>
    Public Class UIControlledApplication
        Private ReadOnly mApp As Autodesk.Revit.ApplicationServices.Application

        Friend Sub New(app As Autodesk.Revit.ApplicationServices.Application)
            mApp = app
            ControlledApplication = New ControlledApplication(app)
        End Sub

        Public ReadOnly Property ControlledApplication As ControlledApplication

        ''' <summary>Panels made without a tab name go to this tab.</summary>
        Friend Const AddInsTab As String = "Add-Ins"

        Private Function FindTab(tabName As String) As RibbonTab
            Return mApp.RibbonTabs.FirstOrDefault(Function(t) t.Name = tabName)
        End Function

        Public Sub CreateRibbonTab(tabName As String)
            If String.IsNullOrEmpty(tabName) Then Throw New ArgumentNullException(NameOf(tabName))
            If FindTab(tabName) IsNot Nothing Then Throw New Autodesk.Revit.Exceptions.ArgumentException("Tab """ & tabName & """ already exists.")
            mApp.RibbonTabs.Add(New RibbonTab(tabName))
        End Sub

        Public Function CreateRibbonPanel(panelName As String) As RibbonPanel
            If FindTab(AddInsTab) Is Nothing Then mApp.RibbonTabs.Add(New RibbonTab(AddInsTab))
            Return CreateRibbonPanel(AddInsTab, panelName)
        End Function

        Public Function CreateRibbonPanel(tabName As String, panelName As String) As RibbonPanel
            Dim tab = FindTab(tabName)
            If tab Is Nothing Then Throw New Autodesk.Revit.Exceptions.ArgumentException("Tab """ & tabName & """ does not exist.")
            If tab.Panels.Any(Function(p) p.Name = panelName) Then Throw New Autodesk.Revit.Exceptions.ArgumentException("Panel """ & panelName & """ already exists in tab """ & tabName & """.")
            Dim panel As New RibbonPanel(panelName, tabName)
            tab.Panels.Add(panel)
            Return panel
        End Function

        Public Function GetRibbonPanels() As List(Of RibbonPanel)
            Dim tab = FindTab(AddInsTab)
            Return If(tab Is Nothing, New List(Of RibbonPanel), New List(Of RibbonPanel)(tab.Panels))
        End Function

        Public Function GetRibbonPanels(tabName As String) As List(Of RibbonPanel)
            Dim tab = FindTab(tabName)
            If tab Is Nothing Then Throw New Autodesk.Revit.Exceptions.ArgumentException("Tab """ & tabName & """ does not exist.")
            Return New List(Of RibbonPanel)(tab.Panels)
        End Function

        Public Custom Event Idling As EventHandler(Of Autodesk.Revit.UI.Events.IdlingEventArgs)
            AddHandler(value As EventHandler(Of Autodesk.Revit.UI.Events.IdlingEventArgs))
                AddHandler mApp.Idling, value
            End AddHandler
            RemoveHandler(value As EventHandler(Of Autodesk.Revit.UI.Events.IdlingEventArgs))
                RemoveHandler mApp.Idling, value
            End RemoveHandler
            RaiseEvent(sender As Object, e As Autodesk.Revit.UI.Events.IdlingEventArgs)
            End RaiseEvent
        End Event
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

    <Flags>
    Public Enum TaskDialogCommonButtons
        None = 0
        Ok = 1
        Yes = 2
        No = 4
        Cancel = 8
        Retry = 16
        Close = 32
    End Enum

    ''' <summary>The host's message dialog, shown here as a message box.</summary>
    Public Class TaskDialog
        Public Sub New(title As String)
            Me.Title = title
        End Sub

        Public Property Title As String
        Public Property MainInstruction As String
        Public Property MainContent As String
        Public Property CommonButtons As TaskDialogCommonButtons = TaskDialogCommonButtons.Ok

        Public Shared Function Show(title As String, mainInstruction As String) As TaskDialogResult
            Return New TaskDialog(title) With {.MainInstruction = mainInstruction}.Show()
        End Function

        Public Shared Function Show(title As String, mainInstruction As String, buttons As TaskDialogCommonButtons) As TaskDialogResult
            Return New TaskDialog(title) With {.MainInstruction = mainInstruction, .CommonButtons = buttons}.Show()
        End Function

        Public Function Show() As TaskDialogResult
            Dim text = MainInstruction
            If Not String.IsNullOrEmpty(MainContent) Then text = If(String.IsNullOrEmpty(text), MainContent, text & Environment.NewLine & Environment.NewLine & MainContent)
            Dim b = CommonButtons
            Dim mb As System.Windows.Forms.MessageBoxButtons
            If b.HasFlag(TaskDialogCommonButtons.Yes) AndAlso b.HasFlag(TaskDialogCommonButtons.No) Then
                mb = If(b.HasFlag(TaskDialogCommonButtons.Cancel), System.Windows.Forms.MessageBoxButtons.YesNoCancel, System.Windows.Forms.MessageBoxButtons.YesNo)
            ElseIf b.HasFlag(TaskDialogCommonButtons.Retry) AndAlso b.HasFlag(TaskDialogCommonButtons.Cancel) Then
                mb = System.Windows.Forms.MessageBoxButtons.RetryCancel
            ElseIf b.HasFlag(TaskDialogCommonButtons.Cancel) Then
                mb = System.Windows.Forms.MessageBoxButtons.OKCancel
            Else
                mb = System.Windows.Forms.MessageBoxButtons.OK
            End If
            Select Case System.Windows.Forms.MessageBox.Show(text, Title, mb)
                Case System.Windows.Forms.DialogResult.Yes : Return TaskDialogResult.Yes
                Case System.Windows.Forms.DialogResult.No : Return TaskDialogResult.No
                Case System.Windows.Forms.DialogResult.Cancel : Return If(b.HasFlag(TaskDialogCommonButtons.Cancel), TaskDialogResult.Cancel, TaskDialogResult.Close)
                Case System.Windows.Forms.DialogResult.Retry : Return TaskDialogResult.Retry
                Case Else : Return If(b.HasFlag(TaskDialogCommonButtons.Ok) OrElse b = TaskDialogCommonButtons.None, TaskDialogResult.Ok, TaskDialogResult.Close)
            End Select
        End Function
    End Class

End Namespace
