' Stand-in for the Syncfusion WinForms libraries (not the vendor's code): types and members written from this project's callers.
Namespace Syncfusion.Grouping
    Public Class Record
        Public Function GetValue(fieldName As String) As Object
            Return Nothing
        End Function
        Public Sub SetCurrent()
        End Sub
    End Class
    Public Class RecordsCollection
        Inherits CollectionBase
        Default Public ReadOnly Property Item(index As Integer) As Record
            Get
                Return CType(List(index), Record)
            End Get
        End Property
    End Class
    Public Class DisplayElementsCollection
        Inherits CollectionBase
        Public Function IndexOf(r As Record) As Integer
            Return List.IndexOf(r)
        End Function
    End Class
    Public Class Table
        Public ReadOnly Property Records As New RecordsCollection
        Public ReadOnly Property FilteredRecords As New RecordsCollection
        Public ReadOnly Property SelectedRecords As New RecordsCollection
        Public ReadOnly Property DisplayElements As New DisplayElementsCollection
        Public ReadOnly Property CurrentRecord As Record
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
    End Enum
    <Flags>
    Public Enum GridSelectionFlags
        None = 0
        Row = 1
        AlphaBlend = 2
    End Enum
    Public Class GridBorder
        Public Sub New(style As GridBorderStyle, color As Color)
        End Sub
        Public Sub New(style As GridBorderStyle, color As Color, weight As GridBorderWeight)
        End Sub
    End Class
    Public Class GridFontInfo
        Public Property Facename As String
    End Class
    Public Class GridStyleInfo
        Public Property AutoSize As Boolean
        Public Property AllowEnter As Boolean
        Public Property Enabled As Boolean = True
        Public Property TextColor As Color
        Public Property DropDownStyle As GridDropDownStyle
        Public ReadOnly Property Font As New GridFontInfo
    End Class
    Public Class GridCurrentCell
        Public ReadOnly Property RowIndex As Integer
        Public ReadOnly Property ColIndex As Integer
        Public Function MoveTo(rowIndex As Integer, colIndex As Integer) As Boolean
            Return True
        End Function
        Public Sub Activate(rowIndex As Integer, colIndex As Integer)
        End Sub
    End Class
    Public Class GridFindReplaceEventArgs
        Inherits EventArgs
        Public Sub New(text As String, replaceText As String, options As GridFindTextOptions, range As Object)
        End Sub
    End Class
    Public Class GridFindReplaceDialogSink
        Public Sub New(grid As Object)
        End Sub
        Public Function Find(e As GridFindReplaceEventArgs) As Object
            Return Nothing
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
        Public Sub New()
        End Sub
        Public Property Name As String
        Public Property MappingName As String
        Public Property HeaderText As String
        Public Property [ReadOnly] As Boolean
        Public Property Width As Integer
        Public ReadOnly Property Appearance As New GridAppearance
    End Class
    Public Class GridColumnDescriptorCollection
        Inherits CollectionBase
        Public Sub AddRange(cols As GridColumnDescriptor())
            For Each c In cols : List.Add(c) : Next
        End Sub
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
    End Class
    Public Class GridVisibleColumnDescriptor
        Public Sub New(name As String)
            Me.Name = name
        End Sub
        Public Property Name As String
    End Class
    Public Class GridVisibleColumnDescriptorCollection
        Inherits CollectionBase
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
            List.Insert(index, New GridVisibleColumnDescriptor(name))
        End Sub
        Public Sub Remove(name As String)
            Dim i = IndexOf(name)
            If i >= 0 Then List.RemoveAt(i)
        End Sub
    End Class
    Public Class GridSortColumnDescriptor
        Public Property Name As String
        Public Property SortDirection As ListSortDirection
    End Class
    Public Class GridSortColumnDescriptorCollection
        Inherits CollectionBase
        Default Public ReadOnly Property Item(index As Integer) As GridSortColumnDescriptor
            Get
                Return CType(List(index), GridSortColumnDescriptor)
            End Get
        End Property
    End Class
    Public Class GridConditionalFormatDescriptor
        Public Property Name As String
        Public Property Expression As String
        Public ReadOnly Property Appearance As New GridAppearance
    End Class
    Public Class GridConditionalFormatDescriptorCollection
        Inherits CollectionBase
        Public Function Add(d As GridConditionalFormatDescriptor) As Integer
            Return List.Add(d)
        End Function
    End Class
    Public Class GridTableOptions
        Public Property AllowDragColumns As Boolean
        Public Property AllowDropDownCell As Boolean
        Public Property AllowMultiColumnSort As Boolean
        Public Property AllowSelection As Syncfusion.Windows.Forms.Grid.GridSelectionFlags
        Public Property DrawTextWithGdiInterop As Boolean
        Public Property ListBoxSelectionMode As SelectionMode
        Public Property ListBoxSelectionColorOptions As GridListBoxSelectionColorOptions
        Public Property ListBoxSelectionOutlineBorder As Syncfusion.Windows.Forms.Grid.GridBorder
        Public Property SelectionBackColor As Color
        Public Property SelectionTextColor As Color
        Public Property ShowTableRowHeaderAsCoveredRange As Boolean
        Public Property GridVisualStyles As Syncfusion.Windows.Forms.Grid.GridVisualStyles
        Public Property GridLineBorder As Syncfusion.Windows.Forms.Grid.GridBorder
        Public Property TreeLineBorder As Syncfusion.Windows.Forms.Grid.GridBorder
    End Class
    Public Class GridTableDescriptor
        Public Property AllowEdit As Boolean
        Public Property AllowNew As Boolean
        Public Property AllowRemove As Boolean
        Public Property ForceEmptyRelations As Boolean
        Public ReadOnly Property Appearance As New GridAppearance
        Public ReadOnly Property Columns As New GridColumnDescriptorCollection
        Public ReadOnly Property VisibleColumns As New GridVisibleColumnDescriptorCollection
        Public ReadOnly Property SortedColumns As New GridSortColumnDescriptorCollection
        Public ReadOnly Property ConditionalFormats As New GridConditionalFormatDescriptorCollection
        Public ReadOnly Property TableOptions As New GridTableOptions
        Public Function NameToField(name As String) As Integer
            Return Columns.IndexOf(name)
        End Function
        Public Function FieldToColIndex(field As Integer) As Integer
            Return field + 1
        End Function
    End Class
    Public Class GridTopLevelGroupOptions
        Public Property ShowAddNewRecordBeforeDetails As Boolean
        Public Property ShowCaption As Boolean
        Public Property CaptionText As String
    End Class
    Public Class GridTableControl
        Inherits System.Windows.Forms.Control
        Public Property TableDescriptor As GridTableDescriptor
        Public ReadOnly Property CurrentCell As New Syncfusion.Windows.Forms.Grid.GridCurrentCell
        Public ReadOnly Property HasControlFocus As Boolean
    End Class
    Public Class GridGroupingControl
        Inherits System.Windows.Forms.Control
        Implements ISupportInitialize
        Public Event TableControlMouseDown(sender As Object, e As GridTableControlMouseEventArgs)
        Public Event TableControlQueryAllowSortColumn(sender As Object, e As GridQueryAllowSortColumnEventArgs)
        Public ReadOnly Property Appearance As New GridAppearance
        Public ReadOnly Property TableDescriptor As New GridTableDescriptor
        Public ReadOnly Property TableOptions As New GridTableOptions
        Public ReadOnly Property TopLevelGroupOptions As New GridTopLevelGroupOptions
        Public ReadOnly Property Table As New Syncfusion.Grouping.Table
        Public ReadOnly Property TableControl As New GridTableControl
        Public ReadOnly Property TableModel As New Syncfusion.Windows.Forms.Grid.GridModel
        Public Property DataSource As Object
        Public Property ShowGroupDropArea As Boolean
        Public Property ThemesEnabled As Boolean
        Public Property UseOldListChangedHandler As Boolean
        Public Property VersionInfo As String
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class
    Public Class GridQueryAllowSortColumnEventArgs
        Inherits EventArgs
    End Class
    Public Class GridTableControlMouseEventArgs
        Inherits EventArgs
        Public ReadOnly Property Inner As MouseEventArgs
    End Class
End Namespace
