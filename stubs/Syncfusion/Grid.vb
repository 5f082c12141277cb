' Stand-in for the Syncfusion WinForms libraries (not the vendor's code): types and members written from this project's callers.
' Grouping grid: a DataGridView showing a list of objects as records, with columns from the table descriptor, sorting and find.
Imports System.Text.RegularExpressions

Namespace Syncfusion.Grouping
    ''' <summary>One object of the grid's data source.</summary>
    Public Class Record
        Private ReadOnly _table As Table
        Private ReadOnly _data As Object
        Public Sub New()
        End Sub
        Friend Sub New(table As Table, data As Object)
            _table = table
            _data = data
        End Sub
        ''' <summary>The object the record shows.</summary>
        Public Function GetData() As Object
            Return _data
        End Function
        ''' <summary>Value of a field: a column name (its mapping name is read) or a property name of the object.</summary>
        Public Function GetValue(fieldName As String) As Object
            If _data Is Nothing Then Return Nothing
            Dim prop = fieldName
            If _table IsNot Nothing AndAlso _table.Descriptor IsNot Nothing Then
                Dim i = _table.Descriptor.Columns.IndexOf(fieldName)
                If i >= 0 AndAlso Not String.IsNullOrEmpty(_table.Descriptor.Columns(i).MappingName) Then prop = _table.Descriptor.Columns(i).MappingName
            End If
            Return ReadMember(_data, prop)
        End Function
        Friend Shared Function ReadMember(data As Object, name As String) As Object
            If data Is Nothing OrElse String.IsNullOrEmpty(name) Then Return Nothing
            Dim pd = TypeDescriptor.GetProperties(data).Find(name, True)
            If pd IsNot Nothing Then Return pd.GetValue(data)
            Dim f = data.GetType().GetField(name, Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.IgnoreCase)
            If f IsNot Nothing Then Return f.GetValue(data)
            If TypeOf data Is DataRowView Then Return CType(data, DataRowView)(name)
            Return Nothing
        End Function
        Public Sub SetCurrent()
            If _table IsNot Nothing Then _table.SetCurrent(Me)
        End Sub
    End Class
    Public Class RecordsCollection
        Inherits CollectionBase
        Default Public ReadOnly Property Item(index As Integer) As Record
            Get
                Return CType(List(index), Record)
            End Get
        End Property
        Public Function IndexOf(r As Record) As Integer
            Return List.IndexOf(r)
        End Function
        Friend Sub AddInternal(r As Record)
            InnerList.Add(r)
        End Sub
        Friend Sub ClearInternal()
            InnerList.Clear()
        End Sub
    End Class
    ''' <summary>The grid's rows: row 0 is the column header, record i is row i + 1.</summary>
    Public Class DisplayElementsCollection
        Inherits CollectionBase
        Private ReadOnly _table As Table
        Public Sub New()
        End Sub
        Friend Sub New(table As Table)
            _table = table
        End Sub
        Public Function IndexOf(r As Record) As Integer
            If _table Is Nothing Then Return List.IndexOf(r)
            Dim i = _table.Records.IndexOf(r)
            Return If(i < 0, -1, i + 1)
        End Function
    End Class
    Public Class Table
        Private ReadOnly _records As New RecordsCollection
        Private ReadOnly _selected As New RecordsCollection
        Private ReadOnly _display As DisplayElementsCollection
        Private _current As Record
        Friend Descriptor As Syncfusion.Windows.Forms.Grid.Grouping.GridTableDescriptor
        Friend Event CurrentChanged(r As Record)
        Public Sub New()
            _display = New DisplayElementsCollection(Me)
        End Sub
        Public ReadOnly Property Records As RecordsCollection
            Get
                Return _records
            End Get
        End Property
        ''' <summary>The records after filtering (no filter: all records, in display order).</summary>
        Public ReadOnly Property FilteredRecords As RecordsCollection
            Get
                ' This stub has no record filters, so this is the very same collection as Records;
                ' in Syncfusion it holds only the records that pass the table's filters.
                Return _records
            End Get
        End Property
        Public ReadOnly Property SelectedRecords As RecordsCollection
            Get
                Return _selected
            End Get
        End Property
        Public ReadOnly Property DisplayElements As DisplayElementsCollection
            Get
                Return _display
            End Get
        End Property
        Public ReadOnly Property CurrentRecord As Record
            Get
                Return _current
            End Get
        End Property
        Friend Sub SetCurrent(r As Record)
            _current = r
            _selected.ClearInternal()
            If r IsNot Nothing Then _selected.AddInternal(r)
            RaiseEvent CurrentChanged(r)
        End Sub
        Friend Sub SetCurrentQuiet(r As Record)
            _current = r
            _selected.ClearInternal()
            If r IsNot Nothing Then _selected.AddInternal(r)
        End Sub
    End Class
End Namespace
Namespace Syncfusion.Windows.Forms.Grid
    Public Enum GridBorderStyle
        None
        Solid
        Etched
    End Enum
    Public Enum GridBorderWeight
        Thin
        Medium
    End Enum
    Public Enum GridVisualStyles
        SystemTheme
        Office2007Blue
    End Enum
    Public Enum GridDropDownStyle
        [Default]
        Exclusive
    End Enum
    <Flags>
    Public Enum GridFindTextOptions
        None = 0
        MatchCase = 1
        ''' <summary>Search only the current cell's column.</summary>
        ColumnOnly = 16
    End Enum
    <Flags>
    Public Enum GridSelectionFlags
        None = 0
        Row = 1
        AlphaBlend = 2
    End Enum
    Public Class GridBorder
        Public Sub New(style As GridBorderStyle, color As Color)
            Me.Style = style : Me.Color = color
        End Sub
        Public Sub New(style As GridBorderStyle, color As Color, weight As GridBorderWeight)
            ' This stub drops the weight and keeps no Weight property, unlike Syncfusion's
            ' GridBorder, which stores the border weight it is given.
            Me.New(style, color)
        End Sub
        Public ReadOnly Property Style As GridBorderStyle
        Public ReadOnly Property Color As Color
    End Class
    Public Class GridFontInfo
        Public Property Facename As String
    End Class
    Public Class GridStyleInfo
        Public Property AutoSize As Boolean
        Public Property AllowEnter As Boolean
        Public Property Enabled As Boolean = True
        Public Property TextColor As Color
        Public Property BackColor As Color
        Public Property DropDownStyle As GridDropDownStyle
        Public ReadOnly Property Font As New GridFontInfo
    End Class
    ''' <summary>The current cell of the grid: row (record index + 1) and column (visible column index + 1).</summary>
    Public Class GridCurrentCell
        Private ReadOnly _grid As Grouping.GridGroupingControl
        Public Sub New()
        End Sub
        Friend Sub New(grid As Grouping.GridGroupingControl)
            _grid = grid
        End Sub
        Friend _row As Integer = -1
        Friend _col As Integer = -1
        Public ReadOnly Property RowIndex As Integer
            Get
                Return _row
            End Get
        End Property
        Public ReadOnly Property ColIndex As Integer
            Get
                Return _col
            End Get
        End Property
        Public Function MoveTo(rowIndex As Integer, colIndex As Integer) As Boolean
            If _grid Is Nothing Then Return False
            Return _grid.MoveCurrentCell(rowIndex, colIndex)
        End Function
        Public Sub Activate(rowIndex As Integer, colIndex As Integer)
            MoveTo(rowIndex, colIndex)
        End Sub
    End Class
    Public Class GridFindReplaceEventArgs
        Inherits EventArgs
        Public Sub New(text As String, replaceText As String, options As GridFindTextOptions, range As Object)
            Me.Text = text : Me.Options = options : Me.Range = range
        End Sub
        Public ReadOnly Property Text As String
        Public ReadOnly Property Options As GridFindTextOptions
        Public ReadOnly Property Range As Object
    End Class
    ''' <summary>Finds a cell whose whole text equals the searched text, from the current row on (wrapping).</summary>
    Public Class GridFindReplaceDialogSink
        Private ReadOnly _grid As Grouping.GridGroupingControl
        Public Sub New(grid As Object)
            If TypeOf grid Is Grouping.GridTableControl Then
                _grid = CType(grid, Grouping.GridTableControl).Owner
            Else
                _grid = TryCast(grid, Grouping.GridGroupingControl)
            End If
        End Sub
        ''' <summary>Returns the found record (and makes it current), or Nothing.</summary>
        Public Function Find(e As GridFindReplaceEventArgs) As Object
            If _grid Is Nothing OrElse e Is Nothing Then Return Nothing
            Return _grid.FindText(e.Text, e.Options)
        End Function
    End Class
    Public Class GridModelOptions
        Public Property DefaultGridBorderStyle As GridBorderStyle
    End Class
    Public Class GridModelProperties
        Public Property GridLineColor As Color
    End Class
    Public Class GridModel
        Public ReadOnly Property Options As New GridModelOptions
        Public ReadOnly Property Properties As New GridModelProperties
        Public ReadOnly Property TableStyle As New GridStyleInfo
    End Class
End Namespace
Namespace Syncfusion.Windows.Forms.Grid.Grouping
    Public Enum GridListBoxSelectionColorOptions
        None
        RowHeaderAndTextColor
    End Enum
    Public Class GridAppearance
        Public ReadOnly Property AnyCell As New Syncfusion.Windows.Forms.Grid.GridStyleInfo
        Public ReadOnly Property AnyHeaderCell As New Syncfusion.Windows.Forms.Grid.GridStyleInfo
        Public ReadOnly Property ColumnHeaderCell As New Syncfusion.Windows.Forms.Grid.GridStyleInfo
        Public ReadOnly Property AnyRecordFieldCell As New Syncfusion.Windows.Forms.Grid.GridStyleInfo
        Public ReadOnly Property AddNewRecordFieldCell As New Syncfusion.Windows.Forms.Grid.GridStyleInfo
    End Class
    Public Class GridColumnDescriptor
        Friend Owner As GridTableDescriptor
        Private _headerText As String
        Public Sub New()
        End Sub
        Public Property Name As String
        Public Property MappingName As String
        Public Property HeaderText As String
            Get
                Return If(_headerText, If(Name, MappingName))
            End Get
            Set(value As String)
                _headerText = value
                If Owner IsNot Nothing Then Owner.OnChanged(False)
            End Set
        End Property
        Public Property [ReadOnly] As Boolean
        Public Property Width As Integer = -1
        Public ReadOnly Property Appearance As New GridAppearance
    End Class
    Public Class GridColumnDescriptorCollection
        Inherits CollectionBase
        Friend Owner As GridTableDescriptor
        Public Sub AddRange(cols As GridColumnDescriptor())
            For Each c In cols : List.Add(c) : Next
        End Sub
        Public Function Add(c As GridColumnDescriptor) As Integer
            Return List.Add(c)
        End Function
        Public Function IndexOf(name As String) As Integer
            For i = 0 To List.Count - 1
                If CType(List(i), GridColumnDescriptor).Name = name Then Return i
            Next
            Return -1
        End Function
        Default Public ReadOnly Property Item(index As Integer) As GridColumnDescriptor
            Get
                Return CType(List(index), GridColumnDescriptor)
            End Get
        End Property
        Default Public ReadOnly Property Item(name As String) As GridColumnDescriptor
            Get
                Dim i = IndexOf(name)
                Return If(i < 0, Nothing, Item(i))
            End Get
        End Property
        Protected Overrides Sub OnInsertComplete(index As Integer, value As Object)
            CType(value, GridColumnDescriptor).Owner = Owner
            If Owner IsNot Nothing Then Owner.OnChanged(False)
        End Sub
        Protected Overrides Sub OnRemoveComplete(index As Integer, value As Object)
            If Owner IsNot Nothing Then Owner.OnChanged(False)
        End Sub
    End Class
    Public Class GridVisibleColumnDescriptor
        Public Sub New(name As String)
            Me.Name = name
        End Sub
        Public Property Name As String
    End Class
    Public Class GridVisibleColumnDescriptorCollection
        Inherits CollectionBase
        Friend Owner As GridTableDescriptor
        Public Sub AddRange(cols As GridVisibleColumnDescriptor())
            For Each c In cols : List.Add(c) : Next
        End Sub
        Public Function IndexOf(name As String) As Integer
            For i = 0 To List.Count - 1
                If CType(List(i), GridVisibleColumnDescriptor).Name = name Then Return i
            Next
            Return -1
        End Function
        Public Sub Insert(index As Integer, name As String)
            List.Insert(Math.Max(0, Math.Min(index, List.Count)), New GridVisibleColumnDescriptor(name))
        End Sub
        Public Sub Add(name As String)
            List.Add(New GridVisibleColumnDescriptor(name))
        End Sub
        Public Sub Remove(name As String)
            Dim i = IndexOf(name)
            If i >= 0 Then List.RemoveAt(i)
        End Sub
        Default Public ReadOnly Property Item(index As Integer) As GridVisibleColumnDescriptor
            Get
                Return CType(List(index), GridVisibleColumnDescriptor)
            End Get
        End Property
        Protected Overrides Sub OnInsertComplete(index As Integer, value As Object)
            If Owner IsNot Nothing Then Owner.OnChanged(False)
        End Sub
        Protected Overrides Sub OnRemoveComplete(index As Integer, value As Object)
            If Owner IsNot Nothing Then Owner.OnChanged(False)
        End Sub
        Protected Overrides Sub OnClearComplete()
            If Owner IsNot Nothing Then Owner.OnChanged(False)
        End Sub
    End Class
    Public Class GridSortColumnDescriptor
        Friend Owner As GridTableDescriptor
        Private _name As String
        Private _direction As ListSortDirection
        Public Sub New()
        End Sub
        Public Sub New(name As String, direction As ListSortDirection)
            _name = name : _direction = direction
        End Sub
        Public Property Name As String
            Get
                Return _name
            End Get
            Set(value As String)
                _name = value
                If Owner IsNot Nothing Then Owner.OnChanged(True)
            End Set
        End Property
        Public Property SortDirection As ListSortDirection
            Get
                Return _direction
            End Get
            Set(value As ListSortDirection)
                _direction = value
                If Owner IsNot Nothing Then Owner.OnChanged(True)
            End Set
        End Property
    End Class
    Public Class GridSortColumnDescriptorCollection
        Inherits CollectionBase
        Friend Owner As GridTableDescriptor
        Default Public ReadOnly Property Item(index As Integer) As GridSortColumnDescriptor
            Get
                Return CType(List(index), GridSortColumnDescriptor)
            End Get
        End Property
        Public Function Add(c As GridSortColumnDescriptor) As Integer
            Return List.Add(c)
        End Function
        Public Function Add(name As String, direction As ListSortDirection) As Integer
            Return List.Add(New GridSortColumnDescriptor(name, direction))
        End Function
        Protected Overrides Sub OnInsertComplete(index As Integer, value As Object)
            CType(value, GridSortColumnDescriptor).Owner = Owner
            If Owner IsNot Nothing Then Owner.OnChanged(True)
        End Sub
        Protected Overrides Sub OnRemoveComplete(index As Integer, value As Object)
            If Owner IsNot Nothing Then Owner.OnChanged(True)
        End Sub
        Protected Overrides Sub OnClearComplete()
            If Owner IsNot Nothing Then Owner.OnChanged(True)
        End Sub
    End Class
    Public Class GridConditionalFormatDescriptor
        Public Property Name As String
        ''' <summary>Form "[Field] = 'value'" (the only form used).</summary>
        Public Property Expression As String
        Public ReadOnly Property Appearance As New GridAppearance
        Friend Function Matches(r As Syncfusion.Grouping.Record) As Boolean
            If String.IsNullOrEmpty(Expression) Then Return False
            ' Only an expression of exactly the form [Field] = 'value' is recognised here,
            ' compared with the field value's ToString text; any other expression never matches,
            ' whereas Syncfusion evaluates its full expression syntax, including operators such as
            ' LIKE, AND and OR.
            Dim m = Regex.Match(Expression, "^\s*\[(?<f>[^\]]+)\]\s*=\s*'(?<v>[^']*)'\s*$")
            If Not m.Success Then Return False
            Dim v = r.GetValue(m.Groups("f").Value)
            Return v IsNot Nothing AndAlso v.ToString() = m.Groups("v").Value
        End Function
    End Class
    Public Class GridConditionalFormatDescriptorCollection
        Inherits CollectionBase
        Public Function Add(d As GridConditionalFormatDescriptor) As Integer
            Return List.Add(d)
        End Function
        Default Public ReadOnly Property Item(index As Integer) As GridConditionalFormatDescriptor
            Get
                Return CType(List(index), GridConditionalFormatDescriptor)
            End Get
        End Property
    End Class
    Public Class GridTableOptions
        Public Property AllowDragColumns As Boolean
        Public Property AllowDropDownCell As Boolean
        Public Property AllowMultiColumnSort As Boolean
        Public Property AllowSelection As Syncfusion.Windows.Forms.Grid.GridSelectionFlags
        Public Property DrawTextWithGdiInterop As Boolean
        ''' <summary>
        ''' This is stored only. The grid here always keeps MultiSelect off and selects one row, so
        ''' SelectedRecords never holds more than the current record. Syncfusion honours multi-row
        ''' selection modes.
        ''' </summary>
        Public Property ListBoxSelectionMode As SelectionMode
        Public Property ListBoxSelectionColorOptions As GridListBoxSelectionColorOptions
        Public Property ListBoxSelectionOutlineBorder As Syncfusion.Windows.Forms.Grid.GridBorder
        Public Property SelectionBackColor As Color
        Public Property SelectionTextColor As Color
        Public Property ShowTableRowHeaderAsCoveredRange As Boolean
        ''' <summary>
        ''' This is stored only. The stub draws plain DataGridView cells, so no visual style
        ''' applies, unlike Syncfusion, where this setting changes how the grid is drawn.
        ''' </summary>
        Public Property GridVisualStyles As Syncfusion.Windows.Forms.Grid.GridVisualStyles
        Public Property GridLineBorder As Syncfusion.Windows.Forms.Grid.GridBorder
        Public Property TreeLineBorder As Syncfusion.Windows.Forms.Grid.GridBorder
    End Class
    Public Class GridTableDescriptor
        Friend Owner As GridGroupingControl
        Private ReadOnly _columns As New GridColumnDescriptorCollection
        Private ReadOnly _visible As New GridVisibleColumnDescriptorCollection
        Private ReadOnly _sorted As New GridSortColumnDescriptorCollection
        Public Sub New()
            _columns.Owner = Me : _visible.Owner = Me : _sorted.Owner = Me
        End Sub
        Public Property AllowEdit As Boolean
        Public Property AllowNew As Boolean
        Public Property AllowRemove As Boolean
        Public Property ForceEmptyRelations As Boolean
        Public ReadOnly Property Appearance As New GridAppearance
        Public ReadOnly Property Columns As GridColumnDescriptorCollection
            Get
                Return _columns
            End Get
        End Property
        Public ReadOnly Property VisibleColumns As GridVisibleColumnDescriptorCollection
            Get
                Return _visible
            End Get
        End Property
        Public ReadOnly Property SortedColumns As GridSortColumnDescriptorCollection
            Get
                Return _sorted
            End Get
        End Property
        Public ReadOnly Property ConditionalFormats As New GridConditionalFormatDescriptorCollection
        Public ReadOnly Property TableOptions As New GridTableOptions
        ''' <summary>Index of a column (by name) in Columns.</summary>
        Public Function NameToField(name As String) As Integer
            Return Columns.IndexOf(name)
        End Function
        ''' <summary>Grid column index of a field: its place among the visible columns + 1 (column 0 is the row header); -1 when hidden.</summary>
        Public Function FieldToColIndex(field As Integer) As Integer
            If field < 0 OrElse field >= Columns.Count Then Return -1
            Dim i = VisibleColumns.IndexOf(Columns(field).Name)
            Return If(i < 0, -1, i + 1)
        End Function
        ''' <summary>Names of the shown columns: VisibleColumns, or all Columns when none is listed.</summary>
        Friend Function ShownColumns() As List(Of String)
            If _visible.Count > 0 Then Return Enumerable.Range(0, _visible.Count).Select(Function(i) _visible(i).Name).ToList()
            Return Enumerable.Range(0, _columns.Count).Select(Function(i) _columns(i).Name).ToList()
        End Function
        Friend Sub OnChanged(resort As Boolean)
            If Owner IsNot Nothing Then Owner.OnDescriptorChanged(resort)
        End Sub
    End Class
    Public Class GridTopLevelGroupOptions
        Friend Owner As GridGroupingControl
        Private _showCaption As Boolean
        Private _caption As String
        Public Property ShowAddNewRecordBeforeDetails As Boolean
        Public Property ShowCaption As Boolean
            Get
                Return _showCaption
            End Get
            Set(value As Boolean)
                _showCaption = value
                If Owner IsNot Nothing Then Owner.UpdateCaption()
            End Set
        End Property
        Public Property CaptionText As String
            Get
                Return _caption
            End Get
            Set(value As String)
                _caption = value
                If Owner IsNot Nothing Then Owner.UpdateCaption()
            End Set
        End Property
    End Class

    ''' <summary>The grid part of the grouping control (a DataGridView).</summary>
    Public Class GridTableControl
        Inherits System.Windows.Forms.DataGridView
        Friend Owner As GridGroupingControl
        Public Sub New()
            ' Editing, adding and deleting rows are always off in this stub, whatever AllowEdit,
            ' AllowNew and AllowRemove say. Syncfusion lets the user edit cells and add or remove
            ' records as those options allow.
            Me.ReadOnly = True
            AllowUserToAddRows = False
            AllowUserToDeleteRows = False
            AllowUserToResizeRows = False
            SelectionMode = DataGridViewSelectionMode.FullRowSelect
            MultiSelect = False
            RowHeadersWidth = 24
            BackgroundColor = SystemColors.Window
        End Sub
        Public Property TableDescriptor As GridTableDescriptor
            Get
                Return If(Owner Is Nothing, Nothing, Owner.TableDescriptor)
            End Get
            Set(value As GridTableDescriptor)
            End Set
        End Property
        Public Shadows ReadOnly Property CurrentCell As Syncfusion.Windows.Forms.Grid.GridCurrentCell
            Get
                Return If(Owner Is Nothing, Nothing, Owner.CurrentCellInfo)
            End Get
        End Property
        Public ReadOnly Property HasControlFocus As Boolean
            Get
                Return ContainsFocus
            End Get
        End Property
        Friend UserSelecting As Boolean
        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            UserSelecting = True
            Try
                MyBase.OnMouseDown(e)
            Finally
                UserSelecting = False
            End Try
            If Owner IsNot Nothing Then Owner.OnTableMouseDown(e)
        End Sub
        Protected Overrides Function ProcessDataGridViewKey(e As KeyEventArgs) As Boolean
            UserSelecting = True
            Try
                Return MyBase.ProcessDataGridViewKey(e)
            Finally
                UserSelecting = False
            End Try
        End Function
        Protected Overrides Sub OnHandleCreated(e As EventArgs)
            MyBase.OnHandleCreated(e)
            If Owner IsNot Nothing Then BeginInvoke(New MethodInvoker(AddressOf Owner.ShowCurrent))
        End Sub
    End Class

    ''' <summary>A grid of records from a list (DataSource), columns from TableDescriptor, sorting by clicking headers.</summary>
    Public Class GridGroupingControl
        Inherits System.Windows.Forms.Control
        Implements ISupportInitialize
        Private ReadOnly _descriptor As New GridTableDescriptor
        Private ReadOnly _table As New Syncfusion.Grouping.Table
        Private ReadOnly _tableControl As New GridTableControl
        Private ReadOnly _caption As New Label With {.Dock = DockStyle.Top, .Height = 20, .TextAlign = ContentAlignment.MiddleLeft, .Visible = False}
        Private ReadOnly _currentCell As Syncfusion.Windows.Forms.Grid.GridCurrentCell
        Private ReadOnly _topLevel As New GridTopLevelGroupOptions
        Private _dataSource As Object
        Private _filling As Boolean
        Private _initDepth As Integer
        Public Event TableControlMouseDown(sender As Object, e As GridTableControlMouseEventArgs)
        Public Event TableControlQueryAllowSortColumn(sender As Object, e As GridQueryAllowSortColumnEventArgs)
        Public Sub New()
            _currentCell = New Syncfusion.Windows.Forms.Grid.GridCurrentCell(Me)
            _descriptor.Owner = Me
            _table.Descriptor = _descriptor
            _topLevel.Owner = Me
            _tableControl.Owner = Me
            _tableControl.Dock = DockStyle.Fill
            Controls.Add(_tableControl)
            Controls.Add(_caption)
            AddHandler _tableControl.SelectionChanged, AddressOf OnGridSelectionChanged
            AddHandler _table.CurrentChanged, Sub(r)
                                                  If Not _tableControl.UserSelecting AndAlso r IsNot Nothing Then SelectRow(_table.Records.IndexOf(r))
                                              End Sub
            AddHandler _tableControl.ColumnHeaderMouseClick, AddressOf OnHeaderClick
            For Each c As DataGridViewColumn In _tableControl.Columns
                c.SortMode = DataGridViewColumnSortMode.Programmatic
            Next
        End Sub
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            _initDepth += 1
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
            If _initDepth > 0 Then _initDepth -= 1
            If _initDepth = 0 Then RebuildRecords()
        End Sub
        Public ReadOnly Property Appearance As New GridAppearance
        Public ReadOnly Property TableDescriptor As GridTableDescriptor
            Get
                Return _descriptor
            End Get
        End Property
        Public ReadOnly Property TableOptions As GridTableOptions
            Get
                Return _descriptor.TableOptions
            End Get
        End Property
        Public ReadOnly Property TopLevelGroupOptions As GridTopLevelGroupOptions
            Get
                Return _topLevel
            End Get
        End Property
        Public ReadOnly Property Table As Syncfusion.Grouping.Table
            Get
                Return _table
            End Get
        End Property
        Public ReadOnly Property TableControl As GridTableControl
            Get
                Return _tableControl
            End Get
        End Property
        ''' <summary>
        ''' Nothing in this stub reads this model, so settings such as its default border style or
        ''' grid line colour have no effect here, unlike Syncfusion, where they change how the grid
        ''' is drawn.
        ''' </summary>
        Public ReadOnly Property TableModel As New Syncfusion.Windows.Forms.Grid.GridModel
        Friend ReadOnly Property CurrentCellInfo As Syncfusion.Windows.Forms.Grid.GridCurrentCell
            Get
                Return _currentCell
            End Get
        End Property
        ''' <summary>A list of objects (IList/IEnumerable, DataTable or DataView); each becomes a record.</summary>
        Public Property DataSource As Object
            Get
                Return _dataSource
            End Get
            Set(value As Object)
                _dataSource = value
                RebuildRecords()
            End Set
        End Property
        ''' <summary>
        ''' This is stored only. This stub has no grouping and shows no group drop area, unlike
        ''' Syncfusion, where setting this shows an area for dragging column headers to group by.
        ''' </summary>
        Public Property ShowGroupDropArea As Boolean
        Public Property ThemesEnabled As Boolean
        Public Property UseOldListChangedHandler As Boolean
        Public Property VersionInfo As String
        Protected Overrides Sub OnContextMenuStripChanged(e As EventArgs)
            _tableControl.ContextMenuStrip = ContextMenuStrip
            MyBase.OnContextMenuStripChanged(e)
        End Sub
        Friend Sub UpdateCaption()
            _caption.Visible = _topLevel.ShowCaption AndAlso Not String.IsNullOrEmpty(_topLevel.CaptionText)
            _caption.Text = _topLevel.CaptionText
        End Sub

        ' ---- records ----
        Private Function Items() As List(Of Object)
            Dim result As New List(Of Object)
            Dim src = _dataSource
            If TypeOf src Is DataTable Then src = CType(src, DataTable).DefaultView
            If TypeOf src Is IListSource Then src = CType(src, IListSource).GetList()
            If TypeOf src Is IEnumerable AndAlso Not TypeOf src Is String Then
                For Each o In CType(src, IEnumerable) : result.Add(o) : Next
            End If
            Return result
        End Function
        Private Function SortKey(data As Object, columnName As String) As Object
            Dim i = _descriptor.Columns.IndexOf(columnName)
            Dim prop = If(i >= 0 AndAlso Not String.IsNullOrEmpty(_descriptor.Columns(i).MappingName), _descriptor.Columns(i).MappingName, columnName)
            Return Syncfusion.Grouping.Record.ReadMember(data, prop)
        End Function
        Private Shared Function CompareValues(a As Object, b As Object) As Integer
            If a Is Nothing OrElse TypeOf a Is DBNull Then Return If(b Is Nothing OrElse TypeOf b Is DBNull, 0, -1)
            If b Is Nothing OrElse TypeOf b Is DBNull Then Return 1
            If TypeOf a Is IComparable AndAlso a.GetType() Is b.GetType() Then Return CType(a, IComparable).CompareTo(b)
            Return String.Compare(a.ToString(), b.ToString(), StringComparison.CurrentCulture)
        End Function
        ''' <summary>Makes the records from the data source in sort order, keeping the current object current.</summary>
        Friend Sub RebuildRecords()
            If _initDepth > 0 Then Return
            Dim currentData = If(_table.CurrentRecord Is Nothing, Nothing, _table.CurrentRecord.GetData())
            Dim list = Items()
            If _descriptor.SortedColumns.Count > 0 Then
                Dim keys = Enumerable.Range(0, _descriptor.SortedColumns.Count).Select(Function(i) _descriptor.SortedColumns(i)).ToList()
                Dim indexed = list.Select(Function(o, i) New KeyValuePair(Of Integer, Object)(i, o)).ToList()
                indexed.Sort(Function(x, y)
                                 For Each k In keys
                                     Dim c = CompareValues(SortKey(x.Value, k.Name), SortKey(y.Value, k.Name))
                                     If c <> 0 Then Return If(k.SortDirection = ListSortDirection.Descending, -c, c)
                                 Next
                                 Return x.Key.CompareTo(y.Key)
                             End Function)
                list = indexed.Select(Function(p) p.Value).ToList()
            End If
            _table.Records.ClearInternal()
            Dim newCurrent As Syncfusion.Grouping.Record = Nothing
            For Each o In list
                Dim r As New Syncfusion.Grouping.Record(_table, o)
                _table.Records.AddInternal(r)
                If currentData IsNot Nothing AndAlso Object.Equals(o, currentData) Then newCurrent = r
            Next
            _table.SetCurrentQuiet(newCurrent)
            FillGrid()
        End Sub
        ''' <summary>Shows the records in the DataGridView.</summary>
        Private Sub FillGrid()
            _filling = True
            Try
                Dim g = _tableControl
                Dim cols = _descriptor.ShownColumns()
                Dim same = g.Columns.Count = cols.Count AndAlso Enumerable.Range(0, cols.Count).All(Function(i) g.Columns(i).Name = cols(i))
                If Not same Then
                    g.Rows.Clear()
                    g.Columns.Clear()
                    For Each colName In cols
                        Dim d = _descriptor.Columns(colName)
                        Dim c As New DataGridViewTextBoxColumn With {.Name = colName, .HeaderText = If(d Is Nothing, colName, d.HeaderText), .SortMode = DataGridViewColumnSortMode.Programmatic}
                        If d IsNot Nothing AndAlso d.Width = 0 Then c.Visible = False
                        If d IsNot Nothing AndAlso d.Width > 0 Then c.Width = d.Width
                        g.Columns.Add(c)
                    Next
                Else
                    For Each c As DataGridViewColumn In g.Columns
                        Dim d = _descriptor.Columns(c.Name)
                        If d IsNot Nothing Then c.HeaderText = d.HeaderText
                    Next
                End If
                For Each c As DataGridViewColumn In g.Columns
                    c.HeaderCell.SortGlyphDirection = SortOrder.None
                Next
                If _descriptor.SortedColumns.Count > 0 AndAlso g.Columns.Contains(_descriptor.SortedColumns(0).Name) Then
                    g.Columns(_descriptor.SortedColumns(0).Name).HeaderCell.SortGlyphDirection = If(_descriptor.SortedColumns(0).SortDirection = ListSortDirection.Descending, SortOrder.Descending, SortOrder.Ascending)
                End If
                g.Rows.Clear()
                For Each r As Syncfusion.Grouping.Record In _table.Records
                    Dim values = cols.Select(Function(n)
                                                 Dim v = r.GetValue(n)
                                                 Return If(v Is Nothing, "", v.ToString())
                                             End Function).ToArray()
                    Dim i = g.Rows.Add(values)
                    For k = 0 To _descriptor.ConditionalFormats.Count - 1
                        Dim cf = _descriptor.ConditionalFormats(k)
                        If cf.Matches(r) Then
                            ' Only the text and back colours of AnyRecordFieldCell are used, and
                            ' they are applied to the whole row; the other style settings of the
                            ' format are ignored in this stub.
                            Dim st = cf.Appearance.AnyRecordFieldCell
                            If Not st.TextColor.IsEmpty Then g.Rows(i).DefaultCellStyle.ForeColor = st.TextColor
                            If Not st.BackColor.IsEmpty Then g.Rows(i).DefaultCellStyle.BackColor = st.BackColor
                        End If
                    Next
                Next
                Dim cur = _table.CurrentRecord
                If cur Is Nothing Then
                    g.ClearSelection()
                    _currentCell._row = -1
                Else
                    SelectRow(_table.Records.IndexOf(cur))
                End If
            Finally
                _filling = False
            End Try
        End Sub
        Private Sub SelectRow(recordIndex As Integer)
            Dim g = _tableControl
            If recordIndex < 0 OrElse recordIndex >= g.Rows.Count Then Return
            Dim wasFilling = _filling
            _filling = True
            Try
                Dim col = g.Columns.Cast(Of DataGridViewColumn)().FirstOrDefault(Function(c) c.Visible)
                If col IsNot Nothing Then CType(g, DataGridView).CurrentCell = g.Rows(recordIndex).Cells(col.Index)
                g.ClearSelection()
                g.Rows(recordIndex).Selected = True
            Catch ex As InvalidOperationException
            Finally
                _filling = wasFilling
            End Try
            _currentCell._row = recordIndex + 1
            If _currentCell._col < 0 Then _currentCell._col = 1
        End Sub
        Friend Sub OnDescriptorChanged(resort As Boolean)
            If resort Then RebuildRecords() Else If _initDepth = 0 Then FillGrid()
        End Sub
        ' Shows the current record as the selected row (the grid selects its first row by itself when created).
        Friend Sub ShowCurrent()
            Dim cur = _table.CurrentRecord
            If cur Is Nothing Then
                _filling = True
                _tableControl.ClearSelection()
                _filling = False
            Else
                SelectRow(_table.Records.IndexOf(cur))
            End If
        End Sub
        Private Sub OnGridSelectionChanged(sender As Object, e As EventArgs)
            If _filling OrElse Not _tableControl.UserSelecting Then Return
            Dim g = _tableControl
            If g.CurrentRow Is Nothing OrElse g.CurrentRow.Index >= _table.Records.Count Then Return
            _table.SetCurrent(_table.Records(g.CurrentRow.Index))
            _currentCell._row = g.CurrentRow.Index + 1
            If CType(g, DataGridView).CurrentCell IsNot Nothing Then _currentCell._col = CType(g, DataGridView).CurrentCell.ColumnIndex + 1
        End Sub
        ''' <summary>Moves the current cell: row = record index + 1, column = shown column index + 1.</summary>
        Friend Function MoveCurrentCell(rowIndex As Integer, colIndex As Integer) As Boolean
            Dim recordIndex = rowIndex - 1
            If recordIndex < 0 OrElse recordIndex >= _table.Records.Count Then Return False
            _table.SetCurrent(_table.Records(recordIndex))
            _currentCell._col = colIndex
            SelectRow(recordIndex)
            Return True
        End Function
        ''' <summary>Finds a record with a cell whose whole text is the text (in the current column with ColumnOnly), from the current row on.</summary>
        Friend Function FindText(text As String, options As Syncfusion.Windows.Forms.Grid.GridFindTextOptions) As Object
            Dim n = _table.Records.Count
            If n = 0 OrElse text Is Nothing Then Return Nothing
            Dim cols = _descriptor.ShownColumns()
            Dim colIdx = _currentCell._col - 1
            Dim searchCols As List(Of String) = cols
            If (options And Syncfusion.Windows.Forms.Grid.GridFindTextOptions.ColumnOnly) <> 0 AndAlso colIdx >= 0 AndAlso colIdx < cols.Count Then searchCols = New List(Of String) From {cols(colIdx)}
            Dim cmp = If((options And Syncfusion.Windows.Forms.Grid.GridFindTextOptions.MatchCase) <> 0, StringComparison.CurrentCulture, StringComparison.CurrentCultureIgnoreCase)
            Dim start = Math.Max(0, _currentCell._row - 1)
            For k = 0 To n - 1
                Dim i = (start + k) Mod n
                Dim r = _table.Records(i)
                For Each c In searchCols
                    Dim v = r.GetValue(c)
                    If v IsNot Nothing AndAlso String.Equals(v.ToString(), text, cmp) Then
                        MoveCurrentCell(i + 1, cols.IndexOf(c) + 1)
                        Return r
                    End If
                Next
            Next
            Return Nothing
        End Function
        Friend Sub OnTableMouseDown(e As MouseEventArgs)
            RaiseEvent TableControlMouseDown(Me, New GridTableControlMouseEventArgs(_tableControl, e))
        End Sub
        Private Sub OnHeaderClick(sender As Object, e As DataGridViewCellMouseEventArgs)
            If e.Button <> MouseButtons.Left OrElse e.ColumnIndex < 0 Then Return
            Dim q As New GridQueryAllowSortColumnEventArgs()
            RaiseEvent TableControlQueryAllowSortColumn(Me, q)
            If q.Cancel Then Return
            Dim colName = _tableControl.Columns(e.ColumnIndex).Name
            Dim dir = ListSortDirection.Ascending
            If _descriptor.SortedColumns.Count > 0 AndAlso _descriptor.SortedColumns(0).Name = colName AndAlso _descriptor.SortedColumns(0).SortDirection = ListSortDirection.Ascending Then dir = ListSortDirection.Descending
            ' Each left click replaces the sort with this one column, toggling between ascending
            ' and descending, and AllowMultiColumnSort is ignored. Syncfusion can add further sort
            ' columns when multi-column sorting is allowed.
            _initDepth += 1
            _descriptor.SortedColumns.Clear()
            _descriptor.SortedColumns.Add(colName, dir)
            _initDepth -= 1
            RebuildRecords()
        End Sub
    End Class
    Public Class GridQueryAllowSortColumnEventArgs
        Inherits CancelEventArgs
    End Class
    Public Class GridTableControlMouseEventArgs
        Inherits EventArgs
        Public Sub New()
        End Sub
        Public Sub New(tableControl As GridTableControl, inner As MouseEventArgs)
            Me.TableControl = tableControl
            _inner = inner
        End Sub
        Private ReadOnly _inner As MouseEventArgs
        Public ReadOnly Property TableControl As GridTableControl
        Public ReadOnly Property Inner As MouseEventArgs
            Get
                Return _inner
            End Get
        End Property
    End Class
End Namespace
