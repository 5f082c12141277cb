' Sample-site tool (stands in for the map designer's output): writes under <site>/Media the palettes
' Attachments, Doors, Inputs and Outputs (.edp), the map pictures and the map diagrams <MapID>.edd whose
' nodes are named and tagged as the site database's SYMBOL_POSITION_PROPERTY rows, and in Media/Icons
' (where the designer's image tool opens) one blank image.
'   mono MakeSite.exe <site folder> <Site.mdb>
Imports System.Drawing.Imaging
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Data.OleDb

Module MakeSite

    Function Shape(name As String, kind As String, color As Color, x As Single, y As Single, w As Single, h As Single) As Node
        Dim n As FilledShape
        If kind = "ellipse" Then n = New EllipseShape() Else n = New RectangleShape()
        n.Name = name
        n.Size = New SizeF(w, h)
        n.PinPoint = New PointF(x, y)
        n.FillStyle.Color = color
        Return n
    End Function

    Sub SavePalette(folder As String, name As String, ParamArray nodes() As Node)
        Dim pal As New SymbolPalette With {.Name = name}
        For Each n In nodes : pal.AppendChild(n) : Next
        Using fs As New FileStream(Path.Combine(folder, name & ".edp"), FileMode.Create)
            Call New BinaryFormatter().Serialize(fs, pal)
        End Using
    End Sub

    Sub SavePicture(file As String, color As Color, w As Integer, h As Integer)
        Using b As New Bitmap(w, h), g = Graphics.FromImage(b), p As New Pen(Color.Silver)
            g.Clear(color)
            For x = 0 To w Step 50 : g.DrawLine(p, x, 0, x, h) : Next
            For y = 0 To h Step 50 : g.DrawLine(p, 0, y, w, y) : Next
            b.Save(file, ImageFormat.Png)
        End Using
    End Sub

    Function Main(args() As String) As Integer
        Dim site = args(0), db = args(1)
        Dim palettes = Path.Combine(site, "Media", "Palettes"), maps = Path.Combine(site, "Media", "Maps")
        Directory.CreateDirectory(palettes) : Directory.CreateDirectory(maps)

        ' Attachments: the overlays the program appends to a symbol by state, and the symbols of the
        ' kinds that have no palette of their own.
        SavePalette(palettes, "Attachments",
            Shape("Armed", "ellipse", Color.Blue, 0, 0, 8, 8), Shape("Acknowledged", "ellipse", Color.Orange, 0, 0, 8, 8),
            Shape("RelayOn", "ellipse", Color.Green, 0, 0, 8, 8), Shape("RelayAlwaysClosed", "ellipse", Color.DarkGreen, 0, 0, 8, 8),
            Shape("RelayAlwaysOpen", "ellipse", Color.LightGreen, 0, 0, 8, 8), Shape("Forced", "ellipse", Color.Red, 0, 0, 8, 8),
            Shape("LeftOpenTooLong", "ellipse", Color.DarkRed, 0, 0, 8, 8), Shape("CommError", "ellipse", Color.Black, 0, 0, 8, 8),
            Shape("NotActive", "ellipse", Color.Gray, 0, 0, 8, 8), Shape("Controller", "rect", Color.SteelBlue, 0, 0, 40, 30),
            Shape("Camera", "rect", Color.Plum, 0, 0, 30, 20), Shape("Action", "ellipse", Color.Gold, 0, 0, 30, 30),
            Shape("MapLink", "rect", Color.LightSkyBlue, 0, 0, 60, 24), Shape("InputsGroup", "rect", Color.Khaki, 0, 0, 60, 24))
        ' Doors, inputs and outputs: the closed symbol that is placed, and the open one shown over it.
        SavePalette(palettes, "Doors", Shape("Door_CLOSE", "rect", Color.SaddleBrown, 0, 0, 40, 12), Shape("Door_OPEN", "rect", Color.Orange, 0, 0, 40, 12))
        SavePalette(palettes, "Inputs", Shape("Input_CLOSE", "ellipse", Color.MediumSeaGreen, 0, 0, 24, 24), Shape("Input_OPEN", "ellipse", Color.Tomato, 0, 0, 24, 24))
        SavePalette(palettes, "Outputs", Shape("Output_CLOSE", "rect", Color.Coral, 0, 0, 24, 24), Shape("Output_OPEN", "rect", Color.Yellow, 0, 0, 24, 24))
        ' The map designer's other default palettes; GreenController is the networks map's controller.
        SavePalette(palettes, "Cameras", Shape("Camera", "rect", Color.Plum, 0, 0, 30, 20))
        SavePalette(palettes, "Controllers", Shape("Controller", "rect", Color.SteelBlue, 0, 0, 40, 30), Shape("GreenController", "rect", Color.SeaGreen, 0, 0, 40, 30))
        SavePalette(palettes, "Miscellaneous", Shape("Pump", "ellipse", Color.LightGray, 0, 0, 30, 30))

        SavePicture(Path.Combine(maps, "ground.png"), Color.Beige, 800, 600)
        SavePicture(Path.Combine(maps, "first.png"), Color.Lavender, 800, 600)
        Using icon As New Bitmap(32, 32), g = Graphics.FromImage(icon)
            g.Clear(Color.White)
            icon.Save(Path.Combine(Directory.CreateDirectory(Path.Combine(site, "Media", "Icons")).FullName, "Blank.bmp"), ImageFormat.Bmp)
        End Using

        ' One node per placed symbol: the palette symbol's look, the position row's name and tag.
        Dim look As New Dictionary(Of String, Node)
        For Each f In Directory.GetFiles(palettes, "*.edp")
            Using fs = File.OpenRead(f)
                For Each n As Node In CType(New BinaryFormatter().Deserialize(fs), SymbolPalette).Nodes : look(n.Name) = n : Next
            End Using
        Next
        Dim models As New Dictionary(Of Long, Model) From {{1, New Model()}, {2, New Model()}}
        Using cn As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & db)
            cn.Open()
            Dim cmd = cn.CreateCommand()
            cmd.CommandText = "SELECT p.Symbol_Position_Tag_ID, p.Symbol_Positioned_Name, p.Map_ID, s.Name FROM SYMBOL_POSITION_PROPERTY p " &
                              "JOIN SYMBOL_PROPERTY s ON s.Symbol_Tag_ID = p.Symbol_Tag_ID ORDER BY p.Symbol_Position_Tag_ID"
            Dim r = cmd.ExecuteReader(), i = 0
            While r.Read()
                Dim name = CStr(r("Name"))
                If look.ContainsKey(name & "_CLOSE") Then name &= "_CLOSE"
                Dim n = CType(look(name).Clone(), Node)
                n.Name = CStr(r("Symbol_Positioned_Name"))
                n.Tag = CLng(r("Symbol_Position_Tag_ID"))
                n.PinPoint = New PointF(120 + (i Mod 4) * 170, 120 + (i \ 4) * 150)
                models(CLng(r("Map_ID"))).AppendChild(n)
                i += 1
            End While
        End Using
        For Each m In models
            Using fs As New FileStream(Path.Combine(maps, m.Key & ".edd"), FileMode.Create)
                m.Value.Save(fs)
            End Using
        Next
        Return 0
    End Function
End Module
