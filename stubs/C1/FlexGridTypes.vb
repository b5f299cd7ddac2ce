' Stands in for ComponentOne's C1.Win.C1FlexGrid (C1.Win.C1FlexGrid.dll): the enums, event
' arguments, cell styles and cell ranges that the program's grids use. The grid is FlexGrid.vb.

Namespace C1.Win.C1FlexGrid

    Public Enum AllowSortingEnum
        None
        SingleColumn
        MultiColumn
    End Enum
    Public Enum AllowMergingEnum
        None
        RestrictCols
    End Enum
    Public Enum AllowResizingEnum
        None
        Columns
        Rows
        Both
    End Enum
    Public Enum AllowDraggingEnum
        None
        Columns
    End Enum
    Public Enum SelectionModeEnum
        [Default]
        Cell
        Row
        RowRange
    End Enum
    Public Enum FocusRectEnum
        None
        Light
        Heavy
    End Enum
    Public Enum HighLightEnum
        Never
        Always
        WithFocus
    End Enum
    Public Enum DrawModeEnum
        Normal
        OwnerDraw
    End Enum
    ''' <summary>General: numbers to the right, text to the left.</summary>
    Public Enum TextAlignEnum
        GeneralCenter
        LeftCenter
        CenterCenter
        RightCenter
    End Enum
    Public Enum ClearFlags
        Content = 1
    End Enum
    Public Enum SortFlags
        None = 0
        Ascending = 1
        Descending = 2
    End Enum
    Public Enum AggregateEnum
        Clear
        Sum
    End Enum
    Public Enum SubtotalPositionEnum
        AboveData
        BelowData
    End Enum
    Public Enum TreeStyleFlags
        None = 0
        Complete = 1
    End Enum
    ''' <summary>Built-in styles; subtotal rows of level n use Subtotal n, level -1 GrandTotal.</summary>
    Public Enum CellStyleEnum
        Normal
        Fixed
        Highlight
        GrandTotal
        Subtotal0
        Subtotal1
        Subtotal2
        Subtotal3
        Subtotal4
    End Enum

    Public Class RowColEventArgs
        Inherits EventArgs
        Public ReadOnly Row As Integer
        Public ReadOnly Col As Integer
        Public Cancel As Boolean
        Public Sub New(ByVal row As Integer, ByVal col As Integer)
            Me.Row = row
            Me.Col = col
        End Sub
    End Class
    Public Class RangeEventArgs
        Inherits EventArgs
    End Class
    Public Class SortColEventArgs
        Inherits EventArgs
    End Class
    Public Class OwnerDrawCellEventArgs
        Inherits EventArgs
        Public ReadOnly Row As Integer
        Public ReadOnly Col As Integer
        Public ReadOnly Graphics As Graphics
        Public ReadOnly Bounds As Rectangle
        Friend Handled As Boolean
        Private ReadOnly mGrid As C1FlexGridBase
        Friend Sub New(ByVal grid As C1FlexGridBase, ByVal g As Graphics, ByVal row As Integer, ByVal col As Integer, ByVal bounds As Rectangle)
            mGrid = grid : Graphics = g : Me.Row = row : Me.Col = col : Me.Bounds = bounds
        End Sub
        ''' <summary>Draws the cell the grid's own way now, and the grid draws it no more.</summary>
        Public Sub DrawCell()
            If Not Handled Then mGrid.PPaintCell(Graphics, Row, Col, Bounds)
            Handled = True
        End Sub
    End Class

    Public Class CellBorder
        Friend mOwner As CellStyle
        Private mColor As Color = SystemColors.Control
        ''' <summary>Of the Normal style: the colour of the grid lines.</summary>
        Public Property Color As Color
            Get
                Return mColor
            End Get
            Set(ByVal value As Color)
                mColor = value : mOwner.PChanged()
            End Set
        End Property
    End Class

    ''' <summary>Colours, font and alignment of cells. Empty colours and no font take the grid's.</summary>
    Public Class CellStyle
        Friend mOwner As CellStyleCollection
        Private mBack As Color = Color.Empty
        Private mFore As Color = Color.Empty
        Friend mFont As Font
        Public ReadOnly Border As New CellBorder
        Public Property TextAlign As TextAlignEnum
        Public Property Name As String
        Friend Sub New(ByVal owner As CellStyleCollection, ByVal name As String)
            mOwner = owner : Me.Name = name : Border.mOwner = Me
        End Sub
        Public Property BackColor As Color
            Get
                Return mBack
            End Get
            Set(ByVal value As Color)
                mBack = value : PChanged()
            End Set
        End Property
        Public Property ForeColor As Color
            Get
                Return mFore
            End Get
            Set(ByVal value As Color)
                mFore = value : PChanged()
            End Set
        End Property
        Public Property Font As Font
            Get
                If mFont IsNot Nothing Then Return mFont
                If mOwner IsNot Nothing AndAlso mOwner.mGrid IsNot Nothing Then Return mOwner.mGrid.Font
                Return Control.DefaultFont
            End Get
            Set(ByVal value As Font)
                mFont = value : PChanged()
            End Set
        End Property
        Friend Sub PChanged()
            If mOwner IsNot Nothing AndAlso mOwner.mGrid IsNot Nothing Then mOwner.mGrid.Invalidate()
        End Sub
    End Class

    ''' <summary>The grid's styles by name. The saved style text a designer passes in is taken
    ''' as it is; the built-in styles start from their default colours.</summary>
    Public Class CellStyleCollection
        Friend mGrid As C1FlexGridBase
        Private ReadOnly mStyles As New Dictionary(Of String, CellStyle)(StringComparer.OrdinalIgnoreCase)
        Public Sub New(ByVal styleInfo As String)
            For Each sName As String In [Enum].GetNames(GetType(CellStyleEnum))
                Add(sName)
            Next
            Item(CellStyleEnum.Fixed).BackColor = SystemColors.Control
            Item(CellStyleEnum.Highlight).BackColor = SystemColors.Highlight
            Item(CellStyleEnum.Highlight).ForeColor = SystemColors.HighlightText
            Item(CellStyleEnum.GrandTotal).BackColor = Color.Black
            Item(CellStyleEnum.GrandTotal).ForeColor = Color.White
            Item(CellStyleEnum.Subtotal0).BackColor = SystemColors.ControlDarkDark
            Item(CellStyleEnum.Subtotal0).ForeColor = Color.White
            Item(CellStyleEnum.Subtotal1).BackColor = SystemColors.ControlDark
            Item(CellStyleEnum.Subtotal1).ForeColor = Color.White
            For i As Integer = CellStyleEnum.Subtotal2 To CellStyleEnum.Subtotal4
                Item(CType(i, CellStyleEnum)).BackColor = SystemColors.Control
            Next
        End Sub
        ''' <summary>Nothing when no style has that name.</summary>
        Default Public ReadOnly Property Item(ByVal name As String) As CellStyle
            Get
                Dim oStyle As CellStyle = Nothing
                mStyles.TryGetValue(name, oStyle)
                Return oStyle
            End Get
        End Property
        Default Public ReadOnly Property Item(ByVal style As CellStyleEnum) As CellStyle
            Get
                Return Item(style.ToString())
            End Get
        End Property
        Public Function Add(ByVal name As String) As CellStyle
            Dim oStyle As New CellStyle(Me, name)
            mStyles(name) = oStyle
            Return oStyle
        End Function
        Public ReadOnly Property Normal As CellStyle
            Get
                Return Item(CellStyleEnum.Normal)
            End Get
        End Property
        Public ReadOnly Property Highlight As CellStyle
            Get
                Return Item(CellStyleEnum.Highlight)
            End Get
        End Property
    End Class

    ''' <summary>A block of cells from (r1, c1) to (r2, c2).</summary>
    Public Class CellRange
        Public r1, c1, r2, c2 As Integer
        Private ReadOnly mGrid As C1FlexGridBase
        Friend Sub New(ByVal grid As C1FlexGridBase, ByVal row1 As Integer, ByVal col1 As Integer, ByVal row2 As Integer, ByVal col2 As Integer)
            mGrid = grid
            r1 = Math.Min(row1, row2) : r2 = Math.Max(row1, row2)
            c1 = Math.Min(col1, col2) : c2 = Math.Max(col1, col2)
        End Sub
        ''' <summary>Reads the top-left cell; writes every cell.</summary>
        Public Property Data As Object
            Get
                Return mGrid(r1, c1)
            End Get
            Set(ByVal value As Object)
                For r As Integer = r1 To r2
                    For c As Integer = c1 To c2
                        mGrid(r, c) = value
                    Next
                Next
            End Set
        End Property
        ''' <summary>The top-left cell's own style (Nothing if it has none); setting gives it to every cell.</summary>
        Public Property Style As CellStyle
            Get
                Return mGrid.GetCellStyle(r1, c1)
            End Get
            Set(ByVal value As CellStyle)
                For r As Integer = r1 To r2
                    For c As Integer = c1 To c2
                        mGrid.Rows(r).PSetCellStyle(mGrid.Cols(c), value)
                    Next
                Next
                mGrid.Invalidate()
            End Set
        End Property
        ''' <summary>A copy of the style the top-left cell is drawn with.</summary>
        Public ReadOnly Property StyleDisplay As CellStyle
            Get
                Dim oStyle As New CellStyle(Nothing, "")
                Dim oOwn As CellStyle = Style
                If oOwn IsNot Nothing Then
                    oStyle.BackColor = oOwn.BackColor : oStyle.ForeColor = oOwn.ForeColor
                    oStyle.mFont = oOwn.mFont : oStyle.TextAlign = oOwn.TextAlign
                End If
                Return oStyle
            End Get
        End Property
    End Class
End Namespace

Namespace C1.Win.C1FlexGrid.Util.BaseControls
    Public Enum BorderStyleEnum
        Fixed3D
        None
        Light3D
    End Enum
End Namespace
