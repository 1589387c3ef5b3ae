' Rewrites the Number parameter of every MEP space in the active model as one string built from
' six other space parameters. Execute collects space instances by joining a category filter to an
' inverted ElementType class filter. It reads each source value as text, joins the values with
' fixed separators and writes the result back. All of this runs inside one manual transaction that
' is committed after the loop. An exception stops the loop at the space where it occurs and is
' shown to the user, but the writes already made are still committed.
Imports Autodesk.Revit
Imports System.Console
Imports Autodesk.Revit.DB

<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)> _
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)> _
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)> _
Public Class ConcatenateSpaceParameters
    Implements Autodesk.Revit.UI.IExternalCommand

#Region "IExternalCommand Members Implementation"

    Public Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        Dim app As Autodesk.Revit.UI.UIApplication = revit.Application
        Dim doc As Autodesk.Revit.DB.Document = app.ActiveUIDocument.Document

        '## Start a new transaction  
        Dim t As Transaction
        t = New Transaction(doc, "Concatenate Space Parameters") 'Change name displayed in modify history
        t.Start() 'Start the transaction

        'Get all spaces in current document
        Dim colElements As New FilteredElementCollector(doc)
        Dim filterCategory As New ElementCategoryFilter(BuiltInCategory.OST_MEPSpaces)
        ' Passing True inverts the class filter, so element types are excluded and only placed
        ' space instances pass the AND filter below.
        Dim filterInstance As New ElementClassFilter(GetType(ElementType), True)
        Dim filterCategoryAndInstance As New LogicalAndFilter(filterCategory, filterInstance)
        colElements.WherePasses(filterCategoryAndInstance)
        Try
            For Each Element As Autodesk.Revit.DB.Element In colElements
                ' The cast skips any collected element that is not a Space.
                Dim myElement As Autodesk.Revit.DB.Mechanical.Space = TryCast(Element, Autodesk.Revit.DB.Mechanical.Space)
                If (Not myElement Is Nothing) Then
                    Dim s1 As String = ""
                    Dim s2 As String = ""
                    Dim s3 As String = ""
                    Dim s4 As String = ""
                    Dim s5 As String = ""
                    Dim s6 As String = ""
                    Dim s7 As String = ""

                    '-- Read the contents of the 6 existing parameters 
                    Dim myParameter1 As Parameter = myElement.LookupParameter("HVAC System")
                    Dim myParameter2 As Parameter = myElement.LookupParameter("Energy Level ID")
                    Dim myParameter3 As Parameter = myElement.LookupParameter("HVAC Mechanical Zone")
                    Dim myParameter4 As Parameter = myElement.LookupParameter("Energy Zone Type")
                    Dim myParameter5 As Parameter = myElement.LookupParameter("Energy Order Number")
                    Dim myParameter6 As Parameter = myElement.LookupParameter("Comments")
                    Dim myParameter7 As Parameter = myElement.LookupParameter("Number")

                    ' A parameter missing from the space leaves its string empty. LookupParameter
                    ' matches by the parameter's name, so a renamed parameter simply contributes
                    ' nothing.
                    If (Not myParameter1 Is Nothing) Then
                        s1 = myParameter1.AsString
                    End If

                    If (Not myParameter2 Is Nothing) Then
                        s2 = myParameter2.AsString
                    End If

                    If (Not myParameter3 Is Nothing) Then
                        s3 = myParameter3.AsString
                    End If

                    If (Not myParameter4 Is Nothing) Then
                        s4 = myParameter4.AsString
                    End If

                    If (Not myParameter5 Is Nothing) Then
                        s5 = myParameter5.AsString
                    End If

                    If (Not myParameter6 Is Nothing) Then
                        s6 = myParameter6.AsString
                    End If

                    '-- Concatenate the 6 contents together into one string
                    Dim st As String = s1 + " " + s2 + "-" + s3 + " " + s4 + s5 + " " + s6

                    '-- Write the concatenated string back into the 7th parameter
                    If (Not myParameter7 Is Nothing) Then
                        ' Example: HVAC System "AHU-1", Energy Level ID "L2", Zone "Z3", Zone Type
                        ' "P", Order Number "04" and Comments "Office" give "AHU-1 L2-Z3 P04
                        ' Office". Zone type and order number are joined with no separator, and
                        ' Number is only written when the space has that parameter.
                        myParameter7.Set(st)
                    End If
                End If
            Next
        Catch ex As Exception
            ' The message is shown once and the remaining spaces are not processed, but the
            ' transaction below still commits what was set before the error.
            MsgBox(ex.Message, , "Error")
        End Try

        '## End Current Transaction
        t.Commit()

        MsgBox("Completed concatenation of Number = 'HVAC System' + 'Energy Level ID' + 'HVAC Mechanical Zone' + 'Energy Zone Type' + 'Energy Order Number' + 'Comments' for all spaces in the model.", , "Completed.")
        ' Succeeded is returned even when the loop ended in the Catch block.
        Return Autodesk.Revit.UI.Result.Succeeded
    End Function

#End Region
End Class
