''' <summary>
''' The DXF (AutoCAD 2000 text format) pieces DraftXL writes a drawing with: header, entities (one group code and
''' one value per line) and end. Coordinates are drawing inches; each entity gets the handle of its counter.
''' </summary>
Public Module DXF2KFunctions
    ''' <summary>Colour numbers (AutoCAD colour index) that stand for the medium and thick pen weights.</summary>
    Public Const CADMediumLineColor As String = "2"
    Public Const CADThickLineColor As String = "1"

    Private Function Num(ByVal Value As Double) As String
        Return Value.ToString("0.######", Globalization.CultureInfo.InvariantCulture)
    End Function

    Public Function StartDXF2KFile() As String()
        Return {"0", "SECTION", "2", "HEADER", "9", "$ACADVER", "1", "AC1015", "0", "ENDSEC", "0", "SECTION", "2", "ENTITIES"}
    End Function

    Public Function EndDXF2KFile() As String()
        Return {"0", "ENDSEC", "0", "EOF"}
    End Function

    Public Function DXF2KLine(ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double, ByVal Color As String, ByVal Layer As String, ByVal Handle As Long) As String()
        Return {"0", "LINE", "5", Hex(Handle), "8", If(Layer = "", "0", Layer), "62", Color,
                "10", Num(X1), "20", Num(Y1), "30", "0", "11", Num(X2), "21", Num(Y2), "31", "0"}
    End Function

    ''' <summary>
    ''' A filled cell: a SOLID over the rectangle from (X, Y) (bottom left) Height up and Width across, in the cell's
    ''' Excel colour (red + green * 256 + blue * 65536) as a true colour. The flags of the cell are not drawn here.
    ''' </summary>
    Public Function DxfCell2K(ByVal X As Double, ByVal Y As Double, ByVal Height As Double, ByVal Width As Double, ByVal ExcelColor As String, ByVal LineWeight As String,
                              ByVal bFill As Integer, ByVal bAddDetailLines As Integer, ByVal bShowMtext As Integer, ByVal bIsBlackText As Integer, ByVal Handle As Long) As String()
        Dim Rgb As Long = CLng(Val(ExcelColor))
        Dim TrueColor As Long = (Rgb And 255) * 65536 + (Rgb And 65280) + (Rgb And 16711680) \ 65536
        Return {"0", "SOLID", "5", Hex(Handle + 1), "8", "0", "420", CStr(TrueColor),
                "10", Num(X), "20", Num(Y), "30", "0", "11", Num(X + Width), "21", Num(Y), "31", "0",
                "12", Num(X), "22", Num(Y + Height), "32", "0", "13", Num(X + Width), "23", Num(Y + Height), "33", "0"}
    End Function

    ''' <summary>
    ''' Multiline text at (X, Y) with its height and box width; Justification is DraftXL's code (1, 4, 7 left; 2, 5, 8
    ''' right; 3, 6, 9 centre; by rows top, middle, bottom), written as the DXF attachment point.
    ''' </summary>
    Public Function DXF2KMText(ByVal X As Double, ByVal Y As Double, ByVal Height As Double, ByVal Width As Double, ByVal Justification As Integer, ByVal Rotation As Double, ByVal Text As String, ByVal Handle As Long) As String()
        Dim Row As Integer = (Justification - 1) \ 3, Column As Integer = (Justification - 1) Mod 3
        Return {"0", "MTEXT", "5", Hex(Handle), "8", "0", "10", Num(X), "20", Num(Y), "30", "0", "40", Num(Height), "41", Num(Width),
                "71", CStr(Row * 3 + {1, 3, 2}(Column)), "50", Num(Rotation), "1", Text}
    End Function
End Module
