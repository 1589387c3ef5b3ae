' Stand-in for Microsoft.Office.Interop.Excel, Excel's automation library (Excel can't run here).
' It holds the members that the program calls, written from those calls, and works on real .xlsx files
' through ClosedXML: Workbooks.Open reads the file into memory (the file is not kept open), Save and
' SaveAs write it back. Colours are Excel's numbers (red + green*256 + blue*65536), Width/Height/Left/Top
' are in points (a column of width w is Int(7w + 5) pixels of 0.75 points, as for the default font), ColumnWidth is the file's own width unit.
' Application carries ProgId "Excel.Application".
Imports System.IO
Imports System.Runtime.InteropServices
Imports ClosedXML.Excel

Namespace Microsoft.Office.Interop.Excel

    Public Enum XlWindowState
        xlMaximized = -4137
        xlMinimized = -4140
        xlNormal = -4143
    End Enum

    Public Enum XlDVType
        xlValidateInputOnly = 0
        xlValidateWholeNumber = 1
        xlValidateDecimal = 2
        xlValidateList = 3
    End Enum

    Public Enum XlDVAlertStyle
        xlValidAlertStop = 1
        xlValidAlertWarning = 2
        xlValidAlertInformation = 3
    End Enum

    Public Enum XlFormatConditionOperator
        xlBetween = 1
    End Enum

    Public Enum XlBordersIndex
        xlDiagonalDown = 5
        xlDiagonalUp = 6
        xlEdgeLeft = 7
        xlEdgeTop = 8
        xlEdgeBottom = 9
        xlEdgeRight = 10
        xlInsideVertical = 11
        xlInsideHorizontal = 12
    End Enum

    Public Enum XlLineStyle
        xlContinuous = 1
        xlDashDot = 4
        xlDashDotDot = 5
        xlSlantDashDot = 13
        xlDash = -4115
        xlDot = -4118
        xlDouble = -4119
        xlLineStyleNone = -4142
    End Enum

    Public Enum XlBorderWeight
        xlHairline = 1
        xlThin = 2
        xlThick = 4
        xlMedium = -4138
    End Enum

    Public Enum XlHAlign
        xlHAlignGeneral = 1
        xlHAlignFill = 5
        xlHAlignCenterAcrossSelection = 7
        xlHAlignCenter = -4108
        xlHAlignDistributed = -4117
        xlHAlignJustify = -4130
        xlHAlignLeft = -4131
        xlHAlignRight = -4152
    End Enum

    Public Enum XlVAlign
        xlVAlignCenter = -4108
        xlVAlignBottom = -4107
        xlVAlignDistributed = -4117
        xlVAlignJustify = -4130
        xlVAlignTop = -4160
    End Enum

    Public Enum XlUnderlineStyle
        xlUnderlineStyleSingle = 2
        xlUnderlineStyleDouble = -4119
        xlUnderlineStyleNone = -4142
    End Enum

    Public Enum XlPattern
        xlPatternSolid = 1
        xlPatternNone = -4142
    End Enum

    <ProgId("Excel.Application")>
    Public Class Application
        Public ReadOnly Property Workbooks As New Workbooks(Me)
        Public Property Visible As Boolean
        Public Property WindowState As XlWindowState = XlWindowState.xlNormal
        Public Property ScreenUpdating As Boolean = True
        Public Property DisplayAlerts As Boolean = True

        Public ReadOnly Property ActiveWorkbook As Workbook
            Get
                Return Workbooks.Active
            End Get
        End Property

        Public ReadOnly Property ActiveSheet As Worksheet
            Get
                Return If(Workbooks.Active Is Nothing, Nothing, Workbooks.Active.ActiveSheet)
            End Get
        End Property

        Public ReadOnly Property Application As Application
            Get
                Return Me
            End Get
        End Property

        ''' <summary>Selects the given range (or named range) and makes its workbook and sheet active.</summary>
        Public Sub [Goto](Optional Reference As Object = Nothing, Optional Scroll As Object = Nothing)
            Dim r As Range = TryCast(Reference, Range)
            ' Scroll is ignored, and a call with no Reference does nothing here; Excel would
            ' scroll the window, or go back to the previous selection.
            If r Is Nothing AndAlso Reference IsNot Nothing AndAlso ActiveSheet IsNot Nothing Then r = ActiveSheet.Range(CStr(Reference))
            If r IsNot Nothing Then r.Select()
        End Sub

        ''' <summary>Closes every workbook without saving.</summary>
        Public Sub Quit()
            ' Each workbook is closed without saving and without asking, whatever DisplayAlerts
            ' says; Excel asks about unsaved changes when DisplayAlerts is True.
            For Each wb In Workbooks.List.ToList()
                wb.Close(False)
            Next
        End Sub
    End Class

    Public Class Workbooks
        Implements IEnumerable
        Friend ReadOnly List As New List(Of Workbook)
        Friend Active As Workbook
        Private ReadOnly _app As Application

        Friend Sub New(app As Application)
            _app = app
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(Index As Object) As Workbook
            Get
                ' A name that matches no open workbook throws InvalidOperationException from First
                ' here, where Excel raises a COMException (subscript out of range).
                If TypeOf Index Is String Then Return List.First(Function(w) String.Equals(w.Name, Index, StringComparison.OrdinalIgnoreCase))
                Return List(CInt(Index) - 1)
            End Get
        End Property

        ''' <summary>Reads the .xlsx file into memory; ReadOnly keeps Save from writing it back.</summary>
        Public Function Open(Filename As String, Optional UpdateLinks As Object = Nothing, Optional [ReadOnly] As Object = Nothing,
                             Optional Format As Object = Nothing, Optional Password As Object = Nothing) As Workbook
            ' UpdateLinks, Format and Password are ignored, and only files ClosedXML reads (.xlsx,
            ' .xlsm) can be opened; Excel also opens .xls and .csv. A missing file gives
            ' FileNotFoundException here, not Excel's COMException.
            Dim full = Path.GetFullPath(Filename)
            Dim xl As XLWorkbook
            Using s As New FileStream(full, FileMode.Open, FileAccess.Read, FileShare.ReadWrite Or FileShare.Delete)
                Dim m As New MemoryStream()
                s.CopyTo(m)
                m.Position = 0
                xl = New XLWorkbook(m)
            End Using
            Return AddBook(New Workbook(_app, xl, full, [ReadOnly] IsNot Nothing AndAlso CBool([ReadOnly])))
        End Function

        ''' <summary>A new workbook with one sheet, named BookN until it is saved.</summary>
        Public Function Add(Optional Template As Object = Nothing) As Workbook
            If Template IsNot Nothing Then
                Dim wbT = Open(CStr(Template))
                wbT.FullName = Nothing
                Return wbT
            End If
            Dim xl As New XLWorkbook()
            xl.AddWorksheet("Sheet1")
            Return AddBook(New Workbook(_app, xl, Nothing, False))
        End Function

        Private Function AddBook(wb As Workbook) As Workbook
            List.Add(wb)
            Active = wb
            Return wb
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List.ToList().GetEnumerator()
        End Function
    End Class

    Public Class Workbook
        Friend ReadOnly Xl As XLWorkbook
        Public FullName As String
        Friend ActiveSheet As Worksheet
        Private ReadOnly _app As Application
        Private ReadOnly _sheets As New Dictionary(Of IXLWorksheet, Worksheet)
        Private Shared _bookCount As Integer

        Public ReadOnly Property [ReadOnly] As Boolean
        Public ReadOnly Property Windows As Windows
        Public ReadOnly Property Names As New Names(Me)

        Friend Sub New(app As Application, xl As XLWorkbook, fullName As String, isReadOnly As Boolean)
            _app = app : Me.Xl = xl : Me.FullName = fullName : [ReadOnly] = isReadOnly
            Windows = New Windows(Me)
            If fullName Is Nothing Then _bookCount += 1 : _name = "Book" & _bookCount
            If xl.Worksheets.Count > 0 Then ActiveSheet = Sheet(xl.Worksheet(1))
        End Sub

        Private _name As String
        Public ReadOnly Property Name As String
            Get
                Return If(FullName Is Nothing, _name, System.IO.Path.GetFileName(FullName))
            End Get
        End Property

        Public ReadOnly Property Path As String
            Get
                Return If(FullName Is Nothing, "", System.IO.Path.GetDirectoryName(FullName))
            End Get
        End Property

        Public ReadOnly Property Parent As Application
            Get
                Return _app
            End Get
        End Property

        Public ReadOnly Property Application As Application
            Get
                Return _app
            End Get
        End Property

        Public ReadOnly Property Worksheets As Sheets
            Get
                Return New Sheets(Me)
            End Get
        End Property

        Public ReadOnly Property Sheets As Sheets
            Get
                Return New Sheets(Me)
            End Get
        End Property

        Friend Function Sheet(ws As IXLWorksheet) As Worksheet
            If Not _sheets.ContainsKey(ws) Then _sheets(ws) = New Worksheet(Me, ws)
            Return _sheets(ws)
        End Function

        Public Sub Activate()
            _app.Workbooks.Active = Me
        End Sub

        Public Sub Save()
            If FullName Is Nothing Then Throw New InvalidOperationException(Name & " has not been saved yet: use SaveAs.")
            If [ReadOnly] Then Throw New COMException("'" & Name & "' is read-only. To save a copy, use SaveAs with a new name.")
            Xl.SaveAs(FullName)
        End Sub

        Public Sub SaveAs(Optional Filename As Object = Nothing, Optional FileFormat As Object = Nothing)
            ' FileFormat is ignored: ClosedXML always writes the .xlsx format, whatever the
            ' extension, where Excel writes the format asked for.
            FullName = System.IO.Path.GetFullPath(CStr(Filename))
            _ReadOnly = False
            Xl.SaveAs(FullName)
        End Sub

        ''' <summary>Closes the workbook; SaveChanges True saves it first (no prompt: there is no Excel window).</summary>
        Public Sub Close(Optional SaveChanges As Object = Nothing, Optional Filename As Object = Nothing)
            ' With SaveChanges omitted the workbook is closed unsaved and without a prompt; Excel
            ' asks about unsaved changes when DisplayAlerts is True.
            If SaveChanges IsNot Nothing AndAlso CBool(SaveChanges) Then
                If Filename IsNot Nothing Then SaveAs(Filename) Else Save()
            End If
            _app.Workbooks.List.Remove(Me)
            If _app.Workbooks.Active Is Me Then _app.Workbooks.Active = _app.Workbooks.List.LastOrDefault()
        End Sub
    End Class

    ''' <summary>The workbook's worksheets (Worksheets and Sheets).</summary>
    Public Class Sheets
        Implements IEnumerable
        Private ReadOnly _wb As Workbook

        Friend Sub New(wb As Workbook)
            _wb = wb
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _wb.Xl.Worksheets.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(Index As Object) As Worksheet
            Get
                Dim ws As IXLWorksheet = Nothing
                If TypeOf Index Is String Then
                    If Not _wb.Xl.TryGetWorksheet(CStr(Index), ws) Then Throw New COMException("Subscript out of range: no sheet " & CStr(Index))
                Else
                    ws = _wb.Xl.Worksheet(CInt(Index))
                End If
                Return _wb.Sheet(ws)
            End Get
        End Property

        ''' <summary>Adds a new sheet (SheetN) before or after the given one, else before the active one.</summary>
        Public Function Add(Optional Before As Object = Nothing, Optional After As Object = Nothing, Optional Count As Object = Nothing, Optional Type As Object = Nothing) As Worksheet
            ' Count and Type are ignored, so exactly one worksheet is added, where Excel adds
            ' Count sheets.
            Dim n = _wb.Xl.Worksheets.Count + 1
            While _wb.Xl.Worksheets.Contains("Sheet" & n) : n += 1 : End While
            Dim pos As Integer
            If After IsNot Nothing Then
                pos = CType(After, Worksheet).Index + 1
            ElseIf Before IsNot Nothing Then
                pos = CType(Before, Worksheet).Index
            Else
                pos = If(_wb.ActiveSheet Is Nothing, 1, _wb.ActiveSheet.Index)
            End If
            Dim ws = _wb.Sheet(_wb.Xl.Worksheets.Add("Sheet" & n, pos))
            _wb.ActiveSheet = ws
            Return ws
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _wb.Xl.Worksheets.Select(Function(w) _wb.Sheet(w)).ToList().GetEnumerator()
        End Function
    End Class

    Public Class Worksheet
        Friend ReadOnly Xs As IXLWorksheet
        Private ReadOnly _wb As Workbook

        Friend Sub New(wb As Workbook, xs As IXLWorksheet)
            _wb = wb : Me.Xs = xs
        End Sub

        Public Property Name As String
            Get
                Return Xs.Name
            End Get
            Set(value As String)
                Xs.Name = value
            End Set
        End Property

        Public ReadOnly Property Index As Integer
            Get
                Return Xs.Position
            End Get
        End Property

        Public ReadOnly Property Parent As Workbook
            Get
                Return _wb
            End Get
        End Property

        Public ReadOnly Property Application As Application
            Get
                Return _wb.Application
            End Get
        End Property

        ''' <summary>Range("A1"), Range("A1:C3"), Range("Sheet1!$A$1"), Range("SomeName") or Range(cell, cell).</summary>
        Public ReadOnly Property Range(Cell1 As Object, Optional Cell2 As Object = Nothing) As Range
            Get
                Dim a = ToRange(Cell1)
                If Cell2 Is Nothing Then Return a
                Dim b = ToRange(Cell2)
                Return New Range(a.Sheet, Math.Min(a.R1, b.R1), Math.Min(a.C1, b.C1), Math.Max(a.R2, b.R2), Math.Max(a.C2, b.C2))
            End Get
        End Property

        Private Function ToRange(cell As Object) As Range
            If TypeOf cell Is Range Then Return CType(cell, Range)
            Dim text = CStr(cell).Trim().TrimStart("="c)
            Dim found = _wb.Names.Find(text, Me)
            If found IsNot Nothing Then Return found.RefersToRange
            Return Excel.Range.Parse(_wb, Me, text)
        End Function

        Public ReadOnly Property Cells As Range
            Get
                Return New Range(Me, 1, 1, Excel.Range.MaxRows, Excel.Range.MaxColumns)
            End Get
        End Property

        Public ReadOnly Property Rows As Range
            Get
                Return Cells.Rows
            End Get
        End Property

        Public ReadOnly Property Columns As Range
            Get
                Return Cells.Columns
            End Get
        End Property

        Public ReadOnly Property UsedRange As Range
            Get
                Dim u = Xs.RangeUsed()
                If u Is Nothing Then Return New Range(Me, 1, 1, 1, 1)
                Return New Range(Me, u.FirstRow.RowNumber, u.FirstColumn.ColumnNumber, u.LastRow.RowNumber, u.LastColumn.ColumnNumber)
            End Get
        End Property

        Public ReadOnly Property ListObjects As ListObjects
            Get
                Return New ListObjects(Me)
            End Get
        End Property

        Public Sub Activate()
            _wb.ActiveSheet = Me
            _wb.Activate()
        End Sub

        Public Sub [Select](Optional Replace As Object = Nothing)
            Activate()
        End Sub

        Public Sub Delete()
            ' The sheet is deleted at once, even the last one; Excel asks for confirmation when
            ' DisplayAlerts is True and refuses to delete the only visible sheet.
            Xs.Delete()
            If _wb.ActiveSheet Is Me Then _wb.ActiveSheet = If(_wb.Xl.Worksheets.Count > 0, _wb.Sheet(_wb.Xl.Worksheet(1)), Nothing)
        End Sub
    End Class

    ''' <summary>A rectangle of cells R1..R2 by C1..C2 (1-based). Rows and Columns give the same rectangle
    ''' counted and enumerated by rows or by columns.</summary>
    Public Class Range
        Implements IEnumerable
        Friend Const MaxRows As Integer = 1048576
        Friend Const MaxColumns As Integer = 16384
        Friend ReadOnly Sheet As Worksheet
        Friend ReadOnly R1, C1, R2, C2 As Integer
        Private ReadOnly _by As Char ' "c" cells, "r" rows, "k" columns

        Friend Sub New(sheet As Worksheet, r1 As Integer, c1 As Integer, r2 As Integer, c2 As Integer, Optional by As Char = "c"c)
            Me.Sheet = sheet : Me.R1 = r1 : Me.C1 = c1 : Me.R2 = r2 : Me.C2 = c2 : _by = by
        End Sub

        ''' <summary>Parses an A1 reference (with optional sheet and $ signs; whole rows "1:3" or columns "A:B").</summary>
        Friend Shared Function Parse(wb As Workbook, defaultSheet As Worksheet, text As String) As Range
            Dim sh = defaultSheet
            Dim bang = text.LastIndexOf("!"c)
            If bang >= 0 Then
                sh = wb.Worksheets(text.Substring(0, bang).Trim("'"c))
                text = text.Substring(bang + 1)
            End If
            Dim parts = text.Replace("$", "").ToUpperInvariant().Split(":"c)
            Dim a = ParseCell(parts(0)), b = ParseCell(parts(parts.Length - 1))
            Return New Range(sh, If(a.Item1 = 0, 1, a.Item1), If(a.Item2 = 0, 1, a.Item2), If(b.Item1 = 0, MaxRows, b.Item1), If(b.Item2 = 0, MaxColumns, b.Item2))
        End Function

        Private Shared Function ParseCell(s As String) As Tuple(Of Integer, Integer)
            Dim col = 0, i = 0
            While i < s.Length AndAlso Char.IsLetter(s(i))
                col = col * 26 + (AscW(s(i)) - 64) : i += 1
            End While
            Dim row = If(i < s.Length, Integer.Parse(s.Substring(i)), 0)
            If col = 0 AndAlso row = 0 Then Throw New COMException("Not a cell reference: " & s)
            Return Tuple.Create(row, col)
        End Function

        Private ReadOnly Property X As IXLWorksheet
            Get
                Return Sheet.Xs
            End Get
        End Property

        Private ReadOnly Property XCell As IXLCell
            Get
                Return X.Cell(R1, C1)
            End Get
        End Property

        Friend ReadOnly Property XRange As IXLRange
            Get
                Return X.Range(R1, C1, R2, C2)
            End Get
        End Property

        ''' <summary>Each cell of the rectangle, row by row.</summary>
        Friend Iterator Function CellList() As IEnumerable(Of Range)
            For r = R1 To R2
                For c = C1 To C2
                    Yield New Range(Sheet, r, c, r, c)
                Next
            Next
        End Function

        Public ReadOnly Property Worksheet As Worksheet
            Get
                Return Sheet
            End Get
        End Property

        Public ReadOnly Property Parent As Worksheet
            Get
                Return Sheet
            End Get
        End Property

        Public ReadOnly Property Application As Application
            Get
                Return Sheet.Application
            End Get
        End Property

        Public ReadOnly Property Row As Integer
            Get
                Return R1
            End Get
        End Property

        Public ReadOnly Property Column As Integer
            Get
                Return C1
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return If(_by = "r"c, R2 - R1 + 1, If(_by = "k"c, C2 - C1 + 1, (R2 - R1 + 1) * (C2 - C1 + 1)))
            End Get
        End Property

        ''' <summary>Cell (RowIndex, ColumnIndex) counted from this range's top left; with one index, the
        ''' n-th row, column or cell (row by row).</summary>
        Default Public ReadOnly Property Item(RowIndex As Object, Optional ColumnIndex As Object = Nothing) As Range
            Get
                Dim i = CInt(RowIndex)
                If ColumnIndex IsNot Nothing Then
                    Dim c = If(TypeOf ColumnIndex Is String, ParseCell(CStr(ColumnIndex).ToUpperInvariant()).Item2 - C1 + 1, CInt(ColumnIndex))
                    Return New Range(Sheet, R1 + i - 1, C1 + c - 1, R1 + i - 1, C1 + c - 1)
                End If
                If _by = "r"c Then Return New Range(Sheet, R1 + i - 1, C1, R1 + i - 1, C2)
                If _by = "k"c Then Return New Range(Sheet, R1, C1 + i - 1, R2, C1 + i - 1)
                Dim w = C2 - C1 + 1
                Return New Range(Sheet, R1 + (i - 1) \ w, C1 + (i - 1) Mod w, R1 + (i - 1) \ w, C1 + (i - 1) Mod w)
            End Get
        End Property

        Public ReadOnly Property Cells As Range
            Get
                Return New Range(Sheet, R1, C1, R2, C2)
            End Get
        End Property

        Public ReadOnly Property Rows As Range
            Get
                Return New Range(Sheet, R1, C1, R2, C2, "r"c)
            End Get
        End Property

        Public ReadOnly Property Columns As Range
            Get
                Return New Range(Sheet, R1, C1, R2, C2, "k"c)
            End Get
        End Property

        Public ReadOnly Property EntireRow As Range
            Get
                Return New Range(Sheet, R1, 1, R2, MaxColumns, "r"c)
            End Get
        End Property

        Public ReadOnly Property EntireColumn As Range
            Get
                Return New Range(Sheet, 1, C1, MaxRows, C2, "k"c)
            End Get
        End Property

        Public ReadOnly Property Offset(Optional RowOffset As Object = 0, Optional ColumnOffset As Object = 0) As Range
            Get
                Return New Range(Sheet, R1 + CInt(RowOffset), C1 + CInt(ColumnOffset), R2 + CInt(RowOffset), C2 + CInt(ColumnOffset))
            End Get
        End Property

        Public ReadOnly Property Resize(Optional RowSize As Object = Nothing, Optional ColumnSize As Object = Nothing) As Range
            Get
                Return New Range(Sheet, R1, C1, If(RowSize Is Nothing, R2, R1 + CInt(RowSize) - 1), If(ColumnSize Is Nothing, C2, C1 + CInt(ColumnSize) - 1))
            End Get
        End Property

        ''' <summary>"$A$1" or "$A$1:$C$3" (absolute, no sheet name).</summary>
        Public ReadOnly Property Address(Optional RowAbsolute As Object = True, Optional ColumnAbsolute As Object = True) As String
            Get
                Dim one = Function(r As Integer, c As Integer) If(CBool(ColumnAbsolute), "$", "") & XLHelper.GetColumnLetterFromNumber(c) & If(CBool(RowAbsolute), "$", "") & r
                If R1 = R2 AndAlso C1 = C2 Then Return one(R1, C1)
                Return one(R1, C1) & ":" & one(R2, C2)
            End Get
        End Property

        ''' <summary>One cell: its value (Nothing, String, Double, Boolean or Date). Several: a 1-based
        ''' two-dimensional array. Setting puts the value in every cell (a text starting with "=" is a formula); a
        ''' two-dimensional array fills the cells from its first element, row by row.</summary>
        Public Property Value(Optional RangeValueDataType As Object = Nothing) As Object
            Get
                If R1 = R2 AndAlso C1 = C2 Then Return ToObject(XCell)
                Dim a = Array.CreateInstance(GetType(Object), New Integer() {R2 - R1 + 1, C2 - C1 + 1}, New Integer() {1, 1})
                For r = R1 To R2
                    For c = C1 To C2
                        a.SetValue(ToObject(X.Cell(r, c)), r - R1 + 1, c - C1 + 1)
                    Next
                Next
                Return a
            End Get
            Set(v As Object)
                ' Unlike Excel, strings are stored as text: "123" stays text rather than becoming
                ' a number, and in an array a "=..." string is not made a formula. An array
                ' smaller than the range leaves the extra cells untouched, where Excel fills them
                ' with #N/A.
                Dim a = TryCast(v, Array)
                If a IsNot Nothing AndAlso a.Rank = 2 Then
                    For r = R1 To Math.Min(R2, R1 + a.GetLength(0) - 1)
                        For c = C1 To Math.Min(C2, C1 + a.GetLength(1) - 1)
                            X.Cell(r, c).Value = XLCellValue.FromObject(a.GetValue(r - R1 + a.GetLowerBound(0), c - C1 + a.GetLowerBound(1)))
                        Next
                    Next
                    Return
                End If
                For Each c In CellList()
                    Dim xc = c.XCell
                    If TypeOf v Is String AndAlso CStr(v).StartsWith("=") Then
                        xc.FormulaA1 = CStr(v).Substring(1)
                    Else
                        xc.Value = XLCellValue.FromObject(v)
                    End If
                Next
            End Set
        End Property

        Public Property Value2 As Object
            Get
                ' Value2 returns exactly what Value does, so date cells come back as Date; Excel's
                ' Value2 returns them as Double serial numbers.
                Return Value
            End Get
            Set(v As Object)
                Value = v
            End Set
        End Property

        Public Property Formula As Object
            Get
                Return If(XCell.HasFormula, "=" & XCell.FormulaA1, XCell.GetString())
            End Get
            Set(v As Object)
                Value = v
            End Set
        End Property

        Private Shared Function ToObject(c As IXLCell) As Object
            Dim v = c.Value
            Select Case v.Type
                Case XLDataType.Blank : Return Nothing
                Case XLDataType.Boolean : Return v.GetBoolean()
                Case XLDataType.Number : Return v.GetNumber()
                Case XLDataType.DateTime : Return v.GetDateTime()
                Case XLDataType.TimeSpan : Return v.GetTimeSpan().TotalDays
                Case Else : Return v.ToString()
            End Select
        End Function

        ''' <summary>The cell's value as shown (number format applied).</summary>
        Public ReadOnly Property Text As Object
            Get
                Return XCell.GetFormattedString()
            End Get
        End Property

        Public ReadOnly Property Font As Font
            Get
                Return New Font(Me)
            End Get
        End Property

        Public ReadOnly Property Interior As Interior
            Get
                Return New Interior(Me)
            End Get
        End Property

        Public ReadOnly Property Borders As Borders
            Get
                Return New Borders(Me)
            End Get
        End Property

        Public Property HorizontalAlignment As Object
            Get
                Select Case XCell.Style.Alignment.Horizontal
                    Case XLAlignmentHorizontalValues.Left : Return XlHAlign.xlHAlignLeft
                    Case XLAlignmentHorizontalValues.Center : Return XlHAlign.xlHAlignCenter
                    Case XLAlignmentHorizontalValues.Right : Return XlHAlign.xlHAlignRight
                    Case XLAlignmentHorizontalValues.Justify : Return XlHAlign.xlHAlignJustify
                    Case XLAlignmentHorizontalValues.Fill : Return XlHAlign.xlHAlignFill
                    Case XLAlignmentHorizontalValues.CenterContinuous : Return XlHAlign.xlHAlignCenterAcrossSelection
                    Case XLAlignmentHorizontalValues.Distributed : Return XlHAlign.xlHAlignDistributed
                    Case Else : Return XlHAlign.xlHAlignGeneral
                End Select
            End Get
            Set(v As Object)
                Dim h As XLAlignmentHorizontalValues
                Select Case CInt(v)
                    Case XlHAlign.xlHAlignLeft : h = XLAlignmentHorizontalValues.Left
                    Case XlHAlign.xlHAlignCenter : h = XLAlignmentHorizontalValues.Center
                    Case XlHAlign.xlHAlignRight : h = XLAlignmentHorizontalValues.Right
                    ' Only left, center and right are kept; every other value, including justify,
                    ' fill and distributed, is stored as General, where Excel applies it.
                    Case Else : h = XLAlignmentHorizontalValues.General
                End Select
                XRange.Style.Alignment.Horizontal = h
            End Set
        End Property

        Public ReadOnly Property VerticalAlignment As Object
            Get
                Select Case XCell.Style.Alignment.Vertical
                    Case XLAlignmentVerticalValues.Top : Return XlVAlign.xlVAlignTop
                    Case XLAlignmentVerticalValues.Center : Return XlVAlign.xlVAlignCenter
                    Case XLAlignmentVerticalValues.Justify : Return XlVAlign.xlVAlignJustify
                    Case XLAlignmentVerticalValues.Distributed : Return XlVAlign.xlVAlignDistributed
                    Case Else : Return XlVAlign.xlVAlignBottom
                End Select
            End Get
        End Property

        Public Property WrapText As Object
            Get
                Return XCell.Style.Alignment.WrapText
            End Get
            Set(v As Object)
                XRange.Style.Alignment.WrapText = CBool(v)
            End Set
        End Property

        ''' <summary>The cells' number format ("@" for text).</summary>
        Public Property NumberFormat As Object
            Get
                Return XCell.Style.NumberFormat.Format
            End Get
            Set(v As Object)
                XRange.Style.NumberFormat.Format = CStr(v)
            End Set
        End Property

        ''' <summary>True when the range lies in one merged area; setting True merges it.</summary>
        Public Property MergeCells As Object
            Get
                Return XCell.IsMerged() AndAlso MergeArea.Contains(Me)
            End Get
            Set(v As Object)
                If CBool(v) Then XRange.Merge() Else XRange.Unmerge()
            End Set
        End Property

        ''' <summary>The merged area holding the top-left cell, else that cell.</summary>
        Public ReadOnly Property MergeArea As Range
            Get
                Dim m = XCell.MergedRange()
                If m Is Nothing Then Return New Range(Sheet, R1, C1, R1, C1)
                Return New Range(Sheet, m.FirstRow.RowNumber, m.FirstColumn.ColumnNumber, m.LastRow.RowNumber, m.LastColumn.ColumnNumber)
            End Get
        End Property

        Private Function Contains(r As Range) As Boolean
            Return r.R1 >= R1 AndAlso r.R2 <= R2 AndAlso r.C1 >= C1 AndAlso r.C2 <= C2
        End Function

        ''' <summary>The first column's width in the file's character units (0 when hidden).</summary>
        Public Property ColumnWidth As Object
            Get
                Dim col = X.Column(C1)
                ' The first column's width is returned even when the columns differ; Excel returns
                ' Null in that case.
                Return If(col.IsHidden, 0.0, col.Width)
            End Get
            Set(v As Object)
                For c = C1 To C2
                    X.Column(c).Width = CDbl(v)
                Next
            End Set
        End Property

        ''' <summary>The first row's height in points (0 when hidden).</summary>
        Public Property RowHeight As Object
            Get
                Dim rw = X.Row(R1)
                ' The first row's height is returned even when the rows differ; Excel returns Null
                ' in that case.
                Return If(rw.IsHidden, 0.0, rw.Height)
            End Get
            Set(v As Object)
                For r = R1 To R2
                    X.Row(r).Height = CDbl(v)
                Next
            End Set
        End Property

        Private Function ColumnsWidth(first As Integer, last As Integer) As Double
            Dim w = 0.0
            For c = first To last
                Dim col = X.Column(c)
                If Not col.IsHidden Then w += Math.Truncate(col.Width * 7 + 5) * 0.75
            Next
            Return w
        End Function

        Private Function RowsHeight(first As Integer, last As Integer) As Double
            Dim h = 0.0
            For r = first To last
                Dim rw = X.Row(r)
                If Not rw.IsHidden Then h += rw.Height
            Next
            Return h
        End Function

        Public ReadOnly Property Width As Object
            Get
                Return ColumnsWidth(C1, C2)
            End Get
        End Property

        Public ReadOnly Property Height As Object
            Get
                Return RowsHeight(R1, R2)
            End Get
        End Property

        Public ReadOnly Property Left As Object
            Get
                Return ColumnsWidth(1, C1 - 1)
            End Get
        End Property

        Public ReadOnly Property Top As Object
            Get
                Return RowsHeight(1, R1 - 1)
            End Get
        End Property

        Public ReadOnly Property Hidden As Object
            Get
                Return X.Row(R1).IsHidden OrElse X.Column(C1).IsHidden
            End Get
        End Property

        Public ReadOnly Property Validation As Validation
            Get
                Return New Validation(Me)
            End Get
        End Property

        Public Function [Select]() As Object
            Sheet.Activate()
            Return True
        End Function

        Public Function Activate() As Object
            Return [Select]()
        End Function

        ''' <summary>Deletes the cells, moving those below up (whole rows or columns when the range is one).</summary>
        Public Function Delete(Optional Shift As Object = Nothing) As Object
            ' Shift is ignored and partial ranges always move cells up; Excel honours
            ' xlShiftToLeft and, when Shift is omitted, picks the direction from the range's
            ' shape.
            If C1 = 1 AndAlso C2 = MaxColumns Then
                X.Rows(R1, R2).Delete()
            ElseIf R1 = 1 AndAlso R2 = MaxRows Then
                X.Columns(C1, C2).Delete()
            Else
                XRange.Delete(XLShiftDeletedCells.ShiftCellsUp)
            End If
            Return True
        End Function

        Public Function Clear() As Object
            XRange.Clear()
            Return True
        End Function

        Public Function ClearContents() As Object
            XRange.Clear(XLClearOptions.Contents)
            Return True
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Dim items As New List(Of Range)
            For i = 1 To Count
                items.Add(Item(i))
            Next
            Return items.GetEnumerator()
        End Function

        Friend Shared Function ToExcelColor(c As XLColor, wb As XLWorkbook) As Integer
            If c Is Nothing Then Return 0
            Dim d As System.Drawing.Color
            If c.ColorType = XLColorType.Theme Then
                d = wb.Theme.ResolveThemeColor(c.ThemeColor).Color
            Else
                d = c.Color
            End If
            Return d.R + d.G * 256 + d.B * 65536
        End Function

        Friend Shared Function FromExcelColor(v As Object) As XLColor
            Dim n = CInt(v)
            Return XLColor.FromArgb(n And 255, (n >> 8) And 255, (n >> 16) And 255)
        End Function

        Friend ReadOnly Property Book As XLWorkbook
            Get
                Return Sheet.Parent.Xl
            End Get
        End Property
    End Class

    ''' <summary>The range's font: read from its top-left cell, written to every cell.</summary>
    Public Class Font
        Private ReadOnly _r As Range

        Friend Sub New(r As Range)
            _r = r
        End Sub

        Private ReadOnly Property F As IXLFont
            Get
                Return _r.XRange.FirstCell().Style.Font
            End Get
        End Property

        Public Property Name As Object
            Get
                Return F.FontName
            End Get
            Set(v As Object)
                _r.XRange.Style.Font.FontName = CStr(v)
            End Set
        End Property

        Public Property Size As Object
            Get
                Return F.FontSize
            End Get
            Set(v As Object)
                _r.XRange.Style.Font.FontSize = CDbl(v)
            End Set
        End Property

        Public Property Bold As Object
            Get
                Return F.Bold
            End Get
            Set(v As Object)
                _r.XRange.Style.Font.Bold = CBool(v)
            End Set
        End Property

        Public Property Italic As Object
            Get
                Return F.Italic
            End Get
            Set(v As Object)
                _r.XRange.Style.Font.Italic = CBool(v)
            End Set
        End Property

        Public Property Underline As Object
            Get
                Select Case F.Underline
                    Case XLFontUnderlineValues.None : Return XlUnderlineStyle.xlUnderlineStyleNone
                    Case XLFontUnderlineValues.Double, XLFontUnderlineValues.DoubleAccounting : Return XlUnderlineStyle.xlUnderlineStyleDouble
                    Case Else : Return XlUnderlineStyle.xlUnderlineStyleSingle
                End Select
            End Get
            Set(v As Object)
                ' Any underline other than none becomes single here, so xlUnderlineStyleDouble is
                ' not kept as in Excel.
                _r.XRange.Style.Font.Underline = If(CInt(v) = XlUnderlineStyle.xlUnderlineStyleNone OrElse CInt(v) = 0, XLFontUnderlineValues.None, XLFontUnderlineValues.Single)
            End Set
        End Property

        Public ReadOnly Property Strikethrough As Object
            Get
                Return F.Strikethrough
            End Get
        End Property

        Public Property Color As Object
            Get
                Return Range.ToExcelColor(F.FontColor, _r.Book)
            End Get
            Set(v As Object)
                _r.XRange.Style.Font.FontColor = Range.FromExcelColor(v)
            End Set
        End Property
    End Class

    ''' <summary>The range's fill, read from its top-left cell. Without a fill Color is white (16777215),
    ''' ColorIndex and Pattern are xlNone (-4142).</summary>
    Public Class Interior
        Private ReadOnly _r As Range

        Friend Sub New(r As Range)
            _r = r
        End Sub

        Private ReadOnly Property Fill As IXLFill
            Get
                Return _r.XRange.FirstCell().Style.Fill
            End Get
        End Property

        Public Property Color As Object
            Get
                If Fill.PatternType = XLFillPatternValues.None Then Return 16777215
                Return Range.ToExcelColor(Fill.BackgroundColor, _r.Book)
            End Get
            Set(v As Object)
                _r.XRange.Style.Fill.PatternType = XLFillPatternValues.Solid
                _r.XRange.Style.Fill.BackgroundColor = Range.FromExcelColor(v)
            End Set
        End Property

        Public ReadOnly Property ColorIndex As Object
            Get
                If Fill.PatternType = XLFillPatternValues.None Then Return XlPattern.xlPatternNone
                ' A fill colour that is not a palette index reads as 1 here; Excel returns the
                ' nearest palette index.
                Return If(Fill.BackgroundColor.ColorType = XLColorType.Indexed, Fill.BackgroundColor.Indexed, 1)
            End Get
        End Property

        Public ReadOnly Property Pattern As Object
            Get
                ' Any fill pattern other than none reads as xlPatternSolid; Excel reports the
                ' actual pattern.
                Return If(Fill.PatternType = XLFillPatternValues.None, XlPattern.xlPatternNone, XlPattern.xlPatternSolid)
            End Get
        End Property
    End Class

    Public Class Borders
        Implements IEnumerable
        Private ReadOnly _r As Range

        Friend Sub New(r As Range)
            _r = r
        End Sub

        Default Public ReadOnly Property Item(Index As Object) As Border
            Get
                Return New Border(_r, CType(CInt(Index), XlBordersIndex))
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Dim sides = {XlBordersIndex.xlEdgeLeft, XlBordersIndex.xlEdgeTop, XlBordersIndex.xlEdgeBottom, XlBordersIndex.xlEdgeRight}
            Return sides.Select(Function(i) Item(i)).GetEnumerator()
        End Function
    End Class

    ''' <summary>One edge of a range: the left/top edge read from its top-left cell, the right/bottom edge
    ''' from its bottom-right cell; setting it sets that side of every cell along the edge.</summary>
    Public Class Border
        Private ReadOnly _r As Range
        Private ReadOnly _i As XlBordersIndex

        Friend Sub New(r As Range, i As XlBordersIndex)
            _r = r : _i = i
        End Sub

        Private ReadOnly Property Side As Tuple(Of XLBorderStyleValues, XLColor)
            Get
                Dim cellB As IXLBorder
                Select Case _i
                    Case XlBordersIndex.xlEdgeLeft : cellB = _r.XRange.FirstCell().Style.Border : Return Tuple.Create(cellB.LeftBorder, cellB.LeftBorderColor)
                    Case XlBordersIndex.xlEdgeTop : cellB = _r.XRange.FirstCell().Style.Border : Return Tuple.Create(cellB.TopBorder, cellB.TopBorderColor)
                    Case XlBordersIndex.xlEdgeRight : cellB = _r.XRange.LastCell().Style.Border : Return Tuple.Create(cellB.RightBorder, cellB.RightBorderColor)
                    Case XlBordersIndex.xlEdgeBottom : cellB = _r.XRange.LastCell().Style.Border : Return Tuple.Create(cellB.BottomBorder, cellB.BottomBorderColor)
                    Case XlBordersIndex.xlDiagonalDown, XlBordersIndex.xlDiagonalUp
                        cellB = _r.XRange.FirstCell().Style.Border
                        Dim has = If(_i = XlBordersIndex.xlDiagonalDown, cellB.DiagonalDown, cellB.DiagonalUp)
                        Return Tuple.Create(If(has, cellB.DiagonalBorder, XLBorderStyleValues.None), cellB.DiagonalBorderColor)
                    Case Else : Return Tuple.Create(XLBorderStyleValues.None, XLColor.Black)
                End Select
            End Get
        End Property

        Public Property LineStyle As Object
            Get
                Select Case Side.Item1
                    Case XLBorderStyleValues.None : Return XlLineStyle.xlLineStyleNone
                    Case XLBorderStyleValues.Dashed, XLBorderStyleValues.MediumDashed : Return XlLineStyle.xlDash
                    Case XLBorderStyleValues.Dotted : Return XlLineStyle.xlDot
                    Case XLBorderStyleValues.Double : Return XlLineStyle.xlDouble
                    Case XLBorderStyleValues.DashDot, XLBorderStyleValues.MediumDashDot : Return XlLineStyle.xlDashDot
                    Case XLBorderStyleValues.DashDotDot, XLBorderStyleValues.MediumDashDotDot : Return XlLineStyle.xlDashDotDot
                    Case XLBorderStyleValues.SlantDashDot : Return XlLineStyle.xlSlantDashDot
                    Case Else : Return XlLineStyle.xlContinuous
                End Select
            End Get
            Set(v As Object)
                ' Any style other than xlLineStyleNone draws a thin continuous line here; Excel
                ' keeps dashed, dotted and double styles.
                Apply(If(CInt(v) = XlLineStyle.xlLineStyleNone, XLBorderStyleValues.None, XLBorderStyleValues.Thin))
            End Set
        End Property

        Public Property Weight As Object
            Get
                Select Case Side.Item1
                    Case XLBorderStyleValues.Hair : Return XlBorderWeight.xlHairline
                    Case XLBorderStyleValues.Medium, XLBorderStyleValues.MediumDashed, XLBorderStyleValues.MediumDashDot, XLBorderStyleValues.MediumDashDotDot, XLBorderStyleValues.SlantDashDot : Return XlBorderWeight.xlMedium
                    Case XLBorderStyleValues.Thick, XLBorderStyleValues.Double : Return XlBorderWeight.xlThick
                    Case Else : Return XlBorderWeight.xlThin
                End Select
            End Get
            Set(v As Object)
                Select Case CInt(v)
                    Case XlBorderWeight.xlHairline : Apply(XLBorderStyleValues.Hair)
                    Case XlBorderWeight.xlMedium : Apply(XLBorderStyleValues.Medium)
                    Case XlBorderWeight.xlThick : Apply(XLBorderStyleValues.Thick)
                    Case Else : Apply(XLBorderStyleValues.Thin)
                End Select
            End Set
        End Property

        Public ReadOnly Property Color As Object
            Get
                Return Range.ToExcelColor(Side.Item2, _r.Book)
            End Get
        End Property

        Private Sub Apply(s As XLBorderStyleValues)
            Dim b = _r.XRange.Style.Border
            Select Case _i
                ' Diagonal indexes match no case, so setting Borders(xlDiagonalDown) or
                ' Borders(xlDiagonalUp) changes nothing here, unlike Excel.
                Case XlBordersIndex.xlEdgeLeft : b.LeftBorder = s
                Case XlBordersIndex.xlEdgeTop : b.TopBorder = s
                Case XlBordersIndex.xlEdgeRight : b.RightBorder = s
                Case XlBordersIndex.xlEdgeBottom : b.BottomBorder = s
                ' Both inside indexes set InsideBorder, which draws the inner lines in both
                ' directions; Excel sets only the vertical or only the horizontal ones.
                Case XlBordersIndex.xlInsideVertical : b.InsideBorder = s
                Case XlBordersIndex.xlInsideHorizontal : b.InsideBorder = s
            End Select
        End Sub
    End Class

    ''' <summary>The workbook's defined names, workbook-wide ones first, then each sheet's (as "Sheet!Name").</summary>
    Public Class Names
        Implements IEnumerable
        Private ReadOnly _wb As Workbook

        Friend Sub New(wb As Workbook)
            _wb = wb
        End Sub

        Private Function All() As List(Of Name)
            Dim l = _wb.Xl.DefinedNames.Select(Function(d) New Name(_wb, d, Nothing)).ToList()
            For Each ws In _wb.Xl.Worksheets
                l.AddRange(ws.DefinedNames.Select(Function(d) New Name(_wb, d, ws)))
            Next
            Return l
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return All().Count
            End Get
        End Property

        Default Public ReadOnly Property Item(Index As Object, Optional IndexLocal As Object = Nothing, Optional RefersTo As Object = Nothing) As Name
            Get
                If TypeOf Index Is String Then
                    Dim n = All().FirstOrDefault(Function(x) String.Equals(x.Name, CStr(Index), StringComparison.OrdinalIgnoreCase))
                    If n Is Nothing Then Throw New COMException("No name " & CStr(Index))
                    Return n
                End If
                Return All()(CInt(Index) - 1)
            End Get
        End Property

        ''' <summary>The name as seen from the given sheet: its own sheet-level name first, then the workbook's.</summary>
        Friend Function Find(text As String, fromSheet As Worksheet) As Name
            Dim l = All()
            Return If(l.FirstOrDefault(Function(x) x.Scope Is fromSheet?.Xs AndAlso String.Equals(x.ShortName, text, StringComparison.OrdinalIgnoreCase)),
                      l.FirstOrDefault(Function(x) String.Equals(x.Name, text, StringComparison.OrdinalIgnoreCase)))
        End Function

        ''' <summary>Adds (or redefines) a workbook-wide name referring to "=Sheet1!$A$1:$B$2" or to a Range.</summary>
        Public Function Add(Optional Name As Object = Nothing, Optional RefersTo As Object = Nothing, Optional Visible As Object = Nothing) As Name
            Dim target As String
            If TypeOf RefersTo Is Range Then
                Dim r = CType(RefersTo, Range)
                target = "'" & r.Sheet.Name & "'!" & r.Address
            Else
                target = CStr(RefersTo).TrimStart("="c)
            End If
            Dim old As IXLDefinedName = Nothing
            If _wb.Xl.DefinedNames.TryGetValue(CStr(Name), old) Then old.Delete()
            Dim d = _wb.Xl.DefinedNames.Add(CStr(Name), target)
            If Visible IsNot Nothing Then d.Visible = CBool(Visible)
            Return New Name(_wb, d, Nothing)
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return All().GetEnumerator()
        End Function
    End Class

    Public Class Name
        Private ReadOnly _wb As Workbook
        Private ReadOnly _d As IXLDefinedName
        Friend ReadOnly Scope As IXLWorksheet

        Friend Sub New(wb As Workbook, d As IXLDefinedName, scope As IXLWorksheet)
            _wb = wb : _d = d : Me.Scope = scope
        End Sub

        Friend ReadOnly Property ShortName As String
            Get
                Return _d.Name
            End Get
        End Property

        Public ReadOnly Property Name As String
            Get
                Return If(Scope Is Nothing, _d.Name, Scope.Name & "!" & _d.Name)
            End Get
        End Property

        Public Property Visible As Boolean
            Get
                Return _d.Visible
            End Get
            Set(value As Boolean)
                _d.Visible = value
            End Set
        End Property

        ''' <summary>"=Sheet1!$A$1:$C$3"</summary>
        Public ReadOnly Property RefersTo As Object
            Get
                Return "=" & _d.RefersTo
            End Get
        End Property

        Public ReadOnly Property Value As Object
            Get
                Return RefersTo
            End Get
        End Property

        ''' <summary>The range the name refers to (its first area); an error when it refers to no cells.</summary>
        Public ReadOnly Property RefersToRange As Range
            Get
                Dim r = _d.Ranges.FirstOrDefault()
                If r Is Nothing Then Throw New COMException("The name " & Name & " does not refer to a range.")
                Return New Range(_wb.Sheet(r.Worksheet), r.FirstRow.RowNumber, r.FirstColumn.ColumnNumber, r.LastRow.RowNumber, r.LastColumn.ColumnNumber)
            End Get
        End Property

        Public Sub Delete()
            _d.Delete()
        End Sub
    End Class

    ''' <summary>A workbook has one window (there is no screen: it only keeps its state).</summary>
    Public Class Windows
        Implements IEnumerable
        Private ReadOnly _list As New List(Of Window)

        Friend Sub New(wb As Workbook)
            ' The caption is fixed when the workbook is created, so it keeps the old name after
            ' SaveAs; Excel's caption follows the file name.
            _list.Add(New Window With {.Caption = wb.Name})
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _list.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(Index As Object) As Window
            Get
                Return _list(CInt(Index) - 1)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _list.GetEnumerator()
        End Function
    End Class

    Public Class Window
        Public Property Visible As Boolean = True
        Public Property WindowState As XlWindowState = XlWindowState.xlNormal
        Public Property Caption As Object

        Public Function Activate() As Object
            Return True
        End Function
    End Class

    ''' <summary>The sheet's tables.</summary>
    Public Class ListObjects
        Implements IEnumerable
        Private ReadOnly _ws As Worksheet

        Friend Sub New(ws As Worksheet)
            _ws = ws
        End Sub

        Private Function All() As List(Of ListObject)
            Return _ws.Xs.Tables.Select(Function(t) New ListObject(_ws, t)).ToList()
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return All().Count
            End Get
        End Property

        Default Public ReadOnly Property Item(Index As Object) As ListObject
            Get
                If TypeOf Index Is String Then Return All().First(Function(t) String.Equals(t.Name, CStr(Index), StringComparison.OrdinalIgnoreCase))
                Return All()(CInt(Index) - 1)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return All().GetEnumerator()
        End Function
    End Class

    Public Class ListObject
        Private ReadOnly _ws As Worksheet
        Private ReadOnly _t As IXLTable

        Friend Sub New(ws As Worksheet, t As IXLTable)
            _ws = ws : _t = t
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return _t.Name
            End Get
        End Property

        Public ReadOnly Property Range As Range
            Get
                Return New Range(_ws, _t.RangeAddress.FirstAddress.RowNumber, _t.RangeAddress.FirstAddress.ColumnNumber, _t.RangeAddress.LastAddress.RowNumber, _t.RangeAddress.LastAddress.ColumnNumber)
            End Get
        End Property

        ''' <summary>Makes the table (header row included) cover the given range.</summary>
        Public Sub Resize(Range As Range)
            _t.Resize(Range.XRange)
        End Sub
    End Class

    ''' <summary>A range's data validation (list validation is what the program sets).</summary>
    Public Class Validation
        Private ReadOnly _r As Range

        Friend Sub New(r As Range)
            _r = r
        End Sub

        Public Sub Add(Type As Object, Optional AlertStyle As Object = Nothing, Optional [Operator] As Object = Nothing, Optional Formula1 As Object = Nothing, Optional Formula2 As Object = Nothing)
            Dim v = _r.XRange.CreateDataValidation()
            ' Only list validation gets a rule; for other types Operator, Formula1 and Formula2
            ' are ignored, where Excel applies whole-number or decimal limits.
            If CInt(Type) = XlDVType.xlValidateList Then v.List(CStr(Formula1).TrimStart("="c), True)
            If AlertStyle IsNot Nothing Then v.ErrorStyle = If(CInt(AlertStyle) = XlDVAlertStyle.xlValidAlertStop, XLErrorStyle.Stop, If(CInt(AlertStyle) = XlDVAlertStyle.xlValidAlertWarning, XLErrorStyle.Warning, XLErrorStyle.Information))
        End Sub

        Public Sub Delete()
            For Each dv In _r.Sheet.Xs.DataValidations.ToList()
                ' Every rule that touches the range is removed, including on its cells outside the
                ' range; Excel clears validation only from the range's own cells.
                If dv.Ranges.Any(Function(x) x.Intersects(_r.XRange)) Then _r.Sheet.Xs.DataValidations.Delete(dv)
            Next
        End Sub
    End Class

End Namespace
