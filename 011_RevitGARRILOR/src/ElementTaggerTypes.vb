Imports Autodesk.Revit.DB

''' <summary>
''' One tag preset (a "TagPreset" line of the templates file) or the form's current settings. The
''' values stay as the text the form and the file hold; TypeID is the tag type found in the model.
''' </summary>
Public Class TagCreationProperty
    Public PresetName, TagPresetDescription, Category, FamilyType, Orientation, LeaderType, OffsetFrom, OffsetUnits As String
    Public OffsetX, OffsetXOperand, OffsetXParameter, XFactor, OffsetY, OffsetYOperand, OffsetYParameter, Yfactor As String
    Public Param1, Param1Operator, CompareValue1, Param2, Param2Operator, CompareValue2 As String
    Public Param3, Param3Operator, CompareValue3, Param4, Param4Operator, CompareValue4, BaseScaleFactor As String
    Public HasLeader, RelativeToRotation, OnlyTagIf, Rotation180DegreeLimit, ParametersAreDistanceType, UseScaleFactor, RotationSameSideLimit, UseORforParams As Boolean
    Public TypeID As ElementId
End Class

''' <summary>
''' An element to tag and the view to tag it in; for an element of a linked model, the link's
''' transform and instance.
''' </summary>
Public Class ElementViewPair
    Public Elem As Element
    Public View As View
    Public MyDocTransform As Transform
    Public LinkInstance As RevitLinkInstance
End Class
