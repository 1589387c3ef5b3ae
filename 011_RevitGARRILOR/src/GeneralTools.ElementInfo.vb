Imports Autodesk.Revit.DB

''' <summary>
''' GeneralTools members that its own code and the tools call and that stood nowhere: written from
''' their callers.
''' </summary>
Partial Public Class GeneralTools

    ''' <summary>
    ''' The type name of an element: "number-name" for a sheet, the name for any other view, else the
    ''' name of its type (its own name when it has no type). The one copy for AddIns and ParameterXfmr.
    ''' </summary>
    Public Function GetTypeStringFromElement(ByVal ElementToProcess As Element, ByVal MyDocNOTUSED As Document) As String
        If ElementToProcess Is Nothing Then Return ""
        Dim ViewSheetRef As ViewSheet = TryCast(ElementToProcess, ViewSheet)
        If ViewSheetRef IsNot Nothing Then Return ViewSheetRef.SheetNumber & "-" & ElementToProcess.Name
        If TypeOf ElementToProcess Is View Then Return ElementToProcess.Name
        Try
            Dim ElementTypeId As ElementId = ElementToProcess.GetTypeId
            If ElementTypeId.IntegerValue = -1 Then Return ElementToProcess.Name
            Return ElementToProcess.Document.GetElement(ElementTypeId).Name
        Catch ex As Exception
            Return ElementToProcess.Name
        End Try
    End Function

    ''' <summary>
    ''' The placed elements (not types) of a category, as an ElementSet.
    ''' </summary>
    Public Function GetElementSetFromCategory(ByVal MyDoc As Document, ByVal CategoryToFilter As BuiltInCategory) As ElementSet
        Dim FoundElementSet As New ElementSet
        For Each CurrentElem As Element In ReturnElementCollectionFromCategory(CategoryToFilter, MyDoc)
            FoundElementSet.Insert(CurrentElem)
        Next
        Return FoundElementSet
    End Function

    ''' <summary>
    ''' The transform of the link between the two documents: of the second placed in the first, or of
    ''' the first placed in the second; Identity when they are the same document or not linked.
    ''' </summary>
    Public Function GetLinkTransform(ByVal FirstDoc As Document, ByVal SecondDoc As Document) As Transform
        If FirstDoc Is Nothing Or SecondDoc Is Nothing Then Return Transform.Identity
        If FirstDoc Is SecondDoc Then Return Transform.Identity
        For Each Pair In {New Document() {FirstDoc, SecondDoc}, New Document() {SecondDoc, FirstDoc}}
            For Each LinkInstance As RevitLinkInstance In New FilteredElementCollector(Pair(0)).OfClass(GetType(RevitLinkInstance)).ToElements()
                If LinkInstance.GetLinkDocument() Is Pair(1) Then Return LinkInstance.GetTotalTransform()
            Next
        Next
        Return Transform.Identity
    End Function

    ''' <summary>
    ''' Where an element lies, in the coordinates of UnitsDoc (moved by the link's origin when the
    ''' element is in a link): a line-based element by its curve (EditLocationInfoFromCurve), a point-based
    ''' one by its point and rotation, any other by the corner or middle of its box that the alignment
    ''' names ("TopLeft" ... "BottomRight"; "BottomLeft" and unknown values the minimum corner).
    ''' LinkTransform, when given, is used instead of the one between the documents.
    ''' </summary>
    Public Function GetLocationInfoFromElement(ByVal UnitsDoc As Document, ByVal CurrentElement As Element, ByVal ElementDoc As Document, ByVal LinkTransform As Transform, ByVal AlignmentSelection As String) As LocationInformation
        Dim Info As New LocationInformation
        If CurrentElement Is Nothing Then Return Info
        Dim LCurve As LocationCurve = TryCast(CurrentElement.Location, LocationCurve)
        If LCurve IsNot Nothing And LinkTransform Is Nothing Then Return EditLocationInfoFromCurve(Info, LCurve.Curve, Me, UnitsDoc, ElementDoc)
        If LinkTransform Is Nothing Then LinkTransform = GetLinkTransform(UnitsDoc, ElementDoc)
        Dim Origin As XYZ = LinkTransform.Origin
        If LCurve IsNot Nothing Then
            Info.LocationType = "LINE"
            Info.StartPoint = LCurve.Curve.GetEndPoint(0) + Origin
            Info.EndPoint = LCurve.Curve.GetEndPoint(1) + Origin
            Return Info
        End If
        Dim LPoint As LocationPoint = TryCast(CurrentElement.Location, LocationPoint)
        If LPoint IsNot Nothing Then
            Info.LocationType = "POINT"
            Info.StartPoint = LPoint.Point + Origin
            Info.Rotation = LPoint.Rotation
            Return Info
        End If
        Dim Box As BoundingBoxXYZ = CurrentElement.BoundingBox(Nothing)
        If Box Is Nothing Then Return Info
        Dim Align As String = If(AlignmentSelection, "")
        Dim X As Double = Box.Min.X, Y As Double = Box.Min.Y
        If Align.EndsWith("Center") Then X = (Box.Min.X + Box.Max.X) / 2
        If Align.EndsWith("Right") Then X = Box.Max.X
        If Align.StartsWith("Middle") Then Y = (Box.Min.Y + Box.Max.Y) / 2
        If Align.StartsWith("Top") Then Y = Box.Max.Y
        Info.LocationType = "BOX"
        Info.StartPoint = New XYZ(X, Y, Box.Min.Z) + Origin
        Return Info
    End Function

    ''' <summary>
    ''' Lets Access open the databases copied to Documents\BradeRia Files without its security warning:
    ''' the folder is made an Access trusted location of the current user.
    ''' </summary>
    Public Sub ClearAccessWarnings()
        Dim RFFolderPath As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\BradeRia Files\"
        Try
            Using Key = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Microsoft\Office\16.0\Access\Security\Trusted Locations\BradeRia Files")
                Key.SetValue("Path", RFFolderPath)
                Key.SetValue("AllowSubfolders", 1, Microsoft.Win32.RegistryValueKind.DWord)
            End Using
        Catch ex As Exception
        End Try
    End Sub

End Class
