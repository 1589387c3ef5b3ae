' Decides whether an element id in the form's document MyDoc refers to a key schedule entry. It
' requires both that GetParameterOrPropertyValue reports the element's instance family as
' "[System]" and that the element carries a parameter named "Key Name".
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports System.Math
Imports System.Windows.Forms

Partial Public Class ParameterXfmrForm
    Inherits System.Windows.Forms.Form

    'Determines if element is a key schedule
    Private Function IsKeyScheduleValue(ByVal CurrentElementID As ElementId) As Boolean
        Try
            Dim MyElement As Element
            Dim ParameterSet As ParameterSetIterator
            Dim Parameter As Parameter
            Dim TestString As String
            Dim KeyNameParameterFound As Boolean

            ' A missing element gives False instead of an exception.
            MyElement = MyDoc.GetElement(CurrentElementID)
            If MyElement Is Nothing Then
                Return False
            Else
                TestString = GetParameterOrPropertyValue(MyElement, "family", MyDoc, "Instance", False)
                ' Only elements whose family reads exactly "[System]" are searched further; any
                ' other value returns False.
                If TestString = "[System]" Then
                    KeyNameParameterFound = False
                    ParameterSet = MyElement.Parameters.GetEnumerator
                    While ParameterSet.MoveNext()
                        Parameter = ParameterSet.Current
                        ' UCase makes the match ignore case, so "Key name" also counts; the loop
                        ' stops at the first match.
                        If UCase(Parameter.Definition.Name) = "KEY NAME" Then
                            KeyNameParameterFound = True
                            Exit While
                        End If
                    End While
                    If KeyNameParameterFound Then
                        Return True
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
            End If
        Catch ex As Exception
            ' Any exception during lookup or iteration is reported as False.
            Return False
        End Try
    End Function

End Class
