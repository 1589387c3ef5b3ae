' Turns a tab-separated file of drawing commands into Revit drafting: text notes, cell rectangles
' with optional solid shading, and lines, all placed in a view. It also reads a tab-separated
' project log into records. GetDrawingCommandsFromTxt parses the command file into DrawingCommand
' values. CreateDraftingViewFromDrawingCommands consumes them in two passes: every MText command
' first, then Rectangle and Line commands in list order. Coordinates arrive in inches and are
' divided by 12 to give Revit's internal feet. Drafting shares form state with the rest of the
' class: ProgressBar1 and ProgressLabel for progress, HasCancelled for stopping, GotSmallLineError
' for undersized geometry, and GlobalXLImportOptions for the scale, shading and color switches.
Imports System.Diagnostics
Imports Excel = Microsoft.Office.Interop.Excel
Imports XL = Microsoft.Office.Interop.Excel
Imports VB = Microsoft.VisualBasic
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB


Partial Public Class DraftXL
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the main window handle of the first running process whose main window title contains
    ''' Title, using an ordinal, case-sensitive match. Processes are visited in the order
    ''' Process.GetProcesses gives them, and IntPtr.Zero comes back when none matches.
    ''' </summary>
    Public Function FindWindowByTitle(Title As String) As IntPtr
        For Each p As Process In Process.GetProcesses()
            If p.MainWindowTitle.Contains(Title) Then
                Return p.MainWindowHandle
            End If
        Next

        Return IntPtr.Zero
    End Function

    ''' <summary>
    ''' Drafts the commands into CurrentView in two passes, so all text is placed before any cell or
    ''' line; within each pass commands keep list order. Nothing is drawn when CurrentView is
    ''' Nothing. The method creates and modifies elements but starts no transaction, so the caller
    ''' must already have one open on MyDoc. A failure in one command is reported and only that
    ''' command is skipped, so a bad row does not stop the rest.
    ''' </summary>
    Private Sub CreateDraftingViewFromDrawingCommands(MyDrawingCommandsList As List(Of DrawingCommand), CurrentView As View, MyDoc As Document, MyUIDoc As UIDocument)

        ' Reset for each run. The Rectangle pass sets it when Revit rejects geometry as too small,
        ' so the caller can report that once instead of showing one dialog per cell.
        GotSmallLineError = False

        '=================================================================================================================================================================================================================

        If Not CurrentView Is Nothing Then

            Dim ViewScaleFactor As Double
            ' If reading the options throws, the view falls back to scale 1.
            Try
                ViewScaleFactor = GlobalXLImportOptions.ViewScaleFactor
            Catch ex As Exception
                ViewScaleFactor = 1.0
            End Try

            ' CInt rounds to the nearest integer, with ties going to even: 48.0 gives a scale of
            ' 48 and 2.5 gives 2.
            CurrentView.Scale = CInt(ViewScaleFactor)


            '------------------------------------------------------------------------------------------------------------------------------------
            ProgressBar1.Maximum = MyDrawingCommandsList.Count
            ' The bar's maximum counts every command, but only MText, Rectangle and Line commands
            ' advance it, so other types leave it short of full.
            ProgressLabel.Text = "Drafting in Revit view..." & CurrentView.Name
            ' Repaints the form so the label shows before the long drafting loops start.
            Me.Refresh()

            '------------------------------------------------------------------------------------------------------------------------------------
            Dim ShadingFillRegionType As FilledRegionType = Nothing
            ' The shading type is resolved only when shading is on. When shading is off it stays
            ' Nothing, and the Rectangle pass never touches it because it tests the same flag.
            If GlobalXLImportOptions.UseExcelShading Then

                '-----------------------------------------------------------------------------------------------.
                'Check if we already have a Fill Region Solid Black Line type for CAD Import ...
                Dim MyFilledRegionTypesFiltCol As FilteredElementCollector = New FilteredElementCollector(MyDoc).OfClass(GetType(FilledRegionType))
                Dim AllFilledRegionTypes As ICollection(Of Element) = MyFilledRegionTypesFiltCol.ToElements
                ' The first type whose name contains "RF_Solid" wins, so a type created on an
                ' earlier run is reused instead of being duplicated again.
                For Each LS As FilledRegionType In AllFilledRegionTypes
                    If LS.Name.Contains("RF_Solid") Then
                        ShadingFillRegionType = LS
                        Exit For
                    End If
                Next

                '------------------------------------------------------------------------------------------------------------------------------------
                'IF Not .... then create it !
                If ShadingFillRegionType Is Nothing Then

                    Dim TempFilledRegionType As FilledRegionType = Nothing
                    ' The loop leaves TempFilledRegionType at the first type whose name contains
                    ' "Solid", or at the last type in the collection when none does. That type
                    ' serves only as the template copied below.
                    For Each LS As FilledRegionType In AllFilledRegionTypes
                        TempFilledRegionType = LS
                        If LS.Name.Contains("Solid") Then
                            Exit For
                        End If
                    Next

                    ' The copy is named "RF_Solid" so the lookup above finds it on the next run.
                    ShadingFillRegionType = TempFilledRegionType.Duplicate("RF_Solid")

                    ' Picks the first fill pattern element whose pattern is a solid fill. When the
                    ' document has none, the duplicated type keeps its template's patterns.
                    Dim PatternElement As Element = New FilteredElementCollector(MyDoc).OfClass(GetType(FillPatternElement)).Cast(Of FillPatternElement)().FirstOrDefault(Function(f) f.GetFillPattern().IsSolidFill)
                    If Not PatternElement Is Nothing Then
                        Dim FillPattern As FillPatternElement = TryCast(PatternElement, FillPatternElement)
                        If Not FillPattern Is Nothing Then
                            ' Two built-in parameters, given by their numeric enum values, are
                            ' each set to the solid pattern's id; a parameter the type does not
                            ' expose is simply skipped.
                            Dim MyParameter As Parameter = ShadingFillRegionType.Parameter(CType(-1002115, BuiltInParameter))
                            If Not MyParameter Is Nothing Then
                                MyParameter.Set(FillPattern.Id)
                            End If
                            MyParameter = ShadingFillRegionType.Parameter(CType(-1002114, BuiltInParameter))
                            If Not MyParameter Is Nothing Then
                                MyParameter.Set(FillPattern.Id)
                            End If
                        End If
                    End If
                End If
            End If

            '=================================================================================================================================================================================================================

            ProgressBar1.Value = 0
            '------------------------------------------------------------------------------------------------------------------------------------
            'First do the Text from the tss file ...
            For Each TheCommand As DrawingCommand In MyDrawingCommandsList
                ' First pass: only MText commands are handled here, and every other type is left
                ' for the second pass. For example, with 30 MText among 100 commands the bar
                ' reaches 30 here and the second pass continues from there.
                If TheCommand.TypeName = "MText" Then

                    ProgressBar1.Value += 1
                    ' Repainting and pumping messages only on every 10th text keeps the UI
                    ' responsive, letting a Cancel click set HasCancelled, without slowing down
                    ' every note.
                    If ProgressBar1.Value Mod 10 = 0 Then
                        ProgressBar1.Refresh()
                        Application.DoEvents()
                    End If

                    ' Cancelling ends only this pass. The second pass still runs and checks the
                    ' flag again for each Rectangle.
                    If HasCancelled = True Then
                        MsgBox("User Cancelled.", , "User Cancelled")
                        Exit For
                    End If

                    Try

                        ' Fields by position: 1-2 anchor, 3 font size, 4 box height, 5
                        ' justification code, 6 box width, 7 text, 8 font name, 9-11 underline,
                        ' bold and italic flags as strings, 12 oblique, 13 vertical offset, 14-15
                        ' scale factors, 16 foreground color. Only the anchor and box height are
                        ' divided by 12; font size and box width pass through as read. For
                        ' example, Input1 "120" gives X = 10.
                        Dim CellX As Double = CDbl(TheCommand.Input1) / 12
                        Dim CellY As Double = CDbl(TheCommand.Input2) / 12
                        Dim CellFontSize As Double = CDbl(TheCommand.Input3)
                        Dim CellTextBoxHeight As Double = CDbl(TheCommand.Input4) / 12
                        Dim CellJustification As Integer = CInt(TheCommand.Input5)
                        Dim CellTextBoxWidth As Double = CDbl(TheCommand.Input6)
                        Dim CellText As String = TheCommand.Input7
                        Dim CellFont As String = TheCommand.Input8
                        Dim CellUnderline As String = TheCommand.Input9
                        Dim CellBold As String = TheCommand.Input10
                        Dim CellItalic As String = TheCommand.Input11
                        Dim CellOblique As Double = CDbl(TheCommand.Input12)
                        Dim TextVerticalOffset As Double = CDbl(TheCommand.Input13)
                        Dim XScaleFactor As Double = CDbl(TheCommand.Input14)
                        Dim YScaleFactor As Double = CDbl(TheCommand.Input15)
                        Dim CellForegroundColor As String = TheCommand.Input16

                        ' The font size, font name and style strings resolve to a text type id,
                        ' which is passed on to DrawTextOnView together with the placement values.
                        Dim MyTextTypeElemID As ElementId = GetOrSetTextTypeID(CellFontSize, CellFont, CellUnderline, CellBold, CellItalic, MyDoc)
                        Dim NewTextBox As TextNote = DrawTextOnView(
                            New XYZ(CellX, CellY, 0), CellTextBoxHeight, CellJustification, CellTextBoxWidth, CellText,
                            CurrentView, MyDoc, MyTextTypeElemID, CellOblique, TextVerticalOffset, XScaleFactor, YScaleFactor)

                        ' When DrawTextOnView returns Nothing, no override is applied to the text.
                        If Not NewTextBox Is Nothing Then
                            '--------------------------------------------------------------------------------------------------------------------
                            'Creating new Graphic Settings (also known as "View Filters") to change the color of the text in the current view ...
                            Dim MyOverrideSettings As New OverrideGraphicSettings()
                            If GlobalXLImportOptions.UseExcelColors = True Then
                                Try

                                    ' A non-numeric color string, or one outside the Integer
                                    ' range, throws here; the catch then leaves the settings
                                    ' without any color.
                                    Dim FontColor As Long = CInt(CellForegroundColor)

                                    Dim R_ As Long = &HFF
                                    Dim G_ As Long = &HFF00
                                    Dim B_ As Long = &HFF0000
                                    Dim _256 = 256&
                                    Dim _65536 = 65536
                                    ' The color is packed with red in the low byte, green in the
                                    ' next and blue in the third; masking and integer division
                                    ' pull each one out. For example, 1234567 (&H12D687) gives R =
                                    ' 135, G = 214, B = 18, and 65280 gives pure green.
                                    Dim R As String = FontColor And R_
                                    Dim G As String = (FontColor And G_) \ _256
                                    Dim B As String = (FontColor And B_) \ _65536
                                    Dim FontMyColor As Autodesk.Revit.DB.Color = New Autodesk.Revit.DB.Color(Byte.Parse(R), Byte.Parse(G), Byte.Parse(B))
                                    ' The projection line color is what recolors the text note.
                                    MyOverrideSettings.SetProjectionLineColor(FontMyColor)

                                Catch ex As Exception
                                    Dim Dummy As String = ""
                                End Try
                            End If
                            ' Overrides are applied in the document's active view. They use
                            ' default settings, with no color, when colors are off or the value
                            ' failed to parse.
                            MyDoc.ActiveView.SetElementOverrides(NewTextBox.Id, MyOverrideSettings)
                            '--------------------------------------------------------------------------------------------------------------------

                        End If

                    Catch ex As Exception
                        ' Any failure for one text, such as a non-numeric field, shows its message
                        ' and moves on to the next command.
                        TaskDialog.Show("Text Error", ex.Message)
                    End Try
                End If
            Next

            '========================================================================================================================

            'Retrieve first "Invisible Lines" Element Id in document.
            ' This is a little technicality that is necessary to help draft lines faster in Revit.
            ' Evidently, whenever Revit encounters the first Line Style ID (from a series of newly created lines), then
            ' it is drafted slow. However, if you specify a Line Style ID of the same "Invisible Lines" Style, then
            ' Revit will draft whatever comes afterwards, fast.
            Dim TimeElementsFiltCol As FilteredElementCollector = New FilteredElementCollector(MyDoc)
            ' Collects non-type graphics styles. The query below takes the id of the first one
            ' named "<Invisible lines>", or Nothing when there is none.
            Dim AllExtGraphicStyles As IEnumerable(Of GraphicsStyle) = TimeElementsFiltCol.WhereElementIsNotElementType().OfType(Of GraphicsStyle)()
            Dim FoundElementId As ElementId = (From e As Element In AllExtGraphicStyles
                                               Where e.Name = "<Invisible lines>"
            Select e.Id).FirstOrDefault()

            '------------------------------------------------------------------------------------------------------------------------------------
            'Then do the Rectangles (cells), lines, and shaded areas (cells) from the csv file
            For Each TheCommand As DrawingCommand In MyDrawingCommandsList
                ' Second pass: Rectangle and Line commands are drafted interleaved in list order.
                ' MText commands fall through here because the first pass already drew them.
                If TheCommand.TypeName = "Rectangle" Then

                    ProgressBar1.Value += 1
                    ' Every 20th command, the bar repaints and pending UI messages are processed.
                    If ProgressBar1.Value Mod 20 = 0 Then
                        ProgressBar1.Refresh()
                        Application.DoEvents()
                    End If

                    If HasCancelled = True Then
                        MsgBox("User Cancelled.", , "User Cancelled")
                        Exit For
                    End If

                    Try

                        ' Field layout: 1-2 top-left corner, 3 width, 4 height, 5 fill color, 7
                        ' border weight, 8-10 top, right and bottom border codes, 11 shading flag.
                        ' Input6 is not read for rectangles.
                        Dim CellX As Double = CDbl(TheCommand.Input1) / 12
                        Dim CellY As Double = CDbl(TheCommand.Input2) / 12
                        ' Width and height are converted from inches to feet like the position,
                        ' e.g. 165 becomes 13.75 ft; the DXF writer reads them in the same order.
                        Dim CellHeight As Double = CDbl(TheCommand.Input4) / 12
                        Dim CellWidth As Double = CDbl(TheCommand.Input3) / 12
                        Dim CellForegroundColor As String = TheCommand.Input5

                        Dim CellBorderLineWeight As Integer = CInt(TheCommand.Input7)
                        Dim CellBorderTopCode As Integer = CInt(TheCommand.Input8)
                        Dim CellBorderRightCode As Integer = CInt(TheCommand.Input9)
                        Dim CellBorderBottomCode As Integer = CInt(TheCommand.Input10)
                        ' Borders come from DrawCellOnView using the weight and the three side
                        ' codes; no left-side code is passed.
                        DrawCellOnView(CellX, CellY, CellHeight, CellWidth, CellBorderLineWeight, CellBorderTopCode, CellBorderRightCode, CellBorderBottomCode, CurrentView, MyDoc)

                        'Now color it in, if necessary ..................................................................................
                        If GlobalXLImportOptions.UseExcelShading = True Then
                            ' Shading needs both the global option and field 11 equal to the
                            ' string "True".
                            If TheCommand.Input11 = "True" Then
                                'This block of code draws in AND colors in each rectangle cell in Revit!
                                Dim CurveLoops As New List(Of CurveLoop)()
                                ' Five points, the last equal to the first, so joining each point
                                ' to the next closes the loop. The rectangle extends down from
                                ' CellY, which is the top edge. For example, inputs 120, 120,
                                ' 2280, 165 give corners (10,10), (200,10), (200,-3.75),
                                ' (10,-3.75).
                                Dim MyXYZArray(4) As XYZ
                                MyXYZArray(0) = New XYZ(CellX, CellY, 0)
                                MyXYZArray(1) = New XYZ(CellX + CellWidth, CellY, 0)
                                MyXYZArray(2) = New XYZ(CellX + CellWidth, CellY - CellHeight, 0)
                                MyXYZArray(3) = New XYZ(CellX, CellY - CellHeight, 0)
                                MyXYZArray(4) = New XYZ(CellX, CellY, 0)

                                Dim MyLoop As CurveLoop = New CurveLoop()
                                ' Four bound lines from corner i to corner i+1 are appended in
                                ' order, so the CurveLoop gets a contiguous closed boundary. A
                                ' zero width or height gives a degenerate line that Revit rejects,
                                ' which lands in the catch below.
                                For CurCurve As Integer = 0 To 3
                                    Dim myLine As Line
                                    myLine = Line.CreateBound(MyXYZArray(CurCurve), MyXYZArray(CurCurve + 1))
                                    MyLoop.Append(myLine)
                                Next
                                CurveLoops.Add(MyLoop)

                                ' The region is created in the document's active view, identified
                                ' by this id, rather than through CurrentView.
                                Dim CurrentViewElementId As ElementId = MyDoc.ActiveView.Id

                                'Create a new Filled Region (i.e. shading)
                                Dim MyFilledRegion As FilledRegion = FilledRegion.Create(MyDoc, ShadingFillRegionType.Id, CurrentViewElementId, CurveLoops)
                                ' When the invisible lines style exists, the region's boundary
                                ' uses it, so only the fill shows and the visible border comes
                                ' from DrawCellOnView.
                                If Not FoundElementId Is Nothing Then
                                    MyFilledRegion.SetLineStyleId(FoundElementId)
                                End If


                                'Create a new Graphic Settings (also known as View Filters) to change the color of the rectangle cells in the current view ...
                                Dim MyOverrideSettings As New OverrideGraphicSettings()
                                If GlobalXLImportOptions.UseExcelColors = True Then
                                    Try
                                        ' Same byte packing as the text colors. A parse failure
                                        ' leaves the fill without a color override.
                                        Dim FillColor As Long = CInt(CellForegroundColor)

                                        Dim R_ As Long = &HFF
                                        Dim G_ As Long = &HFF00
                                        Dim B_ As Long = &HFF0000
                                        Dim _256 = 256&
                                        Dim _65536 = 65536
                                        Dim R As String = FillColor And R_
                                        Dim G As String = (FillColor And G_) \ _256
                                        Dim B As String = (FillColor And B_) \ _65536
                                        Dim FillMyColor = New Autodesk.Revit.DB.Color(Byte.Parse(R), Byte.Parse(G), Byte.Parse(B))

                                        ' The foreground pattern color tints the solid fill.
                                        MyOverrideSettings.SetSurfaceForegroundPatternColor(FillMyColor)

                                    Catch ex As Exception
                                        Dim Dummy As String = ""
                                    End Try
                                Else
                                    ' Without Excel colors, the fill is shown halftone instead.
                                    MyOverrideSettings.SetHalftone(True)
                                End If
                                MyDoc.ActiveView.SetElementOverrides(MyFilledRegion.Id, MyOverrideSettings)

                                ' Sending the region to the back keeps it behind the border lines
                                ' and text already drafted in that view.
                                DetailElementOrderUtils.SendToBack(MyDoc, MyDoc.ActiveView, MyFilledRegion.Id)

                            End If


                        End If

                    Catch ex As Exception
                        ' Errors whose message contains "too small" only set the flag, so many
                        ' tiny cells do not each raise a dialog. Any other error shows a dialog
                        ' and the cell is skipped.
                        If ex.Message.Contains("too small") Then
                            GotSmallLineError = True
                        Else
                            TaskDialog.Show("Cell Error", ex.Message)
                        End If
                    End Try

                ElseIf TheCommand.TypeName = "Line" Then

                    ' Line commands advance the bar in the same steps as rectangles but do not
                    ' test HasCancelled.
                    ProgressBar1.Value += 1
                    If ProgressBar1.Value Mod 20 = 0 Then
                        ProgressBar1.Refresh()
                        Application.DoEvents()
                    End If

                    ' A non-numeric field in a Line command is reported and that one line is
                    ' skipped.
                    Try
                    ' Fields 1-2 are the start and 3-4 the end, both in inches; field 7 is the
                    ' line type code. Fields 5 and 6 are not read for lines.
                    Dim LineFromX As Double = CDbl(TheCommand.Input1) / 12
                    Dim LineFromY As Double = CDbl(TheCommand.Input2) / 12
                    Dim LineToX As Double = CDbl(TheCommand.Input3) / 12
                    Dim LineToY As Double = CDbl(TheCommand.Input4) / 12
                    Dim LineType As Integer = CInt(TheCommand.Input7)


                    '2 is medium
                    '3 is thick
                    '4 is dotted

                    If LineType = 1 Then
                        ' Code 1 draws with the "Normal" style name. Codes outside 1 to 4 draw
                        ' nothing and raise no error.
                        DrawLineOnView(New XYZ(LineFromX, LineFromY, 0), New XYZ(LineToX, LineToY, 0), "Normal", CurrentView, MyDoc)
                    ElseIf LineType = 2 Then
                        DrawLineOnView(New XYZ(LineFromX, LineFromY, 0), New XYZ(LineToX, LineToY, 0), "Medium", CurrentView, MyDoc)
                    ElseIf LineType = 3 Then
                        DrawLineOnView(New XYZ(LineFromX, LineFromY, 0), New XYZ(LineToX, LineToY, 0), "Thick", CurrentView, MyDoc)
                    ElseIf LineType = 4 Then

                        'This is a dotted line, drawn as a pair of offset normal lines
                        Dim Padding As Double = 0.001

                        ' Lines that are not vertical get two copies shifted ±0.001 in Y; vertical
                        ' lines get them shifted in X. For example, (0,0)-(10,0) becomes lines at
                        ' y = 0.001 and y = -0.001.
                        If LineFromX <> LineToX Then
                            DrawLineOnView(New XYZ(LineFromX, LineFromY + Padding, 0), New XYZ(LineToX, LineToY + Padding, 0), "Normal", CurrentView, MyDoc)
                            DrawLineOnView(New XYZ(LineFromX, LineFromY - Padding, 0), New XYZ(LineToX, LineToY - Padding, 0), "Normal", CurrentView, MyDoc)
                        Else
                            DrawLineOnView(New XYZ(LineFromX + Padding, LineFromY, 0), New XYZ(LineToX + Padding, LineToY, 0), "Normal", CurrentView, MyDoc)
                            DrawLineOnView(New XYZ(LineFromX - Padding, LineFromY, 0), New XYZ(LineToX - Padding, LineToY, 0), "Normal", CurrentView, MyDoc)

                        End If

                    End If

                    Catch ex As Exception
                        TaskDialog.Show("Line Error", ex.Message)
                    End Try

                End If
            Next
        End If

    End Sub

    '=======================================================================================================================================================================
    '=======================================================================================================================================================================
    '=======================================================================================================================================================================

    Private Function GetDrawingCommandsFromTxt(MyFileName As String) As List(Of DrawingCommand)

        '-------------------------------------------------------------------------------------------------
        Dim ListOfDrawingCommands As New List(Of DrawingCommand)

        '-------------------------------------------------------------------------------------------------
        If Not System.IO.File.Exists(MyFileName) Then
            ' Returns Nothing after a dialog when the file is missing, so callers must check for
            ' Nothing. Otherwise the result is a list, possibly empty or partial.
            TaskDialog.Show("Missing File", "Unable to find file: " & MyFileName)
            Return Nothing
        End If

        '-------------------------------------------------------------------------------------------------
        Dim TrainingLines As New List(Of String)
        ' The whole file is read into memory at once. Each element is one line, without its line
        ' break.
        Dim Lines() = System.IO.File.ReadAllLines(MyFileName)
        TrainingLines.AddRange(Lines)

        '-------------------------------------------------------------------------------------------------
        Dim lineNo As Integer

        Try
            ' lineNo serves both as the list index and, plus one, as the 1-based line number shown
            ' in error dialogs.
            For lineNo = 0 To TrainingLines.Count - 1
                Try

                    '-----------------------------------------------------------------------------------
                    'Trap for End of file issues - csv files sometimes include some blank lines at end of file
                    If TrainingLines(lineNo).Trim = "" Then
                        ' Lines holding only whitespace are skipped too, because of the Trim.
                        Continue For
                    End If

                    '-----------------------------------------------------------------------------------
                    'Separate each line of the file into tab-separated fields
                    Dim ThreeFields() As String = TrainingLines(lineNo).Split(VB.vbTab)

                    Dim MyDrawingCommand As DrawingCommand


                    't	Rectangle	120	120	2280	165	960		1324.141602	1323.045288	301.5455933	0.284054995								Total CFM

                    '-----------------------------------------------------------------------------------
                    MyDrawingCommand.TypeName = ThreeFields(0)
                    ' A line with fewer than 16 tab-separated fields throws IndexOutOfRange here
                    ' and is reported and skipped; a seventeenth field is read when present and
                    ' fields after it are ignored.
                    MyDrawingCommand.Input1 = ThreeFields(1)
                    MyDrawingCommand.Input2 = ThreeFields(2)
                    MyDrawingCommand.Input3 = ThreeFields(3)
                    MyDrawingCommand.Input4 = ThreeFields(4)
                    MyDrawingCommand.Input5 = ThreeFields(5)
                    MyDrawingCommand.Input6 = ThreeFields(6)
                    MyDrawingCommand.Input7 = ThreeFields(7)
                    MyDrawingCommand.Input8 = ThreeFields(8)
                    MyDrawingCommand.Input9 = ThreeFields(9)
                    MyDrawingCommand.Input10 = ThreeFields(10)
                    MyDrawingCommand.Input11 = ThreeFields(11)
                    MyDrawingCommand.Input12 = ThreeFields(12)
                    MyDrawingCommand.Input13 = ThreeFields(13)
                    MyDrawingCommand.Input14 = ThreeFields(14)
                    MyDrawingCommand.Input15 = ThreeFields(15)
                    If ThreeFields.Length > 16 Then MyDrawingCommand.Input16 = ThreeFields(16)
                    ' Commands keep file order, which sets the drafting order within each pass.
                    ListOfDrawingCommands.Add(MyDrawingCommand)

                Catch ex As Exception
                    ' The 1-based line number and raw text make the bad row easy to find. That
                    ' line is dropped and parsing goes on with the next one.
                    TaskDialog.Show("Read Error", "Error reading line " & CStr(lineNo + 1) & " of file: " & MyFileName & " .  This line will be skipped." & vbCrLf & vbCrLf & "Contents of entry with error: " & TrainingLines(lineNo) & vbCrLf & vbCrLf & ex.Message)
                End Try
            Next
        Catch ex As Exception
            ' An error outside the per-line handler ends parsing, and the commands read so far are
            ' still returned.
            MsgBox(ex.Message, , "Read Error")
        End Try
        Return ListOfDrawingCommands
    End Function

    '=======================================================================================================================================================================
    '=======================================================================================================================================================================
    '=======================================================================================================================================================================

    Private Function GetDraftXLProjectFilesFromTxt(MyFileName As String) As List(Of DraftXLProjectFile)

        '-------------------------------------------------------------------------------------------------
        Dim ListOfDraftXLProjectFiles As New List(Of DraftXLProjectFile)

        '-------------------------------------------------------------------------------------------------
        'Get the log text file into a training structure (each line is separated by a tab)
        If Not System.IO.File.Exists(MyFileName) Then
            ' A missing file returns Nothing without a dialog, unlike the command reader.
            Return Nothing
        End If

        '-------------------------------------------------------------------------------------------------
        Dim TrainingLines As New List(Of String)
        Dim Lines() = System.IO.File.ReadAllLines(MyFileName)
        TrainingLines.AddRange(Lines)

        '-------------------------------------------------------------------------------------------------
        Dim lineNo As Integer

        Try
            For lineNo = 0 To TrainingLines.Count - 1
                Try

                    '-----------------------------------------------------------------------------------
                    'Trap for End of file issues - csv files sometimes include some blank lines at end of file
                    If TrainingLines(lineNo).Trim = "" Then
                        Continue For
                    End If

                    '-----------------------------------------------------------------------------------
                    'Separate each line of the file into tab-separated fields
                    Dim ThreeFields() As String = TrainingLines(lineNo).Split(VB.vbTab)

                    ' Each line becomes one record. Fields 0-3 (source, range, view, CAD file) are
                    ' required, so a line with fewer than four fields is reported and skipped.
                    Dim MyDraftXLProjectFile As DraftXLProjectFile


                    '-----------------------------------------------------------------------------------
                    MyDraftXLProjectFile.Source = ThreeFields(0)
                    ' The path is rewritten by
                    ' FileRoutines.ConvertNetworkProjectPathToGarnetraDFSPath only when the user's
                    ' upper-cased domain name equals "EXAMPLE" and the lower-cased source contains
                    ' "data1".
                    If System.Environment.UserDomainName.ToUpper = "EXAMPLE" Then
                        If MyDraftXLProjectFile.Source.ToLower.Contains("data1") = True Then
                            MyDraftXLProjectFile.Source = FileRoutines.ConvertNetworkProjectPathToGarnetraDFSPath(MyDraftXLProjectFile.Source)
                        End If
                    End If

                    MyDraftXLProjectFile.Range = ThreeFields(1)
                    MyDraftXLProjectFile.RevitView = ThreeFields(2)
                    MyDraftXLProjectFile.CADFile = ThreeFields(3)
                    Try
                        ' Fields 4-17 are optional: a missing index throws and that field falls
                        ' back to an empty string. For example, a line with 6 fields sets
                        ' DateUpdated and FontBaseSize and leaves the other twelve empty.
                        MyDraftXLProjectFile.DateUpdated = ThreeFields(4)
                    Catch ex As Exception
                        MyDraftXLProjectFile.DateUpdated = ""
                    End Try
                    Try
                        MyDraftXLProjectFile.FontBaseSize = ThreeFields(5)
                    Catch ex As Exception
                        MyDraftXLProjectFile.FontBaseSize = ""
                    End Try
                    Try
                        MyDraftXLProjectFile.FontNumerator = ThreeFields(6)
                    Catch ex As Exception
                        MyDraftXLProjectFile.FontNumerator = ""
                    End Try
                    Try
                        MyDraftXLProjectFile.FontDenominator = ThreeFields(7)
                    Catch ex As Exception
                        MyDraftXLProjectFile.FontDenominator = ""
                    End Try
                    Try
                        MyDraftXLProjectFile.FontUnits = ThreeFields(8)
                    Catch ex As Exception
                        MyDraftXLProjectFile.FontUnits = ""
                    End Try
                    Try
                        MyDraftXLProjectFile.CellWidthScale = ThreeFields(9)
                    Catch ex As Exception
                        MyDraftXLProjectFile.CellWidthScale = ""
                    End Try
                    Try
                        MyDraftXLProjectFile.CellHeightScale = ThreeFields(10)
                    Catch ex As Exception
                        MyDraftXLProjectFile.CellHeightScale = ""
                    End Try
                    Try
                        MyDraftXLProjectFile.TextboxWidthScale = ThreeFields(11)
                    Catch ex As Exception
                        MyDraftXLProjectFile.TextboxWidthScale = ""
                    End Try
                    Try
                        MyDraftXLProjectFile.ViewFactorScale = ThreeFields(12)
                    Catch ex As Exception
                        MyDraftXLProjectFile.ViewFactorScale = ""
                    End Try
                    Try
                        MyDraftXLProjectFile.LineStyleThin = ThreeFields(13)
                    Catch ex As Exception
                        MyDraftXLProjectFile.LineStyleThin = ""
                    End Try
                    Try
                        MyDraftXLProjectFile.LineStyleMedium = ThreeFields(14)
                    Catch ex As Exception
                        MyDraftXLProjectFile.LineStyleMedium = ""
                    End Try
                    Try
                        MyDraftXLProjectFile.LineStyleThick = ThreeFields(15)
                    Catch ex As Exception
                        MyDraftXLProjectFile.LineStyleThick = ""
                    End Try
                    Try
                        MyDraftXLProjectFile.UseShading = ThreeFields(16)
                    Catch ex As Exception
                        MyDraftXLProjectFile.UseShading = ""
                    End Try
                    Try
                        MyDraftXLProjectFile.UseColors = ThreeFields(17)
                    Catch ex As Exception
                        MyDraftXLProjectFile.UseColors = ""
                    End Try

                    '-----------------------------------------------------------------------------------
                    'Add each line (DraftXL Project File) to the list of the File Log
                    ListOfDraftXLProjectFiles.Add(MyDraftXLProjectFile)


                Catch ex As Exception
                    ' Same reporting as the command reader: the 1-based line number and raw text
                    ' are shown, and that line is dropped.
                    TaskDialog.Show("Read Error", "Error reading line " & CStr(lineNo + 1) & " of file: " & MyFileName & " .  This line will be skipped." & vbCrLf & vbCrLf & "Contents of entry with error: " & TrainingLines(lineNo) & vbCrLf & vbCrLf & ex.Message)
                End Try
            Next
        Catch ex As Exception
            MsgBox(ex.Message, , "Read Error")
        End Try

        ' Records come back in file order, and may be partial if an error outside the per-line
        ' handler stopped the loop.
        Return ListOfDraftXLProjectFiles

    End Function

    '=======================================================================================================================================================================

End Class
