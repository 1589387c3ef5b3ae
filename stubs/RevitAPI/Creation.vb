' Stand-in for the host API's Autodesk.Revit.Creation: the application's factory of geometry objects, and the
' document's factory of elements (Document.Create): family instances, detail curves, spaces.
Imports Autodesk.Revit.DB

Namespace Autodesk.Revit.Creation

    Public Class Application
        Friend Sub New()
        End Sub
        Public Function NewGeometryOptions() As Options
            Return New Options()
        End Function
    End Class

    ''' <summary>
    ''' Makes elements in the document. A new family instance takes the symbol's category and name, the highest
    ''' level at or below its point, and the symbol's box (taken as its extent about the origin) moved to its point.
    ''' </summary>
    Public Class Document
        Private ReadOnly mDoc As DB.Document
        Friend Sub New(doc As DB.Document)
            mDoc = doc
        End Sub

        Private Function LevelAt(z As Double) As Level
            Return mDoc.Elements.Values.OfType(Of Level)().Where(Function(l) l.mElevation <= z + 0.000001).OrderByDescending(Function(l) l.mElevation).FirstOrDefault()
        End Function

        Private Function Place(location As Location, symbol As FamilySymbol, host As Element, level As Level) As FamilyInstance
            Dim fi As New FamilyInstance With {.mName = symbol.mName, .mCategory = symbol.mCategory, .mTypeId = symbol.Id, .mLocation = location}
            Dim lp = TryCast(location, LocationPoint)
            Dim at = If(lp Is Nothing, DirectCast(location, LocationCurve).Curve.GetEndPoint(0), lp.Point)
            If symbol.mBox IsNot Nothing Then fi.mBox = New BoundingBoxXYZ With {.Min = symbol.mBox.Min + at, .Max = symbol.mBox.Max + at}
            If host IsNot Nothing Then fi.mHostId = host.Id
            ' The family's instance parameters, as another instance of the type has them, without values.
            Dim sibling = mDoc.Elements.Values.OfType(Of FamilyInstance)().FirstOrDefault(Function(e) e.mTypeId.Equals(symbol.Id))
            If sibling IsNot Nothing Then fi.mParams.AddRange(sibling.mParams.Select(Function(p) New Parameter(fi, p.Definition.Name, DirectCast(p.Definition, InternalDefinition).BuiltInParameter, p.StorageType, Nothing, p.IsReadOnly)))
            level = If(level, LevelAt(at.Z))
            If level IsNot Nothing Then fi.mLevelId = level.Id
            Return DirectCast(mDoc.AddElement(fi), FamilyInstance)
        End Function

        ''' <summary>On a face, at the point, turned toward the reference direction.</summary>
        Public Function NewFamilyInstance(reference As Reference, location As XYZ, referenceDirection As XYZ, symbol As FamilySymbol) As FamilyInstance
            Dim host = mDoc.GetElement(reference)
            If host Is Nothing Then Throw New Autodesk.Revit.Exceptions.ArgumentException("The reference is not of this document.")
            Return Place(New LocationPoint(location, Math.Atan2(referenceDirection.Y, referenceDirection.X)), symbol, host, Nothing)
        End Function
        Public Function NewFamilyInstance(location As XYZ, symbol As FamilySymbol, host As Element, structuralType As Autodesk.Revit.DB.Structure.StructuralType) As FamilyInstance
            Return Place(New LocationPoint(location, 0), symbol, host, Nothing)
        End Function
        Public Function NewFamilyInstance(location As XYZ, symbol As FamilySymbol, structuralType As Autodesk.Revit.DB.Structure.StructuralType) As FamilyInstance
            Return Place(New LocationPoint(location, 0), symbol, Nothing, Nothing)
        End Function
        ''' <summary>Along a curve (curve-driven families).</summary>
        Public Function NewFamilyInstance(curve As Curve, symbol As FamilySymbol, level As Level, structuralType As Autodesk.Revit.DB.Structure.StructuralType) As FamilyInstance
            Return Place(New LocationCurve(curve), symbol, Nothing, level)
        End Function

        ''' <summary>
        ''' A space on the level at the point, bounded by the nearest walls around the point (east, west, north and
        ''' south, as rays find them), 10 ft high; without walls on every side it has no extent.
        ''' </summary>
        Public Function NewSpace(level As Level, point As UV) As Autodesk.Revit.DB.Mechanical.Space
            Dim p As New XYZ(point.U, point.V, level.mElevation)
            Dim s As New Autodesk.Revit.DB.Mechanical.Space With {.mName = "Space", .mCategory = BuiltInCategory.OST_MEPSpaces, .mLevelId = level.Id, .mLocation = New LocationPoint(p, 0)}
            Dim walls = Function(d As XYZ) ReferenceIntersector.FindIn(mDoc, p + XYZ.BasisZ, d).FirstOrDefault(Function(h) mDoc.GetElement(h.GetReference()).mCategory = BuiltInCategory.OST_Walls)
            Dim e = walls(XYZ.BasisX), w = walls(-XYZ.BasisX), n = walls(XYZ.BasisY), so = walls(-XYZ.BasisY)
            If e IsNot Nothing AndAlso w IsNot Nothing AndAlso n IsNot Nothing AndAlso so IsNot Nothing Then
                s.mBox = New BoundingBoxXYZ With {.Min = New XYZ(w.GetReference().GlobalPoint.X, so.GetReference().GlobalPoint.Y, p.Z), .Max = New XYZ(e.GetReference().GlobalPoint.X, n.GetReference().GlobalPoint.Y, p.Z + 10)}
            End If
            mDoc.AddElement(s)
            s.AddParameter("Number", BuiltInParameter.ROOM_NUMBER, StorageType.String, CStr(mDoc.Elements.Values.OfType(Of Autodesk.Revit.DB.Mechanical.Space)().Count()), False)
            Return s
        End Function

        ''' <summary>A tag of the room (of this model, or of a link through its instance) in the view at the point, of the first room tag type.</summary>
        Public Function NewRoomTag(roomId As LinkElementId, point As UV, viewId As ElementId) As Autodesk.Revit.DB.Architecture.RoomTag
            Dim linked = roomId.LinkInstanceId <> ElementId.InvalidElementId
            Dim t As New Autodesk.Revit.DB.Architecture.RoomTag With {.mDoc = mDoc, .mRoomId = If(linked, roomId.LinkedElementId, roomId.HostElementId), .mLinkId = roomId.LinkInstanceId}
            If t.IsOrphaned Then Throw New Autodesk.Revit.Exceptions.ArgumentException("The room does not exist.")
            Return DirectCast(AddTag(t, BuiltInCategory.OST_RoomTags, point, viewId), Autodesk.Revit.DB.Architecture.RoomTag)
        End Function
        Public Function NewSpaceTag(space As Autodesk.Revit.DB.Mechanical.Space, point As UV, view As View) As Autodesk.Revit.DB.Mechanical.SpaceTag
            Return DirectCast(AddTag(New Autodesk.Revit.DB.Mechanical.SpaceTag With {.mSpaceId = space.Id}, BuiltInCategory.OST_MEPSpaceTags, point, view.Id), Autodesk.Revit.DB.Mechanical.SpaceTag)
        End Function
        Private Function AddTag(tag As Element, category As BuiltInCategory, point As UV, viewId As ElementId) As Element
            Dim type = mDoc.Elements.Values.OfType(Of FamilySymbol)().FirstOrDefault(Function(s) s.mCategory = category)
            tag.mCategory = category
            tag.mOwnerViewId = viewId
            tag.mLocation = New LocationPoint(New XYZ(point.U, point.V, 0), 0)
            If type IsNot Nothing Then tag.mTypeId = type.Id : tag.mName = type.Name
            Return mDoc.AddElement(tag)
        End Function

        ''' <summary>A detail line in the view (the view must not be a 3D view).</summary>
        Public Function NewDetailCurve(view As View, geometryCurve As Curve) As DetailCurve
            If view Is Nothing OrElse TypeOf view Is View3D Then Throw New Autodesk.Revit.Exceptions.ArgumentException("Detail lines can't be drawn in this view.")
            Return DirectCast(mDoc.AddElement(New DetailCurve With {.mName = "Detail Lines", .mCategory = BuiltInCategory.OST_Lines, .mOwnerViewId = view.Id, .mLocation = New LocationCurve(geometryCurve)}), DetailCurve)
        End Function
    End Class

End Namespace
