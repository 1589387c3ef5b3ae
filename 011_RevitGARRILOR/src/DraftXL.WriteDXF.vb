' Turns a list of drawing commands into a DXF text file, and drives the form's grid of
' project-file records. WriteDXFFromDrawingCommands puts rectangle, line and multiline-text
' records between the start and end sections, numbering them with one running HandleNum counter,
' and then writes every line to disk. The grid buttons select or clear rows. Removing rows deletes
' each matching record from the project text file and can also delete the Revit view of the same
' name through DeleteDraftingView. The grid is then reloaded from that file.
Option Explicit On
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.IO
Imports System.Windows.Forms
Imports System.Environment
Imports RevitDevTools

Partial Public Class DraftXL
    Inherits System.Windows.Forms.Form

#Region "Variables"
#End Region

    ''' <summary>
    ''' Output order follows the command list. A TypeName other than "Rectangle", "Line" or "MText"
    ''' writes nothing and leaves HandleNum unchanged.
    ''' </summary>
    Private Sub WriteDXFFromDrawingCommands(ExcelDrawingCommands As List(Of DrawingCommand), fName As String)
        Dim DXFFile As New List(Of String)
        DXFFile.AddRange(StartDXF2KFile)
        ' Running handle counter shared by every entity. A rectangle uses its current value; lines
        ' and text increment it first and then use it.
        Dim HandleNum As Long = 1
        For Each Command As DrawingCommand In ExcelDrawingCommands
            If Command.TypeName = "Rectangle" Then
                Dim X1 = CType(Command.Input1, Double)
                Dim Y1 = CType(Command.Input2, Double)
                Dim DeltaX = CType(Command.Input3, Double)
                Dim DeltaY = CType(Command.Input4, Double)
                Dim TypeOfLine = Command.Input5
                Dim LineColor = Command.Input6
                Dim Attach1 = CType(Command.Input7, Integer)
                Dim Attach2 = CType(Command.Input8, Integer)
                Dim Attach3 = CType(Command.Input9, Integer)
                Dim Attach4 = CType(Command.Input10, Integer)
                ' The second argument is the top value Y1 minus DeltaY (Y1 = 10, DeltaY = 3 passes
                ' 7), and the height DeltaY is passed before the width DeltaX.
                DXFFile.AddRange(DxfCell2K(X1, Y1 - DeltaY, DeltaY, DeltaX, TypeOfLine, LineColor, Attach1, Attach2, Attach3, Attach4, HandleNum))
                ' A rectangle moves the counter by four. A rectangle written at 1 leaves it at 5,
                ' so a following line gets 6.
                HandleNum += 4
            ElseIf Command.TypeName = "Line" Then
                Dim X1 = CType(Command.Input1, Double)
                Dim Y1 = CType(Command.Input2, Double)
                Dim X2 = CType(Command.Input3, Double)
                Dim Y2 = CType(Command.Input4, Double)
                Dim TypeOfLine = Command.Input5
                Dim LineColor = Command.Input6
                Dim LineThickness = CType(Command.Input7, Integer)
                ' Only thickness 1 or 2 writes a line. Any other value emits nothing and does not
                ' move the handle counter.
                If LineThickness = 1 Then
                    ' The line type read from Input5 is replaced by the medium or thick constant
                    ' converted to a string.
                    TypeOfLine = CType(CADMediumLineColor, String)
                        HandleNum += 1
                        DXFFile.AddRange(DXF2KLine(X1, Y1, X2, Y2, TypeOfLine, LineColor, HandleNum))
                ElseIf LineThickness = 2 Then
                    TypeOfLine = CType(CADThickLineColor, String)
                        HandleNum += 1
                        DXFFile.AddRange(DXF2KLine(X1, Y1, X2, Y2, TypeOfLine, LineColor, HandleNum))
                End If
            ElseIf Command.TypeName = "MText" Then
                Dim X1 = CType(Command.Input1, Double)
                Dim Y1 = CType(Command.Input2, Double)
                Dim BoxHeight = CType(Command.Input3, Double)
                Dim TextHeight = CType(Command.Input4, Double)
                Dim MaxWidth = CType(Command.Input5, Integer)
                Dim RotationAngle = CType(Command.Input6, Double)
                Dim Text = Command.Input7
                Dim ReplaceReturnsIndex As Integer = 0
                Dim Lines() As String
                ' Lines starts with two slots. Each split grows it to one past the current index,
                ' so the final remainder always has a slot.
                ReDim Preserve Lines(1)
                ' Only the box height is converted (50.8 mm becomes 2). The position, text height
                ' and width pass through unchanged.
                If InchesVsMmComboBox.Text = "mm" Then
                    BoxHeight = BoxHeight / 25.4
                End If
                Dim TextToConvert As String
                TextToConvert = Text
                Dim Flag As Boolean = True
                ' Each pass cuts at the first break character and restarts the scan on the rest.
                ' For "ab" LF "cd", the first pass stores "ab" at index 0 and keeps "cd"; the
                ' second pass finds no break and ends the loop.
                While Flag
                    Dim MyLength As Integer
                    MyLength = Len(TextToConvert)
                    Dim i As Integer
                    For i = 1 To MyLength
                        If Mid(TextToConvert, i, 1) = vbLf Or Mid(TextToConvert, i, 1) = vbCrLf Or Mid(TextToConvert, i, 1) = vbCr Then
                            Dim index As Integer
                            index = i
                            Text = Mid(TextToConvert, 1, index - 1)
                            ReDim Preserve Lines(ReplaceReturnsIndex + 1)
                            Lines(ReplaceReturnsIndex) = Mid(TextToConvert, 1, index - 1)
                            ReplaceReturnsIndex += 1
                            TextToConvert = Mid(TextToConvert, index + 1, Len(TextToConvert))
                            ' Jumps past Flag = False so the While loop scans the shortened text
                            ' again from its start.
                            GoTo HereInside
                        End If
                    Next
                    Flag = False
