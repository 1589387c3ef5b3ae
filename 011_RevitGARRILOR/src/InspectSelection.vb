' Walks the current selection and, for each wall, reads the layer list of its type's compound
' structure. It then reports every face of the wall's solid geometry through message boxes, one
' per face and by face type. Selected ids are first resolved to elements in an ElementSet. Every
' selected element, wall or not, ends with a "Now What?" box. Each element runs in its own Try
' block, so an exception on one element is shown and the loop moves on to the next.
#Region "Namespaces"
Imports System
Imports System.Collections.Generic
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Analysis
Imports Microsoft.VisualBasic
#End Region

<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)> _
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)> _
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)> _
Public Class InspectSelection
    Implements Autodesk.Revit.UI.IExternalCommand

    Public Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        Dim app As Autodesk.Revit.UI.UIApplication = revit.Application
        Dim uidoc As Autodesk.Revit.UI.UIDocument = app.ActiveUIDocument
        Dim doc As Autodesk.Revit.DB.Document = app.ActiveUIDocument.Document
        Dim selectedElement As Autodesk.Revit.DB.Element
        Dim selectedElementIDs As ICollection(Of ElementId) = uidoc.Selection.GetElementIds
        Dim selectedElements As ElementSet = New ElementSet

        '## Put selected element(s) into an elementSet
        For Each selectedElementID As ElementId In selectedElementIDs
            ' The id collection is converted to elements so the loop below can cast each one
            ' directly.
            selectedElements.Insert(doc.GetElement(selectedElementID))
        Next

        If selectedElements.Size > 0 Then '## If at least 1 element selected
            For Each selectedElement In selectedElements '## Loop through selected elements
                Try
                    Dim selectedWall As Autodesk.Revit.DB.Wall = TryCast(selectedElement, Autodesk.Revit.DB.Wall)
                    Dim selectedWallSweep As WallSweep = TryCast(selectedElement, WallSweep)

                    ' Only walls are inspected; other elements go straight to the closing message.
                    If Not (selectedWall Is Nothing) Then
                        '## Get Compound Structure
                        Dim wallStructure As CompoundStructure = selectedWall.WallType.GetCompoundStructure()
                        Dim structureLayers As IList(Of CompoundStructureLayer) = wallStructure.GetLayers()
                        Dim structureLayer As CompoundStructureLayer
                        Dim myMaterialID As ElementId
                        Dim myMaterialLayerThickness As Double

                        '## Loop through Structure Layers
                        For Each structureLayer In structureLayers
                            ' Each pass overwrites these two variables, so after the loop they
                            ' hold the material id and width of the last layer in the list.
                            myMaterialID = structureLayer.MaterialId
                            myMaterialLayerThickness = structureLayer.Width
                        Next

                        '## Get Wall Geometry and Faces
                        Dim s_opt As Options = app.Application.Create.NewGeometryOptions
                        ' Requesting references makes the returned faces carry references that
                        ' later API calls can use to point at them.
                        s_opt.ComputeReferences = True
                        Dim geomElement As GeometryElement = selectedElement.Geometry(s_opt)
                        For Each geomObject As GeometryObject In geomElement
                            Dim geomSolid As Solid = TryCast(geomObject, Solid)
                            ' Non-solid geometry objects have no Faces collection and are skipped.
                            If geomSolid Is Nothing Then
                                Continue For
                            End If

                            For Each solidFace As Face In geomSolid.Faces
                                If TypeOf solidFace Is PlanarFace Then
                                    Dim foundPlanarFace As PlanarFace = TryCast(solidFace, PlanarFace)
                                    ' One box appears per face: a rectangular wall solid with six
                                    ' planar faces produces six "Found Planar Face" boxes.
                                    MsgBox("Found Planar Face")
                                Else
                                    MsgBox("Found non-Planar Face")
                                End If
                            Next
                        Next
                    End If
                    MsgBox("Now What?")
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try
            Next
        Else '## If no elements selected - prompt user
            MsgBox("No elements selected.", , "Select Elements")
        End If
        ' Succeeded is returned on every path, including after exceptions caught for an element.
        Return Result.Succeeded
    End Function
End Class
