' Stand-in for the host API's Autodesk.Revit.ApplicationServices: the session's Application (version,
' user, open documents, events) and the ControlledApplication that add-ins get at start-up.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Events

Namespace Autodesk.Revit.ApplicationServices

    Public Enum LanguageType
        English_USA = 0
        English_GB = 17
    End Enum

    Public Class Application
        Friend Sub New()
        End Sub

        Public ReadOnly Property VersionNumber As String = "2025"
        Public ReadOnly Property VersionBuild As String = "25.0.0.0"
        Public ReadOnly Property Language As LanguageType = LanguageType.English_USA
        Public ReadOnly Property Username As String = Environment.UserName
        Public ReadOnly Property LoginUserId As String = Environment.UserName
        ''' <summary>The add-in now running: the host stand-in runs every add-in under one id.</summary>
        Public ReadOnly Property ActiveAddInId As New AddInId(Guid.Empty)
        ''' <summary>Makes geometry objects and options.</summary>
        Public ReadOnly Property Create As New Autodesk.Revit.Creation.Application

        ''' <summary>Open documents, in the order they were opened.</summary>
        Friend ReadOnly OpenDocuments As New List(Of Document)
        ''' <summary>The document shown in the host's window (the one UIApplication.ActiveUIDocument gives).</summary>
        Friend ActiveDocument As Document
        ''' <summary>The ribbon that add-ins build (read by the host).</summary>
        Friend ReadOnly RibbonTabs As New List(Of Autodesk.Revit.UI.RibbonTab)
        ''' <summary>Answers for the next picks (Selection.PickPoint, PickBox, PickObject(s)), taken before a pick asks.</summary>
        Friend ReadOnly PickAnswers As New Queue(Of Object)
        ''' <summary>Placements that commands posted (UIDocument.PostRequestForElementTypePlacement), run by the host.</summary>
        Friend ReadOnly PostedPlacements As New List(Of ElementType)

        Public ReadOnly Property Documents As DocumentSet
            Get
                Dim s As New DocumentSet
                For Each d In OpenDocuments
                    s.Insert(d)
                Next
                Return s
            End Get
        End Property

        Public Event DocumentOpened As EventHandler(Of DocumentOpenedEventArgs)
        Public Event DocumentChanged As EventHandler(Of DocumentChangedEventArgs)
        Public Event ApplicationInitialized As EventHandler(Of ApplicationInitializedEventArgs)
        Friend Event Idling As EventHandler(Of Autodesk.Revit.UI.Events.IdlingEventArgs)
        Public Event FailuresProcessing As EventHandler(Of FailuresProcessingEventArgs)
        Friend Event DialogBoxShowing As EventHandler(Of Autodesk.Revit.UI.Events.DialogBoxShowingEventArgs)

        ''' <summary>Opens a model file (the host's XML format, see ModelFile.vb) and raises DocumentOpened.</summary>
        Public Function OpenDocumentFile(fileName As String) As Document
            Return OpenDocument(fileName, False)
        End Function

        ''' <summary>Opens a model file; when activate is set it becomes the active document before DocumentOpened is raised.</summary>
        Friend Function OpenDocument(fileName As String, activate As Boolean) As Document
            Dim doc = ModelFile.Load(Me, fileName)
            OpenDocuments.Add(doc)
            ' Its Revit links are loaded with it (and so open too).
            For Each link In doc.Elements.Values.OfType(Of RevitLinkInstance)().ToList()
                link.GetLinkDocument()
            Next
            If activate Then ActiveDocument = doc
            RaiseEvent DocumentOpened(Me, New DocumentOpenedEventArgs(doc))
            Return doc
        End Function

        Friend Sub CloseDocument(doc As Document)
            OpenDocuments.Remove(doc)
            If ActiveDocument Is doc Then ActiveDocument = OpenDocuments.LastOrDefault()
        End Sub

        Friend Sub RaiseApplicationInitialized()
            RaiseEvent ApplicationInitialized(Me, New ApplicationInitializedEventArgs())
        End Sub

        Friend Sub RaiseDocumentChanged(e As DocumentChangedEventArgs)
            RaiseEvent DocumentChanged(Me, e)
        End Sub

        Friend Sub RaiseIdling(sender As Object)
            RaiseEvent Idling(sender, New Autodesk.Revit.UI.Events.IdlingEventArgs())
        End Sub
    End Class

    ''' <summary>What OnStartup gets: the application's version and events, without documents.</summary>
    Public Class ControlledApplication
        Friend ReadOnly App As Application

        Friend Sub New(app As Application)
            Me.App = app
        End Sub

        Public ReadOnly Property VersionNumber As String
            Get
                Return App.VersionNumber
            End Get
        End Property

        Public Custom Event DocumentOpened As EventHandler(Of DocumentOpenedEventArgs)
            AddHandler(value As EventHandler(Of DocumentOpenedEventArgs))
                AddHandler App.DocumentOpened, value
            End AddHandler
            RemoveHandler(value As EventHandler(Of DocumentOpenedEventArgs))
                RemoveHandler App.DocumentOpened, value
            End RemoveHandler
            RaiseEvent(sender As Object, e As DocumentOpenedEventArgs)
            End RaiseEvent
        End Event

        Public Custom Event ApplicationInitialized As EventHandler(Of ApplicationInitializedEventArgs)
            AddHandler(value As EventHandler(Of ApplicationInitializedEventArgs))
                AddHandler App.ApplicationInitialized, value
            End AddHandler
            RemoveHandler(value As EventHandler(Of ApplicationInitializedEventArgs))
                RemoveHandler App.ApplicationInitialized, value
            End RemoveHandler
            RaiseEvent(sender As Object, e As ApplicationInitializedEventArgs)
            End RaiseEvent
        End Event
    End Class

End Namespace
