' Stand-in for the host API's views (Autodesk.Revit.DB): View and the view classes the model holds.
Namespace Autodesk.Revit.DB

    Public Enum ViewType
        Undefined = 0
        FloorPlan = 1
        CeilingPlan = 2
        Elevation = 3
        ThreeD = 4
        Schedule = 5
        DrawingSheet = 6
        Section = 7
        DraftingView = 8
        EngineeringPlan = 9
    End Enum

    Public Class View
        Inherits Element
        Friend mViewType As ViewType
        Friend Sub New()
        End Sub
        Public ReadOnly Property ViewType As ViewType
            Get
                Return mViewType
            End Get
        End Property
        Public ReadOnly Property IsTemplate As Boolean
            Get
                Return False
            End Get
        End Property
        ''' <summary>The level a plan view is made on (Nothing for other views).</summary>
        Public ReadOnly Property GenLevel As Level
            Get
                Return TryCast(mDoc.GetElement(mLevelId), Level)
            End Get
        End Property
        Friend Overrides Sub ReadXml(x As Xml.Linq.XElement)
            Dim t = CStr(x.Attribute("viewType"))
            If t IsNot Nothing Then mViewType = CType([Enum].Parse(GetType(ViewType), t), ViewType)
        End Sub
        Friend Overrides Sub WriteXml(x As Xml.Linq.XElement)
            x.SetAttributeValue("viewType", mViewType.ToString())
        End Sub
    End Class

    Public Class ViewPlan
        Inherits View
        Friend Sub New()
            mViewType = ViewType.FloorPlan
        End Sub
    End Class

    Public Class View3D
        Inherits View
        Friend Sub New()
            mViewType = ViewType.ThreeD
        End Sub
    End Class

    Public Class ViewSheet
        Inherits View
        Friend Sub New()
            mViewType = ViewType.DrawingSheet
        End Sub
    End Class

End Namespace
