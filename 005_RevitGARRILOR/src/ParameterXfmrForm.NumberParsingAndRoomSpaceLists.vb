' Converts numeric text to a Double whatever the decimal and grouping marks are, and fills
' ListofDocumentsWithRooomSpaceLists with the rooms, spaces and phases of MyDoc and of every
' document in ListOfLinkedDocs. Each linked document also gets the origin of the first link
' instance in MyDoc that loads it. The list is cleared before it is rebuilt, so calling the fill
' again never duplicates entries.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Plumbing
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Microsoft.Office.Interop
Imports System.Security.Cryptography
Imports System.Web.Script.Serialization
Imports System.Windows.Forms
Partial Public Class ParameterXfmrForm
    Inherits System.Windows.Forms.Form


    Public Function RegionalConvertToDBLFromText(texto) As Double
        ' Empty input is treated as zero instead of making CDbl fail.
        If texto = "" Then
            texto = "0"
        End If
        ' All spaces are removed, so "1 234,5" becomes "1234,5".
        Dim completo = Replace(Trim(texto), " ", "")

        Dim primerodecimal, segundodecimal
        ' This checks the current culture. If CDbl reads "3,24" as 324, the comma is a grouping
        ' mark and the dot is the local decimal mark. primerodecimal always holds the local
        ' decimal mark and segundodecimal the other one.
        If CDbl("3,24") = 324 Then
            primerodecimal = "."
            segundodecimal = ","
        Else
            primerodecimal = ","
            segundodecimal = "."
        End If

        ' With a dot as the decimal mark, "1,234.5" keeps the dot because it comes last and drops
        ' the comma, giving "1234.5". "1.234,5" drops the dot and turns the comma into a dot, also
        ' giving "1234.5". "3,24" has no dot, so it becomes "3.24".
        If InStr(completo, primerodecimal) > 0 Then
            'el primer decimal esta en el texto
            If InStr(completo, segundodecimal) > 0 Then
                'el segundo decimal esta en el texto
                If InStr(completo, primerodecimal) > InStr(completo, segundodecimal) Then
                    'el primer decimal va despues del segundo lo quito y no paso más 
                    completo = Replace(completo, segundodecimal, "")
                Else
                    'el primer decimal va antes del segundo lo quito y cambio /
                    completo = Replace(completo, primerodecimal, "")
                    completo = Replace(completo, segundodecimal, primerodecimal)
                End If
            Else
                'el segundo decimal no esta en el texto:: no hay dos deciamles
            End If
        Else
            completo = Replace(completo, segundodecimal, primerodecimal)
        End If

        ' CDbl parses with the current culture and throws if the cleaned text is still not
        ' numeric.
        Return CDbl(completo)
    End Function


    ''' <summary>
    ''' The host document is always the first entry, followed by one entry per linked document in
    ''' the order of ListOfLinkedDocs.
    ''' </summary>
    Private Sub FillListOfDocumentsWithRooomSpaceLists()
        ListofDocumentsWithRooomSpaceLists.Clear()

        'fill it with the current document rooms and spaces
        Dim mydocwithrooms As New DocumentWithRooomSpaceLists
        mydocwithrooms.DocumentElement = Me.MyDoc
        mydocwithrooms.DocumentCentralPath = GetDocCentralName(MyDoc)
        ' The host document's geometry needs no offset.
        mydocwithrooms.DocumentTransform = XYZ.Zero
        mydocwithrooms.ListOfRooms = ReturnElementCollectionFromCategory(BuiltInCategory.OST_Rooms, MyDoc)
        mydocwithrooms.ListOfSpaces = ReturnElementCollectionFromCategory(BuiltInCategory.OST_MEPSpaces, MyDoc)
        Dim PhasesCollector As New FilteredElementCollector(MyDoc)
        mydocwithrooms.ListOfPhases = PhasesCollector.OfClass(GetType(Phase)).ToElements()
        ListofDocumentsWithRooomSpaceLists.Add(mydocwithrooms)

        For Each doc As Document In ListOfLinkedDocs
            Dim nuevodoc As New DocumentWithRooomSpaceLists
            nuevodoc.DocumentElement = doc
            nuevodoc.DocumentCentralPath = GetDocCentralName(doc)
            nuevodoc.ListOfRooms = ReturnElementCollectionFromCategory(BuiltInCategory.OST_Rooms, doc)
            nuevodoc.ListOfSpaces = ReturnElementCollectionFromCategory(BuiltInCategory.OST_MEPSpaces, doc)
            Dim PhasesCollectorlinked As New FilteredElementCollector(doc)
            nuevodoc.ListOfPhases = PhasesCollectorlinked.OfClass(GetType(Phase)).ToElements()

            'now retieve the transform of the vinculo if exists-----
            Dim Coleccionistaexterno As New FilteredElementCollector(MyDoc)
            Dim CollectionVinculos As IList(Of Element) = Coleccionistaexterno.OfCategory(BuiltInCategory.OST_RvtLinks).OfClass(GetType(RevitLinkInstance)).ToElements()
            Dim myTransform As Transform = Nothing

            For Each elemento As Element In CollectionVinculos
                Try
                    Dim vinculo As RevitLinkInstance = TryCast(elemento, RevitLinkInstance)
                    If vinculo IsNot Nothing Then
                        ' A link instance is matched by the linked document it loads,
                        ' and the first match wins.
                        Dim linkdoc As Document = vinculo.GetLinkDocument()
                        If linkdoc IsNot Nothing AndAlso linkdoc.Equals(doc) Then
                            myTransform = vinculo.GetTotalTransform()
                            Exit For
                        End If
                    End If
                Catch ex As Exception
                    ' A failing instance is ignored and the search moves on to the next one.
                    Dim ersdf = ""
                End Try
            Next

            If myTransform IsNot Nothing Then
                ' Only the translation of the link's total transform is stored, so any rotation of
                ' the link instance is lost.
                nuevodoc.DocumentTransform = New XYZ(myTransform.Origin.X, myTransform.Origin.Y, myTransform.Origin.Z)
            Else
                ' A linked document with no matching instance gets a zero offset.
                nuevodoc.DocumentTransform = XYZ.Zero
            End If

            ListofDocumentsWithRooomSpaceLists.Add(nuevodoc)
        Next
    End Sub


End Class
