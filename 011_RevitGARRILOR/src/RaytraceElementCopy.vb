Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

''' <summary>
''' Copies elements of a linked model into this model by ray casting. In "RaytraceCopyWindows" mode each
''' window of the chosen link is placed, as the chosen window type, in the wall of this model that a ray from
''' the window's point meets first (east, west, north or south), on that wall's centre line.
''' </summary>
Public Class RaytraceElementCopy

    Private RevitData As ExternalCommandData
    Private Mode As String
    Private MyDoc As Document

    ''' <summary>
    ''' Fills the document list with the file names of every open document except the active one,
    ''' and the type list with this model's window types. The first entry of each list is selected
    ''' when the list is not empty.
    ''' </summary>
    Sub New(ByVal ReceivedRevitData As ExternalCommandData, ByVal ReceivedMode As String)
        Me.InitializeComponent()
        RevitData = ReceivedRevitData
        Mode = ReceivedMode
        MyDoc = RevitData.Application.ActiveUIDocument.Document
        For Each aDoc As Document In RevitData.Application.Application.Documents
            If aDoc IsNot MyDoc Then DocumentListBox.Items.Add(System.IO.Path.GetFileName(aDoc.PathName))
        Next
        If DocumentListBox.Items.Count > 0 Then
            DocumentListBox.SelectedIndex = 0
        End If
        ' Types are listed as "[Family]Type", as in RayTraceElementCreator.
        For Each TempSymbol As FamilySymbol In New FilteredElementCollector(MyDoc).OfCategory(BuiltInCategory.OST_Windows).OfClass(GetType(FamilySymbol)).ToElements
            FamilyTypeComboBox.Items.Add("[" & TempSymbol.Family.Name & "]" & TempSymbol.Name)
        Next
        If FamilyTypeComboBox.Items.Count > 0 Then
            FamilyTypeComboBox.SelectedIndex = 0
        End If
    End Sub

    Private Sub CancelButton_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        Me.Close()
    End Sub

    Private Sub CopyButton_Click(sender As Object, e As EventArgs) Handles CopyButton.Click
        ' The selected text, a bare file name, is what RayCastDocuments resolves to a document. A
        ' result of Nothing stops the copy before anything changes.
        Dim LinkedDoc As Document = RayCastDocuments.DocumentFromFileName(RevitData, DocumentListBox.Text)
        If LinkedDoc Is Nothing Then
            MsgBox("Select the linked model to copy the windows from.", , "Select document")
            Exit Sub
        End If
        Dim WindowType As FamilySymbol = Nothing
        ' The type is found by rebuilding the same "[Family]Type" text the constructor listed. If
        ' several types give the same text, the last one found wins.
        For Each TempSymbol As FamilySymbol In New FilteredElementCollector(MyDoc).OfCategory(BuiltInCategory.OST_Windows).OfClass(GetType(FamilySymbol)).ToElements
            If "[" & TempSymbol.Family.Name & "]" & TempSymbol.Name = FamilyTypeComboBox.Text Then WindowType = TempSymbol
        Next
        If WindowType Is Nothing Then
            MsgBox("Load a window family into this model and select its type.", , "Window Type Missing")
            Exit Sub
        End If
        ' ReferenceIntersector needs a 3D view of this model, so without one no rays can be cast.
        Dim HostView As View3D = RayCastDocuments.Find3DView(MyDoc)
        If HostView Is Nothing Then
            MsgBox("Unable to find a 3D view in the file " & MyDoc.PathName & ".  Create a default 3D view containing '{3D' in its name with all elements visible and try again.", , "Default 3D view missing")
            Exit Sub
        End If
        ' The form closes before the transaction starts, so every model change happens after it is
        ' gone.
        Me.Close()
        ' This offset is added to each linked window's point to place that point in this model's
        ' coordinates.
        Dim LinkOffset As XYZ = RayCastDocuments.LinkOrigin(MyDoc, LinkedDoc)
        Dim Copied As Integer = 0
        Dim NotCopied As Integer = 0
        Dim MyTransaction As New Transaction(MyDoc, "Raytrace Copy Windows")
        MyTransaction.Start()
        ' An inactive type must be activated, and the document regenerated, before instances of it
        ' can be placed.
        If Not WindowType.IsActive Then
            WindowType.Activate()
            MyDoc.Regenerate()
        End If
        For Each LinkedWindow As Element In New FilteredElementCollector(LinkedDoc).OfCategory(BuiltInCategory.OST_Windows).OfClass(GetType(FamilyInstance)).ToElements
            ' Windows without a point location cannot be traced and are counted as not copied.
            Dim TempLocation As LocationPoint = TryCast(LinkedWindow.Location, LocationPoint)
            If TempLocation Is Nothing Then
                NotCopied += 1
                Continue For
            End If
            Dim WindowPoint As XYZ = TempLocation.Point + LinkOffset
            Dim NearestHit As ReferenceWithContext = Nothing
            ' Four level rays are cast from the window's point. For each direction, only the first
            ' wall reference that Find returns is kept, and the hit with the smallest proximity
            ' wins across directions. With a wall hit at 1.2 east and 0.4 north, the north wall is
            ' used.
            For Each RayDirection As XYZ In {XYZ.BasisX, -XYZ.BasisX, XYZ.BasisY, -XYZ.BasisY}
                For Each Hit As ReferenceWithContext In New ReferenceIntersector(HostView).Find(WindowPoint, RayDirection)
                    If MyDoc.GetElement(Hit.GetReference.ElementId).Category.Id.IntegerValue <> BuiltInCategory.OST_Walls Then Continue For
                    If NearestHit Is Nothing OrElse Hit.Proximity < NearestHit.Proximity Then NearestHit = Hit
                    Exit For
                Next
            Next
            ' If no direction meets a wall, the window is skipped and counted.
            If NearestHit Is Nothing Then
                NotCopied += 1
                Continue For
            End If
            Dim HostWall As Element = MyDoc.GetElement(NearestHit.GetReference.ElementId)
            ' The window goes on the wall's centre line, across from where the ray met the wall.
            Dim PlacePoint As XYZ = NearestHit.GetReference.GlobalPoint
            ' The hit point is projected in plan onto the wall's location line, and the linked
            ' window's height is kept. With a start of (0,0), an end of (10,0) and a hit at
            ' (4,0.3), Along is 4, giving (4,0). Walls without a curve location use the hit point
            ' unchanged.
            Dim WallLocation As LocationCurve = TryCast(HostWall.Location, LocationCurve)
            If WallLocation IsNot Nothing Then
                Dim WallStart As XYZ = WallLocation.Curve.GetEndPoint(0)
                Dim WallDirection As XYZ = New XYZ(WallLocation.Curve.GetEndPoint(1).X - WallStart.X, WallLocation.Curve.GetEndPoint(1).Y - WallStart.Y, 0).Normalize()
                Dim Along As Double = New XYZ(PlacePoint.X - WallStart.X, PlacePoint.Y - WallStart.Y, 0).DotProduct(WallDirection)
                PlacePoint = New XYZ(WallStart.X + Along * WallDirection.X, WallStart.Y + Along * WallDirection.Y, WindowPoint.Z)
            End If
            ' A failed placement is counted, and the loop carries on with the remaining windows.
            Try
                MyDoc.Create.NewFamilyInstance(PlacePoint, WindowType, HostWall, Autodesk.Revit.DB.Structure.StructuralType.NonStructural)
                Copied += 1
            Catch ex As Exception
                NotCopied += 1
            End Try
        Next
        ' A single commit covers every window placed in the loop.
        MyTransaction.Commit()
        MsgBox(Copied & " windows copied from " & LinkedDoc.Title & "." & If(NotCopied > 0, "  " & NotCopied & " windows found no wall in this model.", ""), , "Ray Cast Element Copy")
    End Sub

End Class
