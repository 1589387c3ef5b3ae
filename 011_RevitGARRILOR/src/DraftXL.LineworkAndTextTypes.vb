' Draws a table of cells in a Revit view and prepares what that drawing needs: text note types
' keyed by size, font and style; line-weight subcategories of Lines; and detail lines, arcs and
' circles. Text types and line styles are looked up by name first and created only when absent, so
' repeated runs reuse them. Creating them and drawing curves changes the document, so these calls
' must run inside an open transaction. DrawCellOnView turns border codes into DrawLineOnView
' calls, which pick among the shared GlobalThickLineStyle, GlobalMediumLineStyle and
' GlobalThinLineStyle fields, so those fields must hold styles before any cell is drawn. Two
' helpers keep a tab-separated history text file in step by replacing, adding or removing entries
' keyed by their first four fields.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.IO

Partial Public Class DraftXL
    Inherits System.Windows.Forms.Form

    Private Sub AddOrReplaceLineInTextFile(MyFileName As String, LineToWrite As String)

        'This subroutine replaces the line in the file whose first four fields match LineToWrite, or adds LineToWrite if none matches.

        Dim FileLines As String()
        ' The file is copied into a list so that a matching entry can be replaced in place, or a
        ' new one appended, before the whole file is rewritten.
        Dim FileLinesList As New List(Of String)
        Dim i As Integer, Found As Boolean = False
        Dim TrueFileName As String

        'Check if history file exists.  If it exists, get its contents into FileLines array.
        If File.Exists(MyFileName) Then
            ' ReadAllLines sits outside the Try blocks below, so a failure to read the existing
            ' file is not caught here and reaches the caller.
            FileLines = File.ReadAllLines(MyFileName)
            FileLinesList.AddRange(FileLines)

            Try
                For i = 0 To FileLinesList.Count - 1
                    Try
                        If FileLinesList(i).Trim = "" Then Continue For
                        ' Entries are tab-separated. If an entry or LineToWrite has fewer than
                        ' four fields, the indexing below throws; the inner Catch reports it and
                        ' the loop moves on to the next line.
                        Dim ThisFileLineSplit = FileLinesList(i).Split(vbTab)
                        Dim ThisColumnNameSplit = LineToWrite.Split(vbTab)

                        ' Only the first four fields form the key, and any later fields are the
                        ' payload that gets overwritten. Only the first match is replaced, so a
                        ' duplicate key further down stays as it was.
                        If ThisFileLineSplit(0) = ThisColumnNameSplit(0) And ThisFileLineSplit(1) = ThisColumnNameSplit(1) And ThisFileLineSplit(2) = ThisColumnNameSplit(2) And ThisFileLineSplit(3) = ThisColumnNameSplit(3) Then
                            FileLinesList(i) = LineToWrite
                            Found = True
                            Exit For
                        End If
                    Catch ex As Exception
                        ' This dialog appears once for each bad line, and the loop then continues
                        ' with the rest of the file.
                        TaskDialog.Show("Read Error", "Error reading line " + (i + 1).ToString + " of file: " + MyFileName + " .  This line will be skipped." + vbCrLf + vbCrLf + "Contents of entry with error: " + FileLinesList(i) + vbCrLf + vbCrLf + ex.Message)
                    End Try

                Next
                ' Insert at Count appends, so a new key always lands at the end of the file.
                If Found = False Then FileLinesList.Insert(FileLinesList.Count, LineToWrite)

                'Converting the list of strings to an array of strings
                FileLines = FileLinesList.ToArray

                'Rewrites the History text file for the current project, containing the line FileLines(i)
                Try
                    ' Encoding.Unicode is UTF-16, and the whole file is rewritten each time, so
                    ' every entry is re-encoded on every call.
                    File.WriteAllLines(MyFileName, FileLines, System.Text.Encoding.Unicode)
                Catch ex As Exception
                    Dim MyLocalFilePath As String


                    Try

                        ' When the write fails, the same entry is retried in the local file by
                        ' calling this method recursively. Comparing the two paths keeps the
                        ' method from recursing on the same file forever.
                        MyLocalFilePath = GetLocalDraftXLFilePath()

                        ' If the local path equals MyFileName, nothing is written and no backup
                        ' file is reported.
                        If MyLocalFilePath <> MyFileName Then
                            ' The recursive call reads, updates and writes the local file on its
                            ' own and may show its own messages before the notice below.
                            AddOrReplaceLineInTextFile(MyLocalFilePath, LineToWrite)
                        Else
                            MsgBox("Unable to Write History File for this Project to " + MyFileName + ".  Folder may be read-only.", , "Unable to Write History File")
                            Exit Sub
                        End If

                    Catch ex2 As Exception
                        MsgBox("Unable to Write History File for this Project to " + MyFileName + ".  Folder may be read-only." + vbCrLf + vbCrLf + ex2.Message, , "Unable to Write History File")
                        Exit Sub
                    End Try

                    ' This is reached only when the fallback step did not throw, so the message
                    ' names the backup file now in use.
                    MsgBox("Unable to Write History File for this Project to " + MyFileName + ".  Folder may be read-only." + vbCrLf + vbCrLf + "Making backup history file: " + MyLocalFilePath, , "Unable to Write History File")

                End Try

            Catch ex As Exception
                ' This catches failures outside the per-line handler, such as building the array,
                ' and reports them as a read error.
                MsgBox(ex.Message, , "Read Error")
            End Try

        Else 'If History File does not exist

            ' With no existing file, the history starts with this single entry.
            FileLinesList.Add(LineToWrite)
            FileLines = FileLinesList.ToArray

            'Rewrites the History text file for the current project, containing the line FileLines(i)
            Try
                File.WriteAllLines(MyFileName, FileLines, System.Text.Encoding.Unicode)
            Catch ex As Exception
                Dim MyLocalFilePath As String
                Try

                    ' This is the same fallback as in the branch above: retry in the local file
                    ' unless it is the same path.
                    MyLocalFilePath = GetLocalDraftXLFilePath()

                    If MyLocalFilePath <> MyFileName Then
                        AddOrReplaceLineInTextFile(MyLocalFilePath, LineToWrite)
                    Else
                        MsgBox("Unable to Write History File for this Project to " + MyFileName + ".  Folder may be read-only.", , "Unable to Write History File")
                        Exit Sub
                    End If

                Catch ex2 As Exception
                    MsgBox("Unable to Write History File for this Project to " + MyFileName + ".  Folder may be read-only." + vbCrLf + vbCrLf + ex2.Message, , "Unable to Write History File")
                    Exit Sub
                End Try

                MsgBox("Unable to Write History File for this Project to " + MyFileName + ".  Folder may be read-only." + vbCrLf + vbCrLf + "Making backup history file: " + MyLocalFilePath, , "Unable to Write History File")

            End Try

        End If

    End Sub


    Private Sub RemoveLineInTextFile(MyFileName As String, LineToWrite As String)

        'This subroutine removes a line from the History File for the current project.

        Dim FileLines As String()
        Dim FileLinesList As New List(Of String)
        Dim i As Integer, Found As Boolean = False

        'Check if history file exists.  If it exists, get its contents into FileLines array.
        If File.Exists(MyFileName) Then
            ' As in AddOrReplaceLineInTextFile, a failure to read the file is not caught here.
            FileLines = File.ReadAllLines(MyFileName)
            FileLinesList.AddRange(FileLines)

            Try
                For i = 0 To FileLinesList.Count - 1
                    Try

                        ' Blank lines are skipped. Lines that break the four-field comparison are
                        ' passed over without any message, because the Catch is empty.
                        If FileLinesList(i).Trim = "" Then Continue For
                        Dim ThisFileLineSplit = FileLinesList(i).Split(vbTab)
                        Dim ThisColumnNameSplit = LineToWrite.Split(vbTab)
                        ' This uses the same four-field key as AddOrReplaceLineInTextFile, so any
                        ' line with the same first four fields removes the stored entry whatever
                        ' its payload. If nothing matches, the file is rewritten unchanged.
                        If ThisFileLineSplit(0) = ThisColumnNameSplit(0) And ThisFileLineSplit(1) = ThisColumnNameSplit(1) And ThisFileLineSplit(2) = ThisColumnNameSplit(2) And ThisFileLineSplit(3) = ThisColumnNameSplit(3) Then
                            ' Leaving the loop right after the removal is needed because the For
                            ' bound was fixed at the old count, so continuing would index past the
                            ' end of the shortened list.
                            FileLinesList.Remove(FileLinesList(i))
                            Exit For
                        End If
                    Catch

                    End Try

                Next

                'Converting the list of strings to an array of strings
                FileLines = FileLinesList.ToArray

                'Rewrites the History text file for the current project, containing the line FileLines(i)
                File.WriteAllLines(MyFileName, FileLines, System.Text.Encoding.Unicode)

            Catch ex As Exception
                ' A failure while rewriting the file is reported here, and the file keeps whatever
                ' state the failed write left.
                MsgBox(ex.Message, , "Write Error")
            End Try


        End If

    End Sub

    ''' <summary>
    ''' Text note types are visited in collector order. A type already named Imported_ArialNarrow is
    ''' returned as it is; otherwise the current type is duplicated under that name with an Arial
    ''' Narrow font and a fixed size. A failed duplicate is swallowed and the next type is tried,
    ''' and if none succeeds the function ends without a Return and gives Nothing.
    ''' </summary>
    Private Function GetDefaultTextTypeID(MyDoc As Document) As ElementId

        Dim myCollector As New FilteredElementCollector(MyDoc)
        Dim colltext As ICollection(Of ElementId) = myCollector.OfClass(GetType(TextNoteType)).ToElementIds
        For Each eid As ElementId In colltext
            Dim myTextTypeToDupe As TextNoteType = MyDoc.GetElement(eid)
            If myTextTypeToDupe.Name = "Imported_ArialNarrow" Then
                Return myTextTypeToDupe.Id
            Else
                Try
                    Dim NewTextType As Element = myTextTypeToDupe.Duplicate("Imported_ArialNarrow")
                    Dim MyNewTextType As TextNoteType = TryCast(NewTextType, TextNoteType)
                    If MyNewTextType IsNot Nothing Then
                        MyNewTextType.Parameter(BuiltInParameter.TEXT_FONT).Set("Arial Narrow")
                        MyNewTextType.Parameter(BuiltInParameter.TEXT_SIZE).Set(0.009114583333333334) '3/32"
                        MyNewTextType.Parameter(BuiltInParameter.LEADER_ARROWHEAD).Set(1) 'Arrow Head set to None
                        Return MyNewTextType.Id
                    End If
                Catch

                End Try
            End If
        Next

    End Function


    Private Function GetOrSetTextTypeID(Size As Double, IsBold As String, IsItalic As String, IsUnderline As String, FontName As String, MyDoc As Document) As ElementId

        Dim myCollector As FilteredElementCollector
        Dim MyTextTypeName As String = ""
        Dim UnitsInUse As String = ""

        ' The type name records the size in the units the user chose. In mm it is rounded to two
        ' places, so 3.175 gives "Imported_3.18mm Arial"; otherwise GetFraction turns 0.09375 into
        ' "Imported_3/32" Arial", with an inch mark.
        If InchesVsMmComboBox.Text = "mm" Then
            UnitsInUse = "mm"
            MyTextTypeName = "Imported_" + Math.Round(Size, 2).ToString + UnitsInUse + " " + FontName
        Else
            UnitsInUse = """"
            MyTextTypeName = "Imported_" + GetFraction(Size) + UnitsInUse + " " + FontName
        End If

        ' Style flags arrive as strings and count only when they equal "True". Each one adds a
        ' suffix in the fixed order Bold, Italic, Underline, so a given combination always gives
        ' the same name.
        If IsBold = "True" Then
            MyTextTypeName = MyTextTypeName + "(Bold)"
        End If

        If IsItalic = "True" Then
            MyTextTypeName = MyTextTypeName + "(Italic)"
        End If

        If IsUnderline = "True" Then
            MyTextTypeName = MyTextTypeName + "(Underline)"
        End If

        ' The conversion comes after the name is built, so the name keeps the user's units while
        ' TEXT_SIZE gets feet, Revit's internal length unit. For example, 3.175 mm gives 3.175 /
        ' 25.4 / 12 ≈ 0.0104 ft, and 0.09375 in gives 0.0078125 ft.
        If InchesVsMmComboBox.Text = "mm" Then
            Size = (Size / 25.4) / 12 'Now Size is in feet.
        Else
            Size = Size / 12 'Now Size is in feet.
        End If

        myCollector = New FilteredElementCollector(MyDoc)
        Dim colltext As ICollection(Of ElementId) = myCollector.OfClass(GetType(TextNoteType)).ToElementIds

        For Each eid As ElementId In colltext
            Dim myTextTypeToDupe As TextNoteType = MyDoc.GetElement(eid)
            ' The match ignores case, so a type whose name differs only in letter case is reused
            ' rather than duplicated.
            If myTextTypeToDupe.Name.ToLower = MyTextTypeName.ToLower Then
                Return myTextTypeToDupe.Id
            End If

        Next

        ' This is reached only when no type has the name. The first type in collector order is the
        ' template, and its background, width, tab size, font, size, arrowhead and the three style
        ' flags are all overwritten.
        For Each eid As ElementId In colltext
            Dim myTextTypeToDupe As TextNoteType = MyDoc.GetElement(eid)
            Try
                Dim NewTextType As Element = myTextTypeToDupe.Duplicate(MyTextTypeName)
                Dim MyNewTextType As TextNoteType = TryCast(NewTextType, TextNoteType)
                If MyNewTextType IsNot Nothing Then
                    MyNewTextType.Parameter(BuiltInParameter.TEXT_BACKGROUND).Set(0) 'Text background to Transparent
                    MyNewTextType.Parameter(BuiltInParameter.TEXT_WIDTH_SCALE).Set(1.0)
                    MyNewTextType.Parameter(BuiltInParameter.TEXT_TAB_SIZE).Set(0.00666666666667)
                    MyNewTextType.Parameter(BuiltInParameter.TEXT_FONT).Set(FontName)
                    MyNewTextType.Parameter(BuiltInParameter.TEXT_SIZE).Set(Size)
                    MyNewTextType.Parameter(BuiltInParameter.LEADER_ARROWHEAD).Set(1) 'Arrow Head set to None
                    If IsBold = "True" Then
                        MyNewTextType.Parameter(BuiltInParameter.TEXT_STYLE_BOLD).Set(1)
                    Else
                        MyNewTextType.Parameter(BuiltInParameter.TEXT_STYLE_BOLD).Set(0)
                    End If
                    If IsItalic = "True" Then
                        MyNewTextType.Parameter(BuiltInParameter.TEXT_STYLE_ITALIC).Set(1)
                    Else
                        MyNewTextType.Parameter(BuiltInParameter.TEXT_STYLE_ITALIC).Set(0)
                    End If
                    If IsUnderline = "True" Then
                        MyNewTextType.Parameter(BuiltInParameter.TEXT_STYLE_UNDERLINE).Set(1)
                    Else
                        MyNewTextType.Parameter(BuiltInParameter.TEXT_STYLE_UNDERLINE).Set(0)
                    End If
                    Return MyNewTextType.Id
                End If

            Catch ex As Exception
                Dim test As String = ""
                ' Any failure while duplicating or setting parameters ends the search. The
                ' function then falls through without a Return and gives Nothing instead of
                ' throwing.
                Exit For

            End Try
        Next

    End Function

    ''' <summary>
    ''' Reduces the fractional digits by their greatest common divisor. For 0.125, the digits "125"
    ''' over 1000, with gcd 125, give "1/8". For 1.5, the result is "1 1/2", because a non-zero
    ''' whole part is kept in front of the fraction.
    ''' </summary>
    Public Function GetFraction(d As Double) As String

        Try

            ' Rounding to eight places removes floating noise; for example, 0.1 + 0.2 becomes 0.3.
            ' It also limits the denominator to 10^8, which still fits in an Integer.
            d = Math.Round(d, 8)
            ' A whole number has no "." in its text, so index (1) throws and the Catch returns the
            ' plain number; for example, 2 gives "2".
            Dim strDecimal As String = d.ToString.Split(".")(1)
            ' The denominator is 10 raised to the number of fractional digits, so "09375", with
            ' five digits, gives 100000.
            Dim divisor As Integer = 1 * (10 ^ strDecimal.Length) ' denominator
            Dim numerator As Integer = CInt(strDecimal) ' numerator
            ' This is Euclid's algorithm, and divisor_prev ends up holding the greatest common
            ' divisor. For 9375 and 100000 the remainders run 9375, 6250, 3125, 0, which leaves
            ' 3125, so the result is 9375/3125 over 100000/3125, or 3/32.
            Dim divisor_prev As Integer = numerator, divisor_next As Integer = divisor, temp As Integer = 0
            While divisor_next <> 0
                temp = divisor_next
                divisor_next = divisor_prev Mod divisor_next
                divisor_prev = temp
            End While
            ' This is the whole-number part of the text. It is "0" for values below one, and in
            ' that case no leading number is written.
            Dim sign = d.ToString.Split(".")(0)

            ' In VB, "/" is floating division, but both quotients are whole numbers after dividing
            ' by the common divisor, so they print without decimals.
            Return If(sign = "0", "", sign & " ") & numerator / divisor_prev & "/" & divisor / divisor_prev

        Catch ex As Exception

            ' This fallback covers inputs the parsing above cannot split, such as whole numbers,
            ' and rounds them to three places.
            Return Math.Round(d, 3).ToString

        End Try

    End Function


    Private Sub DrawLineOnView(StartPoint As XYZ, EndPoint As XYZ, LineWeight As String, CurrentView As View, MyDoc As Document)

        Try

            ' Line.CreateBound rejects points closer together than Revit's short-curve tolerance,
            ' and that error lands in the Catch below.
            Dim MyLine As Line = Line.CreateBound(StartPoint, EndPoint)
            Dim Canvas As Autodesk.Revit.Creation.ItemFactoryBase = MyDoc.Create
            Dim MyDetailLine As DetailCurve = Canvas.NewDetailCurve(CurrentView, MyLine)
            Dim LineStyleToUse As GraphicsStyle
            ' Any weight other than "Thick" or "Medium" gets the thin style, including "Normal"
            ' from DrawCellOnView. The three Global style fields must already be set before lines
            ' are drawn.
            If LineWeight = "Thick" Then
                LineStyleToUse = GlobalThickLineStyle
            ElseIf LineWeight = "Medium" Then
                LineStyleToUse = GlobalMediumLineStyle
            Else 'Thin
                LineStyleToUse = GlobalThinLineStyle
            End If
            MyDetailLine.LineStyle = LineStyleToUse

        Catch ex As Exception

            ' A too-small error only sets the shared GotSmallLineError flag, with no dialog, so
            ' many tiny segments do not each interrupt the user. Every other error is shown at
            ' once.
            If ex.Message.Contains("too small") Then

                GotSmallLineError = True

            Else
                TaskDialog.Show("Line Error", ex.Message)
            End If

        End Try

    End Sub


    ''' <summary>
    ''' Like GetOrCreateThickLineStyle but uses its own subcategory, "Imported_ThickestLine", with
    ''' weight 6.
    ''' </summary>
    Private Function GetOrCreateThickestLineStyle(MyDoc As Document) As GraphicsStyle

        ' Subcategories of the Lines category act as line styles. Searching by name first means
        ' this weight-6 style is created only once per document.
        Dim LineCat As Category = MyDoc.Settings.Categories.Item(BuiltInCategory.OST_Lines)

        For Each MyCategory As Category In LineCat.SubCategories
            If MyCategory.Name = "Imported_ThickestLine" Then
                Return MyCategory.GetGraphicsStyle(GraphicsStyleType.Projection)
            End If

        Next

        ' NewSubcategory and SetLineWeight change the document, so this needs an open transaction.
        ' The weight is a Revit pen number for projection lines.
        Dim NewSubCat As Category = MyDoc.Settings.Categories.NewSubcategory(LineCat, "Imported_ThickestLine")
        NewSubCat.SetLineWeight(6, GraphicsStyleType.Projection)
        Return NewSubCat.GetGraphicsStyle(GraphicsStyleType.Projection)


    End Function

    Private Function GetOrCreateThickLineStyle(MyDoc As Document) As GraphicsStyle

        Dim LineCat As Category = MyDoc.Settings.Categories.Item(BuiltInCategory.OST_Lines)

        For Each MyCategory As Category In LineCat.SubCategories
            ' A subcategory whose name matches the import options counts the same as the default
            ' name, and whichever comes first in SubCategories is returned.
            If MyCategory.Name = GlobalXLImportOptions.ThickLineStyle Or MyCategory.Name = "Imported_ThickLine" Then
                Return MyCategory.GetGraphicsStyle(GraphicsStyleType.Projection)
            End If
        Next

        ' The style is created only when neither name exists. Its weight of 4 sits between the
        ' medium weight of 3 and the thickest weight of 6.
        Dim NewSubCat As Category = MyDoc.Settings.Categories.NewSubcategory(LineCat, "Imported_ThickLine")
        NewSubCat.SetLineWeight(4, GraphicsStyleType.Projection)
        Return NewSubCat.GetGraphicsStyle(GraphicsStyleType.Projection)


    End Function

    Private Function GetOrCreateNormalLineStyle(MyDoc As Document) As GraphicsStyle

        Dim LineCat As Category = MyDoc.Settings.Categories.Item(BuiltInCategory.OST_Lines)

        For Each MyCategory As Category In LineCat.SubCategories
            ' This follows the same lookup rule as the thick style, using the medium name from the
            ' options; a new style gets weight 3.
            If MyCategory.Name = GlobalXLImportOptions.MediumLineStyle Or MyCategory.Name = "Imported_MediumLine" Then
                Return MyCategory.GetGraphicsStyle(GraphicsStyleType.Projection)
            End If
        Next

        Dim NewSubCat As Category = MyDoc.Settings.Categories.NewSubcategory(LineCat, "Imported_MediumLine")
        NewSubCat.SetLineWeight(3, GraphicsStyleType.Projection)
        Return NewSubCat.GetGraphicsStyle(GraphicsStyleType.Projection)


    End Function

    Private Function GetOrCreateThinLineStyle(MyDoc As Document) As GraphicsStyle

        Dim LineCat As Category = MyDoc.Settings.Categories.Item(BuiltInCategory.OST_Lines)

        For Each MyCategory As Category In LineCat.SubCategories
            ' This follows the same lookup rule again, with the thin option name; a new style gets
            ' weight 2, the lightest of the four.
            If MyCategory.Name = GlobalXLImportOptions.ThinLineStyle Or MyCategory.Name = "Imported_ThinLine" Then
                Return MyCategory.GetGraphicsStyle(GraphicsStyleType.Projection)
            End If
        Next

        Dim NewSubCat As Category = MyDoc.Settings.Categories.NewSubcategory(LineCat, "Imported_ThinLine")
        NewSubCat.SetLineWeight(2, GraphicsStyleType.Projection)
        Return NewSubCat.GetGraphicsStyle(GraphicsStyleType.Projection)


    End Function

    ''' <summary>
    ''' (X, Y) is the cell's top-left corner and Y decreases downward, so the cell spans X to X +
    ''' Length and Y - Height to Y. For each side, code 1 draws a thin line, 2 medium, 3 thick and 4
    ''' double thin, and any other value draws nothing.
    ''' </summary>
    Private Sub DrawCellOnView(X As Double, Y As Double, Height As Double, Length As Double, TopBorder As Integer, BottomBorder As Integer, LeftBorder As Integer, RightBorder As Integer, CurrentView As View, MyDoc As Document)

        ' Each side is drawn clockwise from the top-left corner: the top left to right, the right
        ' side downward, the bottom right to left and the left side upward.
        If TopBorder = 1 Then 'Thin Line
            ' DrawLineOnView does not check for "Normal", so these lines fall through to the thin
            ' style.
            DrawLineOnView(New XYZ(X, Y, 0), New XYZ(X + Length, Y, 0), "Normal", CurrentView, MyDoc)
        End If

        If RightBorder = 1 Then 'Thin Line
            DrawLineOnView(New XYZ(X + Length, Y, 0), New XYZ(X + Length, Y - Height, 0), "Normal", CurrentView, MyDoc)
        End If

        If BottomBorder = 1 Then 'Thin Line
            DrawLineOnView(New XYZ(X + Length, Y - Height, 0), New XYZ(X, Y - Height, 0), "Normal", CurrentView, MyDoc)
        End If

        If LeftBorder = 1 Then 'Thin Line
            DrawLineOnView(New XYZ(X, Y - Height, 0), New XYZ(X, Y, 0), "Normal", CurrentView, MyDoc)
        End If

        If TopBorder = 2 Then 'Medium Line
            DrawLineOnView(New XYZ(X, Y, 0), New XYZ(X + Length, Y, 0), "Medium", CurrentView, MyDoc)
        End If

        If RightBorder = 2 Then 'Medium Line
            DrawLineOnView(New XYZ(X + Length, Y, 0), New XYZ(X + Length, Y - Height, 0), "Medium", CurrentView, MyDoc)
        End If

        If BottomBorder = 2 Then 'Medium Line
            DrawLineOnView(New XYZ(X + Length, Y - Height, 0), New XYZ(X, Y - Height, 0), "Medium", CurrentView, MyDoc)
        End If

        If LeftBorder = 2 Then 'Medium Line
            DrawLineOnView(New XYZ(X, Y - Height, 0), New XYZ(X, Y, 0), "Medium", CurrentView, MyDoc)
        End If

        If TopBorder = 3 Then
            DrawLineOnView(New XYZ(X, Y, 0), New XYZ(X + Length, Y, 0), "Thick", CurrentView, MyDoc)
        End If

        If RightBorder = 3 Then
            DrawLineOnView(New XYZ(X + Length, Y, 0), New XYZ(X + Length, Y - Height, 0), "Thick", CurrentView, MyDoc)
        End If

        If BottomBorder = 3 Then
            DrawLineOnView(New XYZ(X + Length, Y - Height, 0), New XYZ(X, Y - Height, 0), "Thick", CurrentView, MyDoc)
        End If

        If LeftBorder = 3 Then
            DrawLineOnView(New XYZ(X, Y - Height, 0), New XYZ(X, Y, 0), "Thick", CurrentView, MyDoc)
        End If


        ' This is half the gap of a double line, in feet. The two strokes sit 0.001 on each side
        ' of the edge, so a top edge at Y = 1 gives lines at 1.001 and 0.999.
        Dim border As Double = 0.001

        ' Both strokes of a double border use the thin style, whatever the other sides use.
        If TopBorder = 4 Then 'Double Thin Line

            DrawLineOnView(New XYZ(X, Y + border, 0), New XYZ(X + Length, Y + border, 0), "Normal", CurrentView, MyDoc)
            DrawLineOnView(New XYZ(X, Y - border, 0), New XYZ(X + Length, Y - border, 0), "Normal", CurrentView, MyDoc)

        End If

        If RightBorder = 4 Then

            DrawLineOnView(New XYZ(X + Length + border, Y, 0), New XYZ(X + Length + border, Y - Height, 0), "Normal", CurrentView, MyDoc)
            DrawLineOnView(New XYZ(X + Length - border, Y, 0), New XYZ(X + Length - border, Y - Height, 0), "Normal", CurrentView, MyDoc)

        End If

        If BottomBorder = 4 Then

            DrawLineOnView(New XYZ(X + Length, Y - Height + border, 0), New XYZ(X, Y - Height + border, 0), "Normal", CurrentView, MyDoc)
            DrawLineOnView(New XYZ(X + Length, Y - Height - border, 0), New XYZ(X, Y - Height - border, 0), "Normal", CurrentView, MyDoc)

        End If

        If LeftBorder = 4 Then

            DrawLineOnView(New XYZ(X + border, Y - Height, 0), New XYZ(X + border, Y, 0), "Normal", CurrentView, MyDoc)
            DrawLineOnView(New XYZ(X - border, Y - Height, 0), New XYZ(X - border, Y, 0), "Normal", CurrentView, MyDoc)

        End If


    End Sub


    Private Sub DrawArcOnView(StartPoint As XYZ, EndPoint As XYZ, MidPoint As XYZ, CurrentView As View, MyDoc As Document)

        ' Arc.Create takes the two end points and a third point that must lie on the arc between
        ' them. No line style is assigned, so the curve keeps the document's default.
        Dim MyArc As Arc = Autodesk.Revit.DB.Arc.Create(StartPoint, EndPoint, MidPoint)
        Dim Canvas As Autodesk.Revit.Creation.ItemFactoryBase = MyDoc.Create
        Dim MyDetailLine As DetailCurve = Canvas.NewDetailCurve(CurrentView, MyArc)

    End Sub


    Private Sub DrawCircleOnView(Center As XYZ, Radius As Double, CurrentView As View, MyDoc As Document)

        ' Sweeping from 0 to 2π in the plane of the X and Y axes gives a full circle around
        ' Center, drawn with the default line style.
        Dim MyArc As Arc = Autodesk.Revit.DB.Arc.Create(Center, Radius, 0, (2 * Math.PI), New XYZ(1, 0, 0), New XYZ(0, 1, 0))
        Dim Canvas As Autodesk.Revit.Creation.ItemFactoryBase = MyDoc.Create
        Dim MyDetailLine As DetailCurve = Canvas.NewDetailCurve(CurrentView, MyArc)

    End Sub


End Class
