' Stand-in for the parts of the third-party grid C1.Win.C1FlexGrid that its control hands out: the
' row and column collections, Row, Column, CellStyle and its collection, CellRange, GridTree, the
' event arguments and the enums, with the members and values that the add-in uses.
Imports System.Drawing
Imports System.Windows.Forms

Namespace C1.Win.C1FlexGrid

    ''' <summary>
    ''' Grid rows, fixed rows included: Count rows, of which the first Fixed (0 or 1) are the header.
    ''' </summary>
    Public Class RowCollection
        Private ReadOnly mGrid As C1FlexGrid
        Private mFixed As Integer = 1

        Friend Sub New(ByVal grid As C1FlexGrid)
            mGrid = grid
        End Sub

        ''' <summary>
        ''' The view rows below the fixed ones.
        ''' </summary>
        Private ReadOnly Property View As DataGridViewRowCollection
            Get
                Return DirectCast(mGrid, DataGridView).Rows
            End Get
        End Property

        Public Property Count As Integer
            Get
                Return View.Count + mFixed
            End Get
            Set(ByVal value As Integer)
                mGrid.RowCount = Math.Max(value - mFixed, 0)
            End Set
        End Property

        ''' <summary>
        ''' Changing it keeps Count; with no fixed row the column headers are not shown.
        ''' </summary>
        Public Property Fixed As Integer
            Get
                Return mFixed
            End Get
            Set(ByVal value As Integer)
                Dim n As Integer = Count
                mFixed = value
                Count = n
                mGrid.ColumnHeadersVisible = (value > 0)
            End Set
        End Property

        ''' <summary>
        ''' Height of the rows, those there now and those added later. Mono's view draws no text in
        ''' a row lower than the font height plus 5, so rows are kept at least that high.
        ''' </summary>
        Public Property DefaultSize As Integer
            Get
                Return mGrid.RowTemplate.Height
            End Get
            Set(ByVal value As Integer)
                value = Math.Max(value, mGrid.Font.Height + 5)
                mGrid.RowTemplate.Height = value
                For Each r As DataGridViewRow In View
                    r.Height = value
                Next
            End Set
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As Row
            Get
                Return New Row(mGrid, index)
            End Get
        End Property

        Public Function Add() As Row
            Return Item(View.Add() + mFixed)
        End Function

        Public Function Insert(ByVal index As Integer) As Row
            View.Insert(index - mFixed, 1)
            Return Item(index)
        End Function

        Public Sub Remove(ByVal index As Integer)
            View.RemoveAt(index - mFixed)
        End Sub

        Public Sub RemoveRange(ByVal index As Integer, ByVal count As Integer)
            For i As Integer = 1 To count
                Remove(index)
            Next
        End Sub
    End Class

    ''' <summary>
    ''' One grid row by its index; a fixed row stands for the column headers.
    ''' </summary>
    Public Class Row
        Private ReadOnly mGrid As C1FlexGrid
        Private ReadOnly mIndex As Integer

        Friend Sub New(ByVal grid As C1FlexGrid, ByVal index As Integer)
            mGrid = grid
            mIndex = index
        End Sub

        Private ReadOnly Property View As DataGridViewRow
            Get
                Return DirectCast(mGrid, DataGridView).Rows(mIndex - mGrid.Rows.Fixed)
            End Get
        End Property

        Default Public Property Item(ByVal col As Integer) As Object
            Get
                Return mGrid(mIndex, col)
            End Get
            Set(ByVal value As Object)
                mGrid(mIndex, col) = value
            End Set
        End Property

        ''' <summary>
        ''' The cell in the column of that Name (a DataSource field name).
        ''' </summary>
        Default Public Property Item(ByVal colName As String) As Object
            Get
                Return mGrid(mIndex, mGrid.Columns(colName).Index)
            End Get
            Set(ByVal value As Object)
                mGrid(mIndex, mGrid.Columns(colName).Index) = value
            End Set
        End Property

        Public Property Height As Integer
            Get
                Return If(mIndex < mGrid.Rows.Fixed, mGrid.ColumnHeadersHeight, View.Height)
            End Get
            Set(ByVal value As Integer)
                If mIndex < mGrid.Rows.Fixed Then mGrid.ColumnHeadersHeight = value Else View.Height = value
            End Set
        End Property

        ''' <summary>
        ''' True when the row is on screen; fixed rows always are.
        ''' </summary>
        Public ReadOnly Property IsVisible As Boolean
            Get
                Return mIndex < mGrid.Rows.Fixed OrElse View.Displayed
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Grid columns, one view column each; the first Fixed are frozen, shaded and not edited.
    ''' </summary>
    Public Class ColumnCollection
        Private ReadOnly mGrid As C1FlexGrid
        Private mFixed As Integer = 1

        ''' <summary>
        ''' Largest width AutoSizeCol gives; 0 for no limit.
        ''' </summary>
        Public Property MaxSize As Integer
        ''' <summary>
        ''' Width of new columns and of a column set to a negative width.
        ''' </summary>
        Friend Property DefaultSize As Integer = 100

        Friend Sub New(ByVal grid As C1FlexGrid)
            mGrid = grid
        End Sub

        Public Property Count As Integer
            Get
                Return mGrid.ColumnCount
            End Get
            Set(ByVal value As Integer)
                Do While mGrid.ColumnCount > value
                    mGrid.Columns.RemoveAt(mGrid.ColumnCount - 1)
                Loop
                Do While mGrid.ColumnCount < value
                    Dim col As New Column
                    col.Width = DefaultSize
                    mGrid.Columns.Add(col)
                    ShowFixed(col)
                Loop
            End Set
        End Property

        Public Property Fixed As Integer
            Get
                Return mFixed
            End Get
            Set(ByVal value As Integer)
                mFixed = value
                For c As Integer = 0 To Count - 1
                    ShowFixed(Item(c))
                Next
            End Set
        End Property

        Private Sub ShowFixed(ByVal col As Column)
            col.Frozen = col.Index < mFixed
            col.DefaultCellStyle.BackColor = If(col.Frozen, SystemColors.Control, Color.Empty)
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Integer) As Column
            Get
                Return DirectCast(mGrid.Columns(index), Column)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A grid column: its view column, sorted only by the grid itself.
    ''' </summary>
    Public Class Column
        Inherits DataGridViewTextBoxColumn

        Private mStyle As CellStyle

        Public Sub New()
            SortMode = DataGridViewColumnSortMode.Programmatic
        End Sub

        ''' <summary>
        ''' Width 0 hides the column, which keeps its cells; a negative width is the default width.
        ''' </summary>
        Public Shadows Property Width As Integer
            Get
                Return If(Visible, MyBase.Width, 0)
            End Get
            Set(ByVal value As Integer)
                If value < 0 Then value = DirectCast(DataGridView, C1FlexGrid).Cols.DefaultSize
                Visible = (value > 0)
                If value > 0 Then MyBase.Width = value
            End Set
        End Property

        Public Property TextAlign As TextAlignEnum
            Get
                Return DefaultCellStyle.Alignment
            End Get
            Set(ByVal value As TextAlignEnum)
                DefaultCellStyle.Alignment = value
            End Set
        End Property

        ''' <summary>
        ''' Type the column's values are kept in; text put in and typed in is converted to it.
        ''' </summary>
        Public Property DataType As Type
            Get
                Return ValueType
            End Get
            Set(ByVal value As Type)
                ValueType = value
            End Set
        End Property

        ''' <summary>
        ''' A named style laid over the column's own.
        ''' </summary>
        Public Property Style As CellStyle
            Get
                Return mStyle
            End Get
            Set(ByVal value As CellStyle)
                mStyle = value
                DefaultCellStyle.ApplyStyle(value)
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A named cell style (back colour, font, ...), for Styles and SetCellStyle.
    ''' </summary>
    Public Class CellStyle
        Inherits DataGridViewCellStyle
    End Class

    Public Class CellStyleCollection
        Private ReadOnly mStyles As New Dictionary(Of String, CellStyle)(StringComparer.OrdinalIgnoreCase)

        ''' <summary>
        ''' The style of that name, made when there is none yet.
        ''' </summary>
        Public Function Add(ByVal name As String) As CellStyle
            If Not mStyles.ContainsKey(name) Then mStyles(name) = New CellStyle
            Return mStyles(name)
        End Function

        ''' <summary>
        ''' The style of that name, or Nothing.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal name As String) As CellStyle
            Get
                Dim s As CellStyle = Nothing
                mStyles.TryGetValue(name, s)
                Return s
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A block of grid cells from r1, c1 to r2, c2 (either corner first).
    ''' </summary>
    Public Structure CellRange
        Private ReadOnly mGrid As C1FlexGrid
        Friend ReadOnly r1, c1, r2, c2 As Integer

        Friend Sub New(ByVal grid As C1FlexGrid, ByVal row1 As Integer, ByVal col1 As Integer, ByVal row2 As Integer, ByVal col2 As Integer)
            mGrid = grid
            r1 = row1 : c1 = col1 : r2 = row2 : c2 = col2
        End Sub

        Public ReadOnly Property IsSingleCell As Boolean
            Get
                Return r1 = r2 AndAlso c1 = c2
            End Get
        End Property

        Public ReadOnly Property Clip As String
            Get
                Return mGrid.ClipOf(Me)
            End Get
        End Property
    End Structure

    ''' <summary>
    ''' Outline tree settings, kept as set (the grid draws no outline).
    ''' </summary>
    Public Class GridTree
        Public Property Column As Integer
        Public Property Style As TreeStyleFlags
    End Class

    Public Class RowColEventArgs
        Inherits EventArgs
        Public ReadOnly Row, Col As Integer
        Public Cancel As Boolean

        Public Sub New(ByVal row As Integer, ByVal col As Integer)
            Me.Row = row
            Me.Col = col
        End Sub
    End Class

    Public Class SortColEventArgs
        Inherits EventArgs
        Public ReadOnly Col As Integer

        Public Sub New(ByVal col As Integer)
            Me.Col = col
        End Sub
    End Class

    ''' <summary>
    ''' Values are those of the view's content alignment, so one converts to the other.
    ''' </summary>
    Public Enum TextAlignEnum
        LeftCenter = DataGridViewContentAlignment.MiddleLeft
        CenterCenter = DataGridViewContentAlignment.MiddleCenter
        RightCenter = DataGridViewContentAlignment.MiddleRight
    End Enum

    Public Enum AllowSortingEnum
        None
        SingleColumn
        MultiColumn
    End Enum

    Public Enum AllowResizingEnum
        Columns = 1
        Both = 3
    End Enum

    Public Enum KeyActionEnum
        None
        MoveDown
    End Enum

    <Flags>
    Public Enum PrintGridFlags
        ShowPageSetupDialog = 4
    End Enum

    Public Enum AllowDraggingEnum
        Columns = 1
    End Enum

    Public Enum AllowFreezingEnum
        Columns = 1
        Both = 3
    End Enum

    Public Enum AutoSearchEnum
        FromCursor = 1
    End Enum

    Public Enum ShowSortPositionEnum
        Both = 3
    End Enum

    Public Enum ShowThemedHeadersEnum
        None
    End Enum

    Public Enum VisualStyle
        Office2007Blue = 2
        Office2010Blue = 5
    End Enum

    Public Enum TreeStyleFlags
        CompleteLeaf = 15
    End Enum

End Namespace
