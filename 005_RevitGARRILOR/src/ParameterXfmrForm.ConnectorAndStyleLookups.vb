' These helpers find the nearest pair of connectors between two lists and look up a text note type
' or a line style by name in a Revit document. Each name lookup falls back to another element of
' the same kind when no name matches, and Nothing when none exist. They share no state.
#Region "References"

Imports System
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports Autodesk.Revit
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI
Imports System.Security.Cryptography
Imports System.Web
Imports System.Runtime.InteropServices
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports Creation = Autodesk.Revit.Creation
Imports System.Management
Imports System.ComponentModel
Imports System.Runtime.InteropServices.ComTypes
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ProgressBar
Imports System.CodeDom
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Window
Imports Microsoft.Office.Interop.Excel
Imports System.Drawing

Imports System.Windows.Forms.VisualStyles.VisualStyleElement

Imports Autodesk.Revit.DB.Events

#End Region ' References

Partial Public Class ParameterXfmrForm
  Inherits System.Windows.Forms.Form

  ''' <summary>
  ''' Every pair across both lists is measured by origin distance, and the closest pair is returned
  ''' with the first-list connector first. Ties keep the earliest pair because the test is strict.
  ''' If either list is empty, the result is empty.
  ''' </summary>
  Private Function GetClosestConnectors(ListOfConnectors1 As List(Of Connector), ListOfConnectors2 As List(Of Connector)) As List(Of Connector)
    Dim ClosestConnectors As New List(Of Connector)
    ' -1 means no pair has been measured yet, since a real distance is never negative.
    Dim ClosestDistance As Double = -1
    For Each Connector1 As Connector In ListOfConnectors1
      For Each Connector2 As Connector In ListOfConnectors2
        Dim d As Double = Connector1.Origin.DistanceTo(Connector2.Origin)
        If ClosestDistance = -1 Or d < ClosestDistance Then
          ClosestDistance = d
          ClosestConnectors.Clear()
          ClosestConnectors.Add(Connector1)
          ClosestConnectors.Add(Connector2)
        End If
      Next
    Next
    Return ClosestConnectors
  End Function
  ''' <summary>
  ''' Names are compared case-insensitively. With no match, the first type the collector yielded is
  ''' returned, or Nothing if the document has none.
  ''' </summary>
  Private Function GetTextTypeByName(ByVal MyDoc As Document, ByVal Stylename As String) As TextNoteType
    Dim COL As New FilteredElementCollector(MyDoc)
    Dim TextSyleIDs As ICollection(Of ElementId) = COL.OfClass(GetType(TextNoteType)).ToElementIds
    Dim TempTextNoteType As TextNoteType = Nothing
    For Each gid As ElementId In TextSyleIDs
      Dim TempType As TextNoteType = TryCast(MyDoc.GetElement(gid), TextNoteType)
      If TempType.Name.ToLower = Stylename.ToLower Then Return TempType
      If TempTextNoteType Is Nothing Then TempTextNoteType = TempType
    Next
    Return TempTextNoteType
  End Function

  ''' <summary>
  ''' Only the Lines category's subcategories are searched, by exact case-sensitive name, and the
  ''' projection style is returned.
  ''' </summary>
  Private Function GetLineStyleByName(ByVal MyDoc As Document, ByVal Stylename As String) As GraphicsStyle
    Dim styleCategory As Category = MyDoc.Settings.Categories.Item(BuiltInCategory.OST_Lines)
    Dim MyCat As Category
    Dim result As GraphicsStyle
    For Each subCategory As Category In styleCategory.SubCategories
      MyCat = subCategory
      If subCategory.Name = Stylename Then
        result = subCategory.GetGraphicsStyle(GraphicsStyleType.Projection)
        GoTo ExitFunction
      End If
    Next
    ' With no match, MyCat holds the last subcategory visited, so its style is returned. With no
    ' subcategories, MyCat is Nothing, the call throws, and result stays Nothing.
    Try
      result = MyCat.GetGraphicsStyle(GraphicsStyleType.Projection)
    Catch ex As Exception
      Dim TempStr As String = ""
      GoTo ExitFunction
    End Try
ExitFunction:
    Return result
  End Function

End Class
