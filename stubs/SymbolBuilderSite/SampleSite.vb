' Sample site of the symbol builder (stands in for a site's configuration): writes its palettes.
Imports System.Runtime.Serialization.Formatters.Binary
Imports Syncfusion.Windows.Forms.Diagram

''' <summary>
''' Writes the palette files (&lt;Name&gt;.edp, a SymbolPalette through BinaryFormatter, as the builder
''' saves them) of the sample site into the folder given on the command line. The Tag of a symbol
''' is its SYMBOL_PROPERTY row (site.sql); 0 for a symbol with no row.
''' </summary>
Public Module SampleSite

    Sub Main(ByVal args() As String)
        Dim folder As String = args(0)
        WritePalette(folder, "Doors", Door("Door1_OPEN", 1, True), Door("Door1_CLOSE", 2, False))
        WritePalette(folder, "Inputs", Lamp("Input1_OPEN", 3, Color.White), Lamp("Input1_CLOSE", 4, Color.Gray))
        WritePalette(folder, "Outputs", Lamp("Output1_OPEN", 5, Color.Yellow), Lamp("Output1_CLOSE", 6, Color.Olive))
        Dim overlays As New List(Of Node)
        For Each name As String In {"Armed", "RelayOn", "RelayAlwaysOpen", "RelayAlwaysClosed", "Forced", "LeftOpenTooLong", "Acknowledged", "NewAlarm"}
            overlays.Add(Frame(name))
        Next
        WritePalette(folder, "Attachments", overlays.ToArray())
        WritePalette(folder, "Miscellaneous", Lamp("Pump", 0, Color.LightBlue))
        ' A user palette: one symbol, not an open/close pair.
        WritePalette(folder, "Lamps", Lamp("Lamp", 10000, Color.Orange))
    End Sub

    Private Sub WritePalette(ByVal folder As String, ByVal name As String, ByVal ParamArray symbols() As Node)
        Dim palette As New SymbolPalette With {.Name = name}
        For Each symbol As Node In symbols
            palette.AppendChild(symbol)
        Next
        Using stream As New FileStream(Path.Combine(folder, name & ".edp"), FileMode.Create)
            Call New BinaryFormatter().Serialize(stream, palette)
        End Using
    End Sub

    ''' <summary>A door frame with its leaf closed, or swung open.</summary>
    Private Function Door(ByVal name As String, ByVal tag As Long, ByVal isOpen As Boolean) As Node
        Dim symbol As New Group With {.Name = name, .Tag = tag}
        Dim frame As New RectangleShape With {.Size = New SizeF(40, 60), .PinPoint = New PointF(20, 30)}
        frame.FillStyle.Color = Color.BurlyWood
        symbol.AppendChild(frame)
        Dim leaf As New RectangleShape With {.Size = New SizeF(If(isOpen, 10, 32), 52), .PinPoint = New PointF(If(isOpen, 9, 20), 30)}
        leaf.FillStyle.Color = Color.SaddleBrown
        symbol.AppendChild(leaf)
        Return symbol
    End Function

    Private Function Lamp(ByVal name As String, ByVal tag As Long, ByVal fill As Color) As Node
        Dim symbol As New EllipseShape With {.Name = name, .Tag = tag, .Size = New SizeF(40, 40), .PinPoint = New PointF(20, 20)}
        symbol.FillStyle.Color = fill
        Return symbol
    End Function

    Private Function Frame(ByVal name As String) As Node
        Dim overlay As New RectangleShape With {.Name = name, .Tag = 0L, .Size = New SizeF(50, 70), .PinPoint = New PointF(25, 35)}
        overlay.FillStyle.Color = Color.Transparent
        overlay.LineStyle.LineColor = Color.Red
        Return overlay
    End Function
End Module
