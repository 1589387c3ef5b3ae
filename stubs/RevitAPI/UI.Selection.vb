' Stand-in for the host API's Autodesk.Revit.UI.Selection: the document's current selection.
Imports Autodesk.Revit.DB

Namespace Autodesk.Revit.UI.Selection

    Public Class Selection
        Private ReadOnly mDoc As Document

        Friend Sub New(doc As Document)
            mDoc = doc
        End Sub

        Public Function GetElementIds() As ICollection(Of ElementId)
            Return New List(Of ElementId)(mDoc.SelectedIds.Where(Function(i) mDoc.GetElement(i) IsNot Nothing))
        End Function

        Public Sub SetElementIds(elementIds As ICollection(Of ElementId))
            mDoc.SelectedIds.Clear()
            mDoc.SelectedIds.AddRange(elementIds)
        End Sub

        ''' <summary>
        ''' The next answer that the host session holds for a pick (Application.PickAnswers), used instead of
        ''' asking; False when there is none. A Nothing answer cancels the pick.
        ''' </summary>
        Private Function TakeAnswer(ByRef answer As Object) As Boolean
            Dim answers = mDoc.Application.PickAnswers
            If answers.Count = 0 Then Return False
            answer = answers.Dequeue()
            If answer Is Nothing Then Throw New Autodesk.Revit.Exceptions.OperationCanceledException("The user cancelled the pick.")
            Return True
        End Function

        ''' <summary>Asks for a point as "x y z" (feet); an empty answer or Cancel cancels the pick.</summary>
        Private Function AskPoint(prompt As String) As XYZ
            Dim given As Object = Nothing
            If TakeAnswer(given) Then Return DirectCast(given, XYZ)
            Dim answer = Microsoft.VisualBasic.Interaction.InputBox(prompt & Environment.NewLine & "(x y z in feet)", "Pick a point", "0 0 0")
            If String.IsNullOrWhiteSpace(answer) Then Throw New Autodesk.Revit.Exceptions.OperationCanceledException("The user cancelled the pick.")
            Dim p = answer.Replace(","c, " "c).Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
            Dim v(2) As Double
            For i = 0 To Math.Min(2, p.Length - 1)
                ' Fewer than three numbers leave the remaining coordinates at zero. Text that is
                ' not a number throws a FormatException from Double.Parse, which the public pick,
                ' where the user clicks in the view, does not give.
                v(i) = Double.Parse(p(i), Globalization.CultureInfo.InvariantCulture)
            Next
            Return New XYZ(v(0), v(1), v(2))
        End Function

        Public Function PickPoint(snapSettings As ObjectSnapTypes, statusPrompt As String) As XYZ
            ' The snap settings are ignored, and the point is typed into a dialog or taken from
            ' the queued answers. The public PickPoint has the user click in the active view,
            ' snapping as the flags allow.
            Return AskPoint(statusPrompt)
        End Function

        ''' <summary>Asks for the two corners of a box.</summary>
        Public Function PickBox(style As PickBoxStyle) As PickedBox
            ' The box style is ignored, and the two corners are typed or taken from the answers in
            ' turn. The public PickBox has the user drag a box drawn in that style.
            Dim a = AskPoint("Pick a box: first corner")
            Dim b = AskPoint("Pick a box: second corner")
            Return New PickedBox(a, b)
        End Function

        ''' <summary>A reference to an answer given as an element, its id or a reference.</summary>
        Private Function ToReference(answer As Object) As Reference
            If TypeOf answer Is Reference Then Return DirectCast(answer, Reference)
            If TypeOf answer Is ElementId Then Return New Reference(mDoc.GetElement(DirectCast(answer, ElementId)))
            Return New Reference(DirectCast(answer, Element))
        End Function

        ''' <summary>
        ''' Asks for elements in a small dialog that lists the model's elements (for LinkedElement those of the
        ''' placed links, as references to the link with LinkedElementId); none chosen or Cancel cancels the pick.
        ''' </summary>
        Private Function AskElements(objectType As ObjectType, prompt As String, multiple As Boolean) As IList(Of Reference)
            Dim given As Object = Nothing
            If TakeAnswer(given) Then
                If TypeOf given Is IEnumerable AndAlso Not multiple Then Throw New Autodesk.Revit.Exceptions.ArgumentException("One element answers PickObject.")
                If TypeOf given Is IEnumerable Then Return DirectCast(given, IEnumerable).Cast(Of Object)().Select(AddressOf ToReference).ToList()
                Return New List(Of Reference) From {ToReference(given)}
            End If
            Dim choices As New List(Of KeyValuePair(Of String, Reference))
            If objectType = ObjectType.LinkedElement Then
                For Each link In mDoc.Elements.Values.OfType(Of RevitLinkInstance)().ToList()
                    Dim linked = link.GetLinkDocument()
                    If linked Is Nothing Then Continue For
                    For Each el In linked.Elements.Values.Where(Function(e) TypeOf e IsNot ElementType AndAlso TypeOf e IsNot View)
                        choices.Add(New KeyValuePair(Of String, Reference)(linked.Title & ": " & el.Id.ToString() & "  " & el.GetType().Name & "  " & el.mName, New Reference(link) With {.LinkedElementId = el.Id}))
                    Next
                Next
            Else
                ' Every object type other than LinkedElement lists whole elements, so Face, Edge,
                ' PointOnElement and Subelement picks return element references in this stub. The
                ' public Selection returns references to the picked face, edge, point or
                ' subelement.
                For Each el In mDoc.Elements.Values.Where(Function(e) TypeOf e IsNot ElementType AndAlso TypeOf e IsNot View)
                    choices.Add(New KeyValuePair(Of String, Reference)(el.Id.ToString() & "  " & el.GetType().Name & "  " & If(el.Category Is Nothing, "", el.Category.Name) & "  " & el.mName, New Reference(el)))
                Next
            End If
            Using dlg As New System.Windows.Forms.Form With {.Text = If(multiple, "Pick elements", "Pick an element"), .Size = New System.Drawing.Size(480, 360), .StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen, .MinimizeBox = False, .MaximizeBox = False}
                Dim list As New System.Windows.Forms.ListBox With {.Dock = System.Windows.Forms.DockStyle.Fill, .SelectionMode = If(multiple, System.Windows.Forms.SelectionMode.MultiExtended, System.Windows.Forms.SelectionMode.One)}
                list.Items.AddRange(choices.Select(Function(c) c.Key).ToArray())
                Dim buttons As New System.Windows.Forms.FlowLayoutPanel With {.Dock = System.Windows.Forms.DockStyle.Bottom, .Height = 34, .FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft}
                Dim cancel As New System.Windows.Forms.Button With {.Text = "Cancel", .DialogResult = System.Windows.Forms.DialogResult.Cancel}
                Dim ok As New System.Windows.Forms.Button With {.Text = "OK", .DialogResult = System.Windows.Forms.DialogResult.OK}
                buttons.Controls.AddRange({cancel, ok})
                dlg.Controls.AddRange({list, buttons, New System.Windows.Forms.Label With {.Text = prompt, .Dock = System.Windows.Forms.DockStyle.Top, .Height = 24}})
                dlg.AcceptButton = ok
                dlg.CancelButton = cancel
                If dlg.ShowDialog() <> System.Windows.Forms.DialogResult.OK OrElse list.SelectedIndices.Count = 0 Then Throw New Autodesk.Revit.Exceptions.OperationCanceledException("The user cancelled the pick.")
                Return list.SelectedIndices.Cast(Of Integer)().Select(Function(i) choices(i).Value).ToList()
            End Using
        End Function

        Public Function PickObject(objectType As ObjectType, statusPrompt As String) As Reference
            Return AskElements(objectType, statusPrompt, False)(0)
        End Function
        Public Function PickObjects(objectType As ObjectType, statusPrompt As String) As IList(Of Reference)
            Return AskElements(objectType, statusPrompt, True)
        End Function
    End Class

    Public Enum ObjectType
        [Nothing] = 0
        Element = 1
        PointOnElement = 2
        Edge = 3
        Face = 4
        LinkedElement = 5
        Subelement = 6
    End Enum

    <Flags>
    Public Enum ObjectSnapTypes
        None = 0
        Endpoints = 1
        Midpoints = 2
        Nearest = 4
        WorkPlaneGrid = 8
        Intersections = 16
        Centers = 32
        Perpendicular = 64
        Tangents = 128
        Quadrants = 256
        Points = 512
    End Enum

    Public Enum PickBoxStyle
        Enclosing = 0
        Crossing = 1
        Directional = 2
    End Enum

    Public Class PickedBox
        Friend Sub New(min As XYZ, max As XYZ)
            Me.Min = min
            Me.Max = max
        End Sub
        Public Property Min As XYZ
        Public Property Max As XYZ
    End Class

End Namespace
