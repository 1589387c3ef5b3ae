Imports System.Globalization

Namespace Global.RevitDevTools

    ''' <summary>
    ''' A small DXF writer (AutoCAD 2000 text format, AC1015): the lines of a file that holds LINE and MTEXT
    ''' entities on layer 0, in inches. Each entity gets the handle it is given (hexadecimal); the caller
    ''' counts them from 1. Colours are AutoCAD colour numbers; the line weights are told apart by colour.
    ''' </summary>
    Public Module DXF2K

        Public Const CADThinLineColor As Integer = 7
        Public Const CADMediumLineColor As Integer = 2
        Public Const CADThickLineColor As Integer = 4

        Private Function N(ByVal Value As Double) As String
            Return Value.ToString("0.########", CultureInfo.InvariantCulture)
        End Function

        ''' <summary>The header (version, inch units, a handle seed above any entity's) and the start of ENTITIES.</summary>
        Public Function StartDXF2KFile() As List(Of String)
            Return New List(Of String) From {"0", "SECTION", "2", "HEADER", "9", "$ACADVER", "1", "AC1015", "9", "$DWGCODEPAGE", "3", "ANSI_1252",
                "9", "$INSUNITS", "70", "1", "9", "$HANDSEED", "5", "FFFFFF", "0", "ENDSEC", "0", "SECTION", "2", "ENTITIES"}
        End Function

        Public Function EndDXF2KFile() As List(Of String)
            Return New List(Of String) From {"0", "ENDSEC", "0", "EOF"}
        End Function

        ''' <summary>A LINE in the given colour number (7 when empty) on the given layer (0 when empty).</summary>
        Public Function DXF2KLine(ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double, ByVal LineColor As String,
                                  ByVal LayerName As String, ByVal Handle As Long) As List(Of String)
            Return New List(Of String) From {"0", "LINE", "5", Hex(Handle), "100", "AcDbEntity", "8", If(LayerName = "", "0", LayerName),
                "62", If(IsNumeric(LineColor), LineColor, CStr(CADThinLineColor)), "100", "AcDbLine",
                "10", N(X1), "20", N(Y1), "30", "0", "11", N(X2), "21", N(Y2), "31", "0"}
        End Function

        ''' <summary>
        ''' A cell's edges: X, Y its lower left corner, then its height and width; the edge codes top, bottom,
        ''' left, right (1 thin, 2 medium, 3 thick, 4 double drawn as thin, 0 none) pick the colour: thin in
        ''' LineColor (7 when empty), medium and thick in CADMediumLineColor and CADThickLineColor. The four
        ''' edges take handles Handle + 1 to Handle + 4 (Handle is the caller's last one). The fill colour is not drawn.
        ''' </summary>
        Public Function DxfCell2K(ByVal X As Double, ByVal Y As Double, ByVal Height As Double, ByVal Width As Double, ByVal FillColor As String,
                                  ByVal LineColor As String, ByVal TopCode As Integer, ByVal BottomCode As Integer, ByVal LeftCode As Integer,
                                  ByVal RightCode As Integer, ByVal Handle As Long) As List(Of String)
            Dim Lines As New List(Of String)
            Dim Edges = {Tuple.Create(TopCode, X, Y + Height, X + Width, Y + Height), Tuple.Create(BottomCode, X, Y, X + Width, Y),
                         Tuple.Create(LeftCode, X, Y, X, Y + Height), Tuple.Create(RightCode, X + Width, Y, X + Width, Y + Height)}
            For i = 0 To 3
                Dim Code = Edges(i).Item1
                If Code < 1 Or Code > 4 Then Continue For
                Dim Color As String = If(Code = 2, CStr(CADMediumLineColor), If(Code = 3, CStr(CADThickLineColor), LineColor))
                Lines.AddRange(DXF2KLine(Edges(i).Item2, Edges(i).Item3, Edges(i).Item4, Edges(i).Item5, Color, "", Handle + 1 + i))
            Next
            Return Lines
        End Function

        ''' <summary>
        ''' An MTEXT whose top edge is at X, Y: TextHeight the letters' height, Width the box width, Justification
        ''' the cell's code (1-9; its left, right or centre part sets the attachment point), Rotation in
        ''' degrees. Text over 250 characters is split as the format asks.
        ''' </summary>
        Public Function DXF2KMText(ByVal X As Double, ByVal Y As Double, ByVal TextHeight As Double, ByVal Width As Double, ByVal Justification As Integer,
                                   ByVal Rotation As Double, ByVal Text As String, ByVal Handle As Long) As List(Of String)
            Dim Lines As New List(Of String) From {"0", "MTEXT", "5", Hex(Handle), "100", "AcDbEntity", "8", "0", "100", "AcDbMText",
                "10", N(X), "20", N(Y), "30", "0", "40", N(TextHeight), "41", N(Math.Max(Width, 0)), "71", CStr({1, 3, 2}((Math.Max(Justification, 1) - 1) Mod 3)), "72", "1"}
            Do While Text.Length > 250
                Lines.AddRange({"3", Text.Substring(0, 250)})
                Text = Text.Substring(250)
            Loop
            Lines.AddRange({"1", Text, "50", N(Rotation * Math.PI / 180)})
            Return Lines
        End Function

    End Module

End Namespace
