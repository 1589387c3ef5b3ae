' Builds the PLink form and connects it to the active Revit document, either from external command
' data or from a document alone, then enables or locks its controls based on the user's domain and
' a message string. The element maps the user has picked are kept in private fields and exposed
' through properties for use elsewhere in the class. Two helpers work as a pair around bulk grid
' updates: one pauses layout and column autosizing on the element-map grid and turns on its double
' buffering, the other restores layout and autosizing.
Imports System.Drawing.Point
Imports Autodesk.Revit.DB
Imports System
Imports RevitView = Autodesk.Revit.DB.View
Imports System.Windows.Forms

Partial Public Class PLink
  Inherits System.Windows.Forms.Form

  ''' <summary>
  ''' The list starts empty rather than Nothing, so callers can add to it without a null check.
  ''' </summary>
  Dim PickedListOfElementsElementMapVariable As List(Of PlinkUpdater.ElementMap) = New List(Of ElementMap)
  Dim PickedElementsElementMapVariable As New PlinkUpdater.ElementMap
  Public Property PickedListOfElementsElementMap() As List(Of PlinkUpdater.ElementMap)
    Get
      Return PickedListOfElementsElementMapVariable
    End Get
    Set(value As List(Of PlinkUpdater.ElementMap))
      PickedListOfElementsElementMapVariable = value
    End Set
  End Property
  Public Property PickedElementsElementMap() As PlinkUpdater.ElementMap
    Get
      Return PickedElementsElementMapVariable
    End Get
    Set(value As PlinkUpdater.ElementMap)
      PickedElementsElementMapVariable = value
    End Set
  End Property
  Public Property StatusCommand() As String
    Get
      Return StatusCommandVariable
    End Get
    Set(value As String)
      StatusCommandVariable = value
    End Set
  End Property

  Private Sub SetDataGridViewBuffer(ByVal MyDataGridView As DataGridView)
    Dim MyDgvType As Type = MyDataGridView.GetType()
    ' DoubleBuffered is a protected member of Control, so it is reached by reflection with
    ' Instance and NonPublic flags; without them GetProperty returns Nothing and the SetValue call
    ' below fails.
    Dim BufferedStatus As Reflection.PropertyInfo = MyDgvType.GetProperty("DoubleBuffered", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
    BufferedStatus.SetValue(MyDataGridView, True, Nothing)
  End Sub
  Private Sub SetDataGridViewstoStaticTemprorarily()
    ' Temporarily make some datagridViews non-dynamic and set them as buffered 
    ElementMapsDataGrid.SuspendLayout()
    ElementMapsDataGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
    SetDataGridViewBuffer(ElementMapsDataGrid)
  End Sub
  Private Sub SetDataGridViewsBackToDynamic()
    ' Set back to dynamic and non-buffered
    ElementMapsDataGrid.ResumeLayout()
    ElementMapsDataGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
  End Sub
  Public Sub New()

    ' This call is required by the designer.
    InitializeComponent()

    ' Add any initialization after the InitializeComponent() call.

  End Sub
  Public Sub New(ByVal RevitData As Autodesk.Revit.UI.ExternalCommandData, ByVal messageString As String)

    ' DoneInitializing stays False while the designer setup runs, so other code can tell that the
    ' form is still being built.
    DoneInitializing = False
    revit = RevitData
    MyApp = revit.Application
    MyUIDoc = MyApp.ActiveUIDocument
    MyDoc = MyApp.ActiveUIDocument.Document
    ' This call is required by the designer.
    InitializeComponent()

    ' On a matching domain nothing is locked; otherwise the tab control and group box are disabled
    ' and the unregistered label is shown, unless messageString contains the marker substring.
    If Environment.UserDomainName.ToUpper.Contains("GARNETRA") Or Environment.UserDomainName.ToUpper = "CONTOSO" Then

    Else
      If Not messageString.Contains("RFProjects") Then
        Me.TabControl1.Enabled = False
        Me.GroupBox3.Enabled = False
        Me.UnregisteredLabel.Visible = True
      End If
    End If
    ' Add any initialization after the InitializeComponent() call.
    DoneInitializing = True

  End Sub

  Public Sub New(ByVal ReceivedDoc As Autodesk.Revit.DB.Document, ByVal messageString As String)

    DoneInitializing = False
    MyDoc = ReceivedDoc
    Dim IntDoc As Autodesk.Revit.ApplicationServices.Application = MyDoc.Application
    ' With no command data available, a UIApplication is built from the document's own application
    ' so the active UI document can be reached.
    MyApp = New Autodesk.Revit.UI.UIApplication(IntDoc)
    MyUIDoc = MyApp.ActiveUIDocument
    ' This call is required by the designer.
    InitializeComponent()

    If Environment.UserDomainName.ToUpper.Contains("GARNETRA") Or Environment.UserDomainName.ToUpper = "CONTOSO" Then

    Else
      If Not messageString.Contains("RFProjects") Then
        Me.TabControl1.Enabled = False
        Me.GroupBox3.Enabled = False
        Me.UnregisteredLabel.Visible = True
      End If
    End If
    ' Add any initialization after the InitializeComponent() call.
    DoneInitializing = True
  End Sub

End Class