HereInside:
                End While
                ' Whatever follows the last break becomes the final line; with no breaks, it is
                ' the whole text at index 0.
                Lines(ReplaceReturnsIndex) = TextToConvert
                Text = ""
                ' Rejoins the lines with the MText paragraph code \P, so "ab" and "cd" become
                ' "ab\Pcd".
                For I As Integer = 0 To ReplaceReturnsIndex
                    If I > 0 Then
                        Text += "\P" & Lines(I)
                    Else
                        Text += Lines(I)
                    End If
                Next
        Dim BOLD As String
                ' The style flags count as on only when the input is exactly "True".
                If Command.Input8 = "True" Then
                    BOLD = "b1"
                Else
                    BOLD = "b0"
                End If
        Dim ITALICS As String
                If Command.Input9 = "True" Then
                    ITALICS = "i1"
                Else
                    ITALICS = "i0"
                End If
        ' Font header built from the font name in Input11 and the bold and italic flags. It opens
        ' a brace that is closed after the text.
        Dim FontString As String = "{\f" & Command.Input11 & "|" & BOLD & "|" & ITALICS & "|c0|p34;"
        Dim MyUnderLine As String = ""
                ' Underline is switched on only when Input10 is exactly "True", and then covers
                ' the whole text.
                If Command.Input10 = "True" Then
                    MyUnderLine = "\L"
                End If
                Text = FontString & MyUnderLine & Text & "}"
                HandleNum += 1
                DXFFile.AddRange(DXF2KMText(X1, Y1, BoxHeight, TextHeight, MaxWidth, RotationAngle, Text, HandleNum))
            End If
        Next
        ' The closing section goes after every entity so the file ends in a complete DXF
        ' structure.
        DXFFile.AddRange(EndDXF2KFile)

        Dim lines1 = DXFFile.ToArray()
        Dim lines2 As IEnumerable(Of String) = lines1
        ' DXF readers take 8-bit text without a byte order mark, not UTF-16.
        System.IO.File.WriteAllLines(fName, lines2, New System.Text.UTF8Encoding(False))
    End Sub

    Private Sub SelectAllButton_Click(sender As System.Object, e As System.EventArgs) Handles SelectAllButton.Click
        For Each row As DataGridViewRow In DataGridView1.Rows
            row.Selected = True
        Next
    End Sub

    Private Sub SelectNoneButton_Click(sender As System.Object, e As System.EventArgs) Handles SelectNoneButton.Click
        For Each row As DataGridViewRow In DataGridView1.Rows
            row.Selected = False
        Next
    End Sub

    Private Sub RemoveSelectedButton_Click(sender As System.Object, e As System.EventArgs) Handles RemoveSelectedButton.Click
        ' Marks the row of each selected cell as selected, so a row picked through a single cell
        ' is also removed.
        For Each cell As DataGridViewCell In DataGridView1.SelectedCells
            DataGridView1.Rows(cell.RowIndex).Selected = True
        Next
        Dim DraftXLFilePath As String = GetDraftXLFilePath()
        For Each MySelectedRow As DataGridViewRow In DataGridView1.SelectedRows()
            Dim ProjectFile As DraftXLProjectFile = GetDraftXLProjectFileFromSelectedDataGridRow(MySelectedRow)
            ' Rebuilds the record as the project file stores it: five tab-separated fields, with a
            ' trailing tab.
            Dim RowToRemove As String = ProjectFile.Source & vbTab & ProjectFile.Range & vbTab & ProjectFile.RevitView & vbTab & ProjectFile.CADFile & vbTab & ProjectFile.DateUpdated & vbTab
            RemoveLineInTextFile(DraftXLFilePath, RowToRemove)
            ' Asked once per row. The file record is already removed whatever the answer.
            Dim Response As DialogResult = Windows.Forms.MessageBox.Show("Would you like to remove Revit View: " & ProjectFile.RevitView & " from the Project?",
                                                                         "Remove View from Revit?", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
            If Response = DialogResult.Yes Then
                DeleteDraftingView(MyDoc, MyUIDoc, ProjectFile.RevitView)
            Else
            End If
        Next
        ' The grid is reloaded once, after all rows are handled, so it shows the edited file.
        RefreshDataGridWithProjectFiles(DraftXLFilePath)
    End Sub
    Private Sub DeleteDraftingView(MyDoc As Document, MyUIDoc As UIDocument, ViewName As String)
        ' When the target is the active view, another open view is made active first, so the
        ' deletion does not remove the view on screen.
        If MyDoc.ActiveView.Name = ViewName Then
            Dim OpenViews = MyUIDoc.GetOpenUIViews
            For Each MyView As UIView In OpenViews
                If MyView.ViewId <> MyDoc.ActiveView.Id Then
                    Try
                        MyUIDoc.ActiveView = MyDoc.GetElement(MyView.ViewId)
                    Catch ex As Exception
                    End Try
                    ' Stops after the first other view, whether or not activating it succeeded.
                    Exit For
                End If
            Next
        End If
        Dim MyTransaction As New Transaction(MyDoc, "Remove view")
        Try
            MyTransaction.Start()
            Dim collector = New FilteredElementCollector(MyDoc)
            Dim viewFilter = New ElementCategoryFilter(BuiltInCategory.OST_Views)
            Dim viewElements As ICollection(Of Element) = collector.WherePasses(viewFilter).ToElements()
            For Each myView In viewElements
                If TypeOf (myView) Is Autodesk.Revit.DB.View Then
                    Dim TheView = TryCast(myView, Autodesk.Revit.DB.View)
                    If Not TheView.IsTemplate Then
                        ' Every non-template view with this name is deleted, so duplicate names
                        ' all go.
                        If TheView.Name = ViewName Then
                            MyDoc.Delete(TheView.Id)
                        End If
                    End If
                End If
            Next
            MyTransaction.Commit()
        Catch ex As Exception
            ' Any failure, including one during the search, only shows a message box.
            MsgBox("Error removing view.  " & ex.Message, vbOKOnly, "Error Removing View")
        End Try
    End Sub
End Class
