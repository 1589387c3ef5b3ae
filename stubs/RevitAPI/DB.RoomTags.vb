' Stand-in for the host API's room and space tags (Autodesk.Revit.DB.Architecture.RoomTag,
' Autodesk.Revit.DB.Mechanical.SpaceTag): a tag in a view (OwnerViewId), at its point, of a room of this model
' or of a linked model (through its link instance), or of a space. In the model file: RoomTag room (id), link
' (the link instance's id, for a linked room); SpaceTag space (id).
Namespace Autodesk.Revit.DB.Architecture

    Public Class RoomTag
        Inherits Element
        Friend mRoomId As ElementId = ElementId.InvalidElementId
        Friend mLinkId As ElementId = ElementId.InvalidElementId
        Friend Sub New()
        End Sub
        Public ReadOnly Property TaggedRoomId As LinkElementId
            Get
                Return If(mLinkId = ElementId.InvalidElementId, New LinkElementId(mRoomId), New LinkElementId(mLinkId, mRoomId))
            End Get
        End Property
        ''' <summary>The tagged room of this model (Nothing for a linked one).</summary>
        Public ReadOnly Property Room As Room
            Get
                Return If(mLinkId = ElementId.InvalidElementId, TryCast(mDoc.GetElement(mRoomId), Room), Nothing)
            End Get
        End Property
        Private Function TaggedRoom(ByRef offset As XYZ) As Room
            offset = XYZ.Zero
            If mLinkId = ElementId.InvalidElementId Then Return Room
            Dim link = TryCast(mDoc.GetElement(mLinkId), RevitLinkInstance)
            If link Is Nothing OrElse link.GetLinkDocument() Is Nothing Then Return Nothing
            offset = link.GetTransform().Origin
            Return TryCast(link.GetLinkDocument().GetElement(mRoomId), Room)
        End Function
        Public ReadOnly Property IsOrphaned As Boolean
            Get
                Return TaggedRoom(Nothing) Is Nothing
            End Get
        End Property
        ''' <summary>The tag's point lies (in plan) in the room's box.</summary>
        Public ReadOnly Property IsInRoom As Boolean
            Get
                Dim offset As XYZ = Nothing
                Dim r = TaggedRoom(offset)
                Dim p = DirectCast(mLocation, LocationPoint).Point - offset
                Return r IsNot Nothing AndAlso r.mBox IsNot Nothing AndAlso p.X >= r.mBox.Min.X AndAlso p.X <= r.mBox.Max.X AndAlso p.Y >= r.mBox.Min.Y AndAlso p.Y <= r.mBox.Max.Y
            End Get
        End Property
        Friend Overrides Sub ReadXml(x As Xml.Linq.XElement)
            mRoomId = ModelFile.ParseId(CStr(x.Attribute("room")))
            mLinkId = ModelFile.ParseId(CStr(x.Attribute("link")))
        End Sub
        Friend Overrides Sub WriteXml(x As Xml.Linq.XElement)
            x.SetAttributeValue("room", mRoomId.ToString())
            If mLinkId <> ElementId.InvalidElementId Then x.SetAttributeValue("link", mLinkId.ToString())
        End Sub
    End Class

End Namespace

Namespace Autodesk.Revit.DB.Mechanical

    Public Class SpaceTag
        Inherits Element
        Friend mSpaceId As ElementId = ElementId.InvalidElementId
        Friend Sub New()
        End Sub
        Public ReadOnly Property Space As Space
            Get
                Return TryCast(mDoc.GetElement(mSpaceId), Space)
            End Get
        End Property
        Public ReadOnly Property IsOrphaned As Boolean
            Get
                Return Space Is Nothing
            End Get
        End Property
        Friend Overrides Sub ReadXml(x As Xml.Linq.XElement)
            mSpaceId = ModelFile.ParseId(CStr(x.Attribute("space")))
        End Sub
        Friend Overrides Sub WriteXml(x As Xml.Linq.XElement)
            x.SetAttributeValue("space", mSpaceId.ToString())
        End Sub
    End Class

End Namespace
