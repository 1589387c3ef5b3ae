' Holds data shapes and helper routines for the GeneralTools partial class, plus two standalone
' record classes for automation tasks and models. The structures only carry values:
' LocationInformation holds placement geometry and links to a source element, and
' DocumentWithRooomSpaceLists pairs a document with its rooms, spaces and phases.
' RegionalConvertToDBLFromText turns typed numbers into Double under either Windows decimal
' separator. GetLinkedDocuments matches link types to open documents through StripRvtExtension,
' and MoveAtoB shifts an element by the vector between two points. The routines share no state.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI.Selection

Partial Public Class GeneralTools
    ''' <summary>
    ''' Value type, so assigning it copies every property, but XYZ, list, Reference and Element
    ''' properties still point to the same objects. Radius, Length, RadiusX and RadiusY are stored
    ''' as text, not numbers.
    ''' </summary>
    Structure LocationInformation
        Property LocationType As String
        Property StartPoint As XYZ
        Property Normal As XYZ
        Property EndPoint As XYZ
        Property Rotation As Double
        Property CenterPoint As XYZ
        Property StartTangent As XYZ
        Property EndTangent As XYZ
        Property CurvePointsList As IList(Of XYZ)
        Property SourceReference As Reference 'only for elements placed from a source element like Family symbols, Beam Systems, Adaptive Panel, Component ...
        Property SourceVectorDirection As XYZ
        Property SourceHostElement As Element
        Property NormalAtUV As XYZ
        Property CurrentLevel As Level
        Property Radius As String 'used for walls radius
        Property Length As String 'used for walls generated from room boundary
        Property RadiusX As String 'used for Elliptical Railings
        Property RadiusY As String 'used for Elliptical Railings
        Property SourceElementID As ElementId 'Id of the source element used to generate this element (parent)
        Property SourceElementGUID As String 'GUID of the source element used to generate this element (parent)
        Property SourceElementDocumentName As String
        Property StartConnectedElementGUIDs As List(Of String)
        Property EndConnectedElementGUIDs As List(Of String)
    End Structure

    ''' <summary>
    ''' Plain field container with no check that the room, space and phase lists come from
    ''' DocumentElement; DocumentTransform holds only an XYZ, not a Transform.
    ''' </summary>
    Public Structure DocumentWithRooomSpaceLists
        Public DocumentCentralPath As String
        Public DocumentTransform As XYZ
        Public DocumentElement As Document
        Public ListOfRooms As IList(Of Element)
        Public ListOfSpaces As IList(Of Element)
        Public ListOfPhases As IList(Of Element)
    End Structure

    Function RegionalConvertToDBLFromText(ByVal texto) As Double
        Dim tx, ty, q

        ' Empty input yields 0 rather than a conversion error.
        If texto = "" Then texto = "0"
        ' Spaces anywhere are removed, so "1 234,5" becomes "1234,5".
        tx = Replace(Trim(texto), " ", "")
        ' CDbl follows the current culture; if it reads the comma as a group separator, "3,24"
        ' gives 324, so ty is the culture's decimal mark and q is the other mark.
        If CDbl("3,24") = 324 Then
            ty = "."   'SI es que ES "." EL SEPARADOR en el Idioma Windows
            q = ","    'no
        Else
            ty = ","    'SI es que ES "," EL SEPARADOR en el Idioma Windows
            q = "."
        End If
        If InStr(tx, ty) > 0 Then
            If InStr(tx, q) > 0 Then
                ' When both marks appear, the one whose first occurrence comes later is taken as
                ' decimal. Under a "." culture, "1,234.5" becomes "1234.5", and "1.234,5" becomes
                ' "1234,5" and then "1234.5".
                If InStr(tx, ty) > InStr(tx, q) Then
                    tx = Replace(tx, q, "")

                Else
                    tx = Replace(tx, ty, "")
                    tx = Replace(tx, q, ty)

                End If
            End If

        Else
            ' Only the other mark, or no mark, is present, so it is treated as decimal: "3,5"
            ' becomes "3.5" under a "." culture.
            tx = Replace(tx, q, ty)
        End If

        RegionalConvertToDBLFromText = CDbl(tx)
    End Function

    ''' <summary>
    ''' Returns a DocumentSet that is empty when no link type matches an open document.
    ''' </summary>
    Private Function GetLinkedDocuments(ByVal MyCurrentDocument As Document) As DocumentSet
        GetLinkedDocuments = New DocumentSet
        ' Collecting all elements of type RevitLinkType
        Dim linkCollector As FilteredElementCollector = New FilteredElementCollector(MyCurrentDocument)
        ' Link types, not instances, are collected. Each is matched to the first open document
        ' whose title equals its name, ignoring the .rvt extension.
        Dim linkList As IList(Of Element) = linkCollector.OfCategory(BuiltInCategory.OST_RvtLinks).OfClass(GetType(RevitLinkType)).ToElements()
        For Each currentRevitLinkInstance As Element In linkList
            ' Errors for one link are caught and ignored, so the remaining links are still
            ' checked.
            Try
                Dim currentRevitLinkType As RevitLinkType = TryCast(currentRevitLinkInstance, RevitLinkType)
                ' Looking for loaded Revit Links
                For Each currentOpenDocument As Document In MyCurrentDocument.Application.Documents
                    If String.Equals(StripRvtExtension(currentRevitLinkType.Name), StripRvtExtension(currentOpenDocument.Title), StringComparison.OrdinalIgnoreCase) Then
                        GetLinkedDocuments.Insert(currentOpenDocument)
                        Exit For
                    End If
                Next
            Catch ex As Exception
            End Try
        Next
    End Function

    Private Function StripRvtExtension(ByVal name As String) As String
        ' Case-insensitive, so "Site.RVT" gives "Site"; names without the extension are returned
        ' unchanged.
        If name.EndsWith(".rvt", StringComparison.OrdinalIgnoreCase) Then Return name.Substring(0, name.Length - 4)
        Return name
    End Function

    ''' <summary>
    ''' Moves by myPoint2 minus myPoint1. For example, (0,0,0) to (3,4,0) moves by (3,4,0). Changing
    ''' the document needs a transaction already open by the caller.
    ''' </summary>
    Function MoveAtoB(ByVal myDoc As Document, ByVal currentElement As Element, ByVal myPoint1 As XYZ, ByVal myPoint2 As XYZ) As Boolean
        ' Points within tolerance of each other cause a return without any move.
        If myPoint1.IsAlmostEqualTo(myPoint2) Then Exit Function
        Dim zSnapTypes As ObjectSnapTypes = ObjectSnapTypes.Endpoints Or ObjectSnapTypes.Intersections Or ObjectSnapTypes.Nearest Or ObjectSnapTypes.Centers Or ObjectSnapTypes.WorkPlaneGrid Or ObjectSnapTypes.Midpoints
        Dim Vector As XYZ
        Dim currentIndependentTag As IndependentTag = TryCast(currentElement, IndependentTag)
        Dim currentWire As Electrical.Wire = TryCast(currentElement, Electrical.Wire)
        Dim currentConduit As Electrical.Conduit = TryCast(currentElement, Electrical.Conduit)
        ' Independent tags and conduits are left where they are.
        If currentIndependentTag Is Nothing And currentConduit Is Nothing Then
            Vector = New XYZ(myPoint2.X - myPoint1.X, myPoint2.Y - myPoint1.Y, myPoint2.Z - myPoint1.Z)
            If currentWire Is Nothing Then
                ' Pinned elements are skipped silently instead of raising an error.
                If currentElement.Pinned = False Then
                    ElementTransformUtils.MoveElement(myDoc, currentElement.Id, Vector)
                End If
            Else
                ' Wires are shifted through their location curve instead of ElementTransformUtils,
                ' and the pinned check is not applied to them.
                Dim Locw As LocationCurve = TryCast(currentElement.Location, LocationCurve)
                Locw.Move(Vector)
            End If
        Else
            'Error not controlled
        End If
    End Function

End Class

''' <summary>
''' Auto-properties with no validation that describe one tool function to run on a model, including
''' its parameter text; unset booleans default to False.
''' </summary>
Public Class RFAutomationTask
    Property ModelName As String
    Property CentralPath As String
    Property RevitVersion As String
    Property ProjectGUID As String
    Property ModelGUID As String
    Property Tool As String
    Property RFFunction As String
    Property FunctionParameters As String
    Property CSFilePath As String
    Property Creator As String
    Property OpenDetached As Boolean
    Property BIM360CloudRegion As String
    Property SyncBeforeClose As Boolean
    Property LeaveOpen As Boolean
End Class

''' <summary>
''' Same model-identifying fields as RFAutomationTask without the tool and function data, plus
''' WorksetStatus.
''' </summary>
Public Class RFAutomationModel
    Property ModelName As String
    Property CentralPath As String
    Property RevitVersion As String
    Property ProjectGUID As String
    Property ModelGUID As String
    Property OpenDetached As Boolean
    Property BIM360CloudRegion As String
    Property SyncBeforeClose As Boolean
    Property LeaveOpen As Boolean
    Property WorksetStatus As String
End Class
