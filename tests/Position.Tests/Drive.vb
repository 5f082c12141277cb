Imports System.Reflection
Imports Syncfusion.Windows.Forms.Diagram

''' <summary>What the user does, done on the program's own windows: answering a modal window, the
''' mouse and keys on a map, a drop from a palette; and reading the site database with sqlite3.</summary>
Module Drive

    ''' <summary>Runs the action on the next shown window the test picks (a dialog or message box), from inside its modal loop.</summary>
    Sub WhenShown(pick As Func(Of Form, Boolean), action As Action(Of Form))
        Dim timer As New Timer With {.Interval = 20}
        AddHandler timer.Tick, Sub()
                                   For Each f As Form In Application.OpenForms
                                       If f.Visible AndAlso pick(f) Then
                                           timer.Stop() : timer.Dispose()
                                           action(f)
                                           Return
                                       End If
                                   Next
                               End Sub
        timer.Start()
    End Sub

    ''' <summary>Answers the next message box.</summary>
    Sub Answer(result As DialogResult)
        WhenShown(Function(f) f.GetType().Name = "MessageBoxForm", Sub(f) f.DialogResult = result)
    End Sub

    ''' <summary>A control of a form by its name.</summary>
    Function Find(Of T As Control)(root As Control, name As String) As T
        Return CType(root.Controls.Find(name, True).Single(), T)
    End Function

    Private Sub Raise(target As Object, method As String, args As EventArgs)
        target.GetType().GetMethod(method, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(target, {args})
    End Sub

    ''' <summary>The mouse at a point of the map (model coordinates): a move, or a press and release.</summary>
    Sub Mouse(diagram As Controls.Diagram, kind As String, at As PointF, Optional button As MouseButtons = MouseButtons.None)
        Dim p = diagram.ModelToClient(at)
        Raise(diagram, "OnMouse" & kind, New MouseEventArgs(button, 1, CInt(p.X), CInt(p.Y), 0))
    End Sub

    Sub Drag(diagram As Controls.Diagram, from As PointF, [to] As PointF)
        Mouse(diagram, "Down", from, MouseButtons.Left)
        Mouse(diagram, "Move", [to], MouseButtons.Left)
        Mouse(diagram, "Up", [to], MouseButtons.Left)
    End Sub

    ''' <summary>The Delete key on the map.</summary>
    Sub DeleteKey(diagram As Controls.Diagram)
        Raise(diagram, "OnPreviewKeyDown", New PreviewKeyDownEventArgs(Keys.Delete))
        Raise(diagram, "OnKeyDown", New KeyEventArgs(Keys.Delete))
    End Sub

    ''' <summary>Drops a palette symbol on the map at a point (model coordinates), as a drag from the palette ends.</summary>
    Function DropSymbol(main As Samples.DiagramTool.frmMain, palette As String, symbol As String, diagram As Controls.Diagram, at As PointF) As Node
        Dim source As Node = DDSPalette.GetPaletteByName(palette, main.PaletteGroupBar1).Nodes.Cast(Of Node)().First(Function(n) n.Name = symbol)
        Dim screen = diagram.PointToScreen(Point.Round(diagram.ModelToClient(at)))
        Dim data As New DataObject(GetType(Controls.PaletteSymbolData).FullName, New Controls.PaletteSymbolData(source))
        Raise(diagram, "OnDragDrop", New DragEventArgs(data, 0, screen.X, screen.Y, DragDropEffects.Copy, DragDropEffects.Copy))
        Return diagram.Model.Nodes.Cast(Of Node)().Last()
    End Function

    ''' <summary>Selects the node (as a click on it does) and leaves the mouse over it.</summary>
    Sub SelectNode(diagram As Controls.Diagram, ParamArray nodes As Node())
        diagram.Controller.SelectionList.Clear()
        For Each n In nodes
            diagram.Controller.SelectionList.Add(n)
        Next
        Mouse(diagram, "Move", nodes(0).PinPoint)
    End Sub

    ''' <summary>One query's answer from the site database, rows on lines, columns split by |.</summary>
    Function Sql(site As SampleSite, query As String) As String
        Return SiteFiles.Query(Path.Combine(site.DbsFolder, "Site.mdb"), query)
    End Function

    ''' <summary>The nodes of a saved map file, as names and tags.</summary>
    Function SavedMap(site As SampleSite, mapID As Integer) As String()
        Using diagram As New Controls.Diagram
            diagram.LoadBinary(Path.Combine(site.DbsFolder, "Media", "Maps", mapID & ".edd"))
            Return diagram.Model.Nodes.Cast(Of Node)().Select(Function(n) n.Name & "=" & If(n.Tag, "").ToString()).ToArray()
        End Using
    End Function
End Module
