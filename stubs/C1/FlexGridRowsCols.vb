' Stands in for ComponentOne's C1.Win.C1FlexGrid (C1.Win.C1FlexGrid.dll): rows, columns, their
' collections, the outline tree and the print settings of the grid in FlexGrid.vb.
Imports System.Drawing.Printing

Namespace C1.Win.C1FlexGrid

    Public MustInherit Class RowCol
        Friend mGrid As C1FlexGridBase
        Private mVisible As Boolean = True
        Private mMerge As Boolean
        Public Property Visible As Boolean
            Get
                Return mVisible
            End Get
            Set(ByVal value As Boolean)
                mVisible = value : mGrid.PChanged()
            End Set
        End Property
        ''' <summary>Equal neighbouring cells of this column are drawn as one (see AllowMerging of the grid).</summary>
        Public Property AllowMerging As Boolean
            Get
                Return mMerge
            End Get
            Set(ByVal value As Boolean)
                mMerge = value : mGrid.PChanged()
            End Set
        End Property
        Public MustOverride ReadOnly Property Index As Integer
    End Class

    ''' <summary>A grid row: a data row of the bound list, a fixed (header) row, an unbound row or
    ''' a subtotal (node) row made by Subtotal.</summary>
    Public Class Row
        Inherits RowCol
        Friend DataRow As DataRow
        Friend IsNode As Boolean
        Friend Level As Integer
        Friend GroupFirst As Row
        Friend Collapsed As Boolean
        Friend ReadOnly Values As New Dictionary(Of Column, Object)
        Friend CellStyles As Dictionary(Of Column, CellStyle)
        Friend mStyle As CellStyle
        Friend mHeight As Integer = -1
        Friend Sub New(ByVal grid As C1FlexGridBase)
            mGrid = grid
        End Sub
        Default Public Property Item(ByVal col As Integer) As Object
            Get
                Return mGrid.PGetData(Me, mGrid.Cols(col))
            End Get
            Set(ByVal value As Object)
                mGrid.PSetData(Me, mGrid.Cols(col), value)
            End Set
        End Property
        Default Public Property Item(ByVal colName As String) As Object
            Get
                Return mGrid.PGetData(Me, PCol(colName))
            End Get
            Set(ByVal value As Object)
                mGrid.PSetData(Me, PCol(colName), value)
            End Set
        End Property
        Private Function PCol(ByVal colName As String) As Column
            Dim oCol As Column = mGrid.Cols(colName)
            If oCol Is Nothing Then Throw New ArgumentException("Column not found: " & colName)
            Return oCol
        End Function
        Public Property HeightDisplay As Integer
            Get
                If mHeight >= 0 Then Return mHeight
                Return Math.Max(mGrid.Font.Height + 5, mGrid.Rows.MinSize)
            End Get
            Set(ByVal value As Integer)
                mHeight = value : mGrid.PChanged()
            End Set
        End Property
        ''' <summary>The row's own style, made on first use.</summary>
        Public ReadOnly Property StyleNew As CellStyle
            Get
                If mStyle Is Nothing Then mStyle = New CellStyle(mGrid.Styles, "")
                Return mStyle
            End Get
        End Property
        Public Overrides ReadOnly Property Index As Integer
            Get
                Return mGrid.Rows.List.IndexOf(Me)
            End Get
        End Property
        Friend Sub PSetCellStyle(ByVal col As Column, ByVal style As CellStyle)
            If CellStyles Is Nothing Then CellStyles = New Dictionary(Of Column, CellStyle)
            If style Is Nothing Then CellStyles.Remove(col) Else CellStyles(col) = style
        End Sub
    End Class

    Public Class Column
        Inherits RowCol
        Friend Bound As Boolean
        Friend mWidth As Integer = -1
        Private mCaption As String = ""
        Private mFormat As String = ""
        Private mMap As IDictionary
        Public Property Name As String = ""
        Public Property DataType As Type
        Public Property AllowEditing As Boolean = True
        Public Property AllowSorting As Boolean = True
        Public Property TextAlign As TextAlignEnum
        Public Property TextAlignFixed As TextAlignEnum
        Friend Sub New(ByVal grid As C1FlexGridBase)
            mGrid = grid
        End Sub
        ''' <summary>The text of the first fixed row (the header) in this column.</summary>
        Public Property Caption As String
            Get
                If mGrid.Rows.Fixed = 0 Then Return mCaption
                Return CStr(mGrid.PGetData(mGrid.Rows(0), Me))
            End Get
            Set(ByVal value As String)
                If mGrid.Rows.Fixed = 0 Then mCaption = value Else mGrid.PSetData(mGrid.Rows(0), Me, value)
            End Set
        End Property
        Public Property Width As Integer
            Get
                If mWidth >= 0 Then Return mWidth
                Return mGrid.Cols.DefaultSize
            End Get
            Set(ByVal value As Integer)
                mWidth = value : mGrid.PChanged()
            End Set
        End Property
        Public Property WidthDisplay As Integer
            Get
                Return Width
            End Get
            Set(ByVal value As Integer)
                Width = value
            End Set
        End Property
        ''' <summary>A .NET format string for the values shown (e.g. "#,##0.00").</summary>
        Public Property Format As String
            Get
                Return mFormat
            End Get
            Set(ByVal value As String)
                mFormat = value : mGrid.PChanged()
            End Set
        End Property
        ''' <summary>Values shown (and picked in the editor) in place of the keys stored.</summary>
        Public Property DataMap As IDictionary
            Get
                Return mMap
            End Get
            Set(ByVal value As IDictionary)
                mMap = value : mGrid.PChanged()
            End Set
        End Property
        Public Overrides ReadOnly Property Index As Integer
            Get
                Return mGrid.Cols.List.IndexOf(Me)
            End Get
        End Property
        Public Sub Move(ByVal index As Integer)
            mGrid.Cols.Move(Me.Index, index)
        End Sub
    End Class

    Public Class RowCollection
        Implements IEnumerable
        Friend ReadOnly List As New List(Of Row)
        Private ReadOnly mGrid As C1FlexGridBase
        Private mFixed As Integer = 1
        Private mMinSize As Integer
        Friend Sub New(ByVal grid As C1FlexGridBase)
            mGrid = grid
        End Sub
        Default Public ReadOnly Property Item(ByVal index As Integer) As Row
            Get
                mGrid.PSync()
                Return List(index)
            End Get
        End Property
        ''' <summary>All rows, fixed ones included. Only an unbound grid takes a new count.</summary>
        Public Property Count As Integer
            Get
                mGrid.PSync()
                Return List.Count
            End Get
            Set(ByVal value As Integer)
                Do While List.Count < value
                    List.Add(New Row(mGrid))
                Loop
                If value >= mFixed AndAlso List.Count > value Then List.RemoveRange(value, List.Count - value)
                mGrid.PChanged()
            End Set
        End Property
        ''' <summary>Header rows at the top. A bound grid gets or loses unbound rows there.</summary>
        Public Property Fixed As Integer
            Get
                Return mFixed
            End Get
            Set(ByVal value As Integer)
                If mGrid.PBound Then
                    Do While mFixed < value
                        List.Insert(mFixed, New Row(mGrid)) : mFixed += 1
                    Loop
                    Do While mFixed > value
                        mFixed -= 1 : List.RemoveAt(mFixed)
                    Loop
                End If
                mFixed = value
                Do While List.Count < mFixed
                    List.Add(New Row(mGrid))
                Loop
                mGrid.PChanged()
            End Set
        End Property
        Public Property MinSize As Integer
            Get
                Return mMinSize
            End Get
            Set(ByVal value As Integer)
                mMinSize = value : mGrid.PChanged()
            End Set
        End Property
        Public Function Insert(ByVal index As Integer) As Row
            Dim oRow As New Row(mGrid)
            List.Insert(index, oRow)
            mGrid.PChanged()
            Return oRow
        End Function
        Public Sub Remove(ByVal index As Integer)
            List.RemoveAt(index)
            mGrid.PChanged()
        End Sub
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            mGrid.PSync()
            Return List.ToArray().GetEnumerator()
        End Function
    End Class

    Public Class ColumnCollection
        Implements IEnumerable
        Friend ReadOnly List As New List(Of Column)
        Private ReadOnly mGrid As C1FlexGridBase
        Private mFixed As Integer = 1
        Friend DefaultSize As Integer = 75
        ''' <summary>The narrowest a user may drag a column.</summary>
        Public Property MinSize As Integer
        Friend Sub New(ByVal grid As C1FlexGridBase)
            mGrid = grid
        End Sub
        Default Public ReadOnly Property Item(ByVal index As Integer) As Column
            Get
                Return List(index)
            End Get
        End Property
        ''' <summary>Nothing when no column has that name.</summary>
        Default Public ReadOnly Property Item(ByVal name As String) As Column
            Get
                For Each oCol As Column In List
                    If String.Equals(oCol.Name, name, StringComparison.OrdinalIgnoreCase) Then Return oCol
                Next
                Return Nothing
            End Get
        End Property
        Public Function Contains(ByVal name As String) As Boolean
            Return Item(name) IsNot Nothing
        End Function
        Public Property Count As Integer
            Get
                Return List.Count
            End Get
            Set(ByVal value As Integer)
                Do While List.Count < value
                    List.Add(New Column(mGrid))
                Loop
                If value >= mFixed AndAlso List.Count > value Then List.RemoveRange(value, List.Count - value)
                mGrid.PChanged()
            End Set
        End Property
        Public Property Fixed As Integer
            Get
                Return mFixed
            End Get
            Set(ByVal value As Integer)
                mFixed = value
                Do While List.Count < mFixed
                    List.Add(New Column(mGrid))
                Loop
                mGrid.PChanged()
            End Set
        End Property
        Public Function Insert(ByVal index As Integer) As Column
            Dim oCol As New Column(mGrid)
            List.Insert(index, oCol)
            mGrid.PChanged()
            Return oCol
        End Function
        Public Sub Remove(ByVal index As Integer)
            List.RemoveAt(index)
            mGrid.PChanged()
        End Sub
        Public Sub Move(ByVal indexOld As Integer, ByVal indexNew As Integer)
            Dim oCol As Column = List(indexOld)
            List.RemoveAt(indexOld)
            List.Insert(Math.Min(indexNew, List.Count), oCol)
            mGrid.PChanged()
        End Sub
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List.ToArray().GetEnumerator()
        End Function
    End Class

    ''' <summary>The outline of subtotal rows: the column it is drawn in, whether buttons show,
    ''' and which levels are open.</summary>
    Public Class GridTree
        Private ReadOnly mGrid As C1FlexGridBase
        Private mColumn As Integer = -1
        Private mStyle As TreeStyleFlags
        Friend Sub New(ByVal grid As C1FlexGridBase)
            mGrid = grid
        End Sub
        Public Property Column As Integer
            Get
                Return mColumn
            End Get
            Set(ByVal value As Integer)
                mColumn = value : mGrid.PChanged()
            End Set
        End Property
        Public Property Style As TreeStyleFlags
            Get
                Return mStyle
            End Get
            Set(ByVal value As TreeStyleFlags)
                mStyle = value : mGrid.PChanged()
            End Set
        End Property
        ''' <summary>Opens the nodes above the level given and closes those at it and below.</summary>
        Public Sub Show(ByVal level As Integer)
            For Each oRow As Row In mGrid.Rows.List
                If oRow.IsNode Then oRow.Collapsed = oRow.Level >= level
            Next
            mGrid.PChanged()
        End Sub
    End Class

    ''' <summary>Prints the grid, page after page, with its header rows on every page.</summary>
    Public Class GridPrinter
        Public ReadOnly PrintDocument As New PrintDocument
        Private mPreview As PrintPreviewDialog
        Friend Sub New(ByVal grid As C1FlexGridBase)
            AddHandler PrintDocument.BeginPrint, AddressOf grid.PBeginPrint
            AddHandler PrintDocument.PrintPage, AddressOf grid.PPrintPage
        End Sub
        Public ReadOnly Property PrintPreviewDialog As PrintPreviewDialog
            Get
                If mPreview Is Nothing Then mPreview = New PrintPreviewDialog With {.Document = PrintDocument}
                Return mPreview
            End Get
        End Property
    End Class
End Namespace
