' Stands in for ComponentOne's C1.Win.C1FlexGrid (C1.Win.C1FlexGrid.dll): the C1FlexGrid control.
' It draws itself with GDI+ and edits a cell in a Windows Forms TextBox (or a ComboBox for a
' column with a DataMap). It binds to a DataSet table, a DataTable or a DataView, or holds its own
' cells; it sorts, adds subtotal rows with an outline, merges equal cells, prints, and raises the
' events the forms handle when the user edits, moves, sorts or resizes.
Imports System.ComponentModel
Imports System.Drawing.Printing

Namespace C1.Win.C1FlexGrid

    Public Class C1FlexGrid
        Inherits C1FlexGridBase
    End Class

    Public Class C1FlexGridBase
        Inherits Control
        Implements ISupportInitialize

        Private Structure Band
            Public Index, Pos, Size As Integer
        End Structure
        Private Class GridLayout
            Public Area As Rectangle
            Public RowBands, ColBands As List(Of Band)
            Public FixW, FixH As Integer
        End Class

        Private ReadOnly mRows As RowCollection
        Private ReadOnly mCols As ColumnCollection
        Private ReadOnly mTree As GridTree
        Private mStyles As CellStyleCollection
        Private mPrinter As GridPrinter
        Private mDataSource As Object
        Private mDataMember As String
        Private mView As DataView
        Private mDirty As Boolean
        Private mRow As Integer = -1, mCol As Integer = -1, mRowSel As Integer = -1, mColSel As Integer = -1
        Private mTopRow, mScrollX As Integer
        Private ReadOnly mVBar As New VScrollBar
        Private ReadOnly mHBar As New HScrollBar
        Private mUpdating As Boolean
        Private mEditor As Control
        Private mEditRow, mEditCol As Integer
        Private mRedraw As Boolean = True
        Private mSortCol As Integer = -1
        Private mSortDesc As Boolean
        Private mDrag, mDragIndex, mDragPos As Integer
        Private mPrintRow As Integer
        Private mPrinting As Boolean
        Private mMaxLevel As Integer

        Public Event AfterEdit(ByVal sender As Object, ByVal e As RowColEventArgs)
        ''' <summary>Before a cell's editor opens; Cancel keeps the cell as it is.</summary>
        Public Event BeforeEdit(ByVal sender As Object, ByVal e As RowColEventArgs)
        Public Event AfterResizeColumn(ByVal sender As Object, ByVal e As RowColEventArgs)
        Public Event AfterResizeRow(ByVal sender As Object, ByVal e As RowColEventArgs)
        Public Event AfterRowColChange(ByVal sender As Object, ByVal e As RangeEventArgs)
        Public Event AfterSort(ByVal sender As Object, ByVal e As SortColEventArgs)
        ''' <summary>Raised for every cell drawn while DrawMode is OwnerDraw.</summary>
        Public Event OwnerDrawCell(ByVal sender As Object, ByVal e As OwnerDrawCellEventArgs)

        Public Property AllowEditing As Boolean = True
        Public Property AllowSorting As AllowSortingEnum = AllowSortingEnum.SingleColumn
        Public Property AllowResizing As AllowResizingEnum = AllowResizingEnum.Columns
        Public Property AllowMerging As AllowMergingEnum
        Public Property AllowDelete As Boolean
        Public Property AllowDragging As AllowDraggingEnum
        Public Property SelectionMode As SelectionModeEnum
        Public Property HighLight As HighLightEnum = HighLightEnum.Always
        Public Property FocusRect As FocusRectEnum = FocusRectEnum.Light
        Public Property DrawMode As DrawModeEnum
        Public Property SubtotalPosition As SubtotalPositionEnum = SubtotalPositionEnum.BelowData
        Public Property BorderStyle As Util.BaseControls.BorderStyleEnum
        Public Property ScrollBars As System.Windows.Forms.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Public Property ScrollTrack As Boolean = True
        Public Property ShowCursor As Boolean
        Public Property ShowSort As Boolean = True

        Public Sub New()
            mRows = New RowCollection(Me)
            mCols = New ColumnCollection(Me)
            mTree = New GridTree(Me)
            mStyles = New CellStyleCollection("") With {.mGrid = Me}
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint Or ControlStyles.OptimizedDoubleBuffer Or
                     ControlStyles.ResizeRedraw Or ControlStyles.Selectable Or ControlStyles.SupportsTransparentBackColor, True)
            BackColor = SystemColors.Window
            mRows.Count = 50
            mCols.Count = 10
            mRow = 1 : mCol = 1 : mRowSel = 1 : mColSel = 1
            mVBar.Visible = False
            mHBar.Visible = False
            AddHandler mVBar.ValueChanged, AddressOf PScrolled
            AddHandler mHBar.ValueChanged, AddressOf PScrolled
            Controls.Add(mVBar)
            Controls.Add(mHBar)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

#Region " Rows, columns, styles, data "
        Public ReadOnly Property Rows As RowCollection
            Get
                PSync()
                Return mRows
            End Get
        End Property
        Public ReadOnly Property Cols As ColumnCollection
            Get
                Return mCols
            End Get
        End Property
        Public ReadOnly Property Tree As GridTree
            Get
                Return mTree
            End Get
        End Property
        Public Property Styles As CellStyleCollection
            Get
                Return mStyles
            End Get
            Set(ByVal value As CellStyleCollection)
                mStyles = value
                value.mGrid = Me
                Invalidate()
            End Set
        End Property
        Public ReadOnly Property PrintParameters As GridPrinter
            Get
                If mPrinter Is Nothing Then mPrinter = New GridPrinter(Me)
                Return mPrinter
            End Get
        End Property
        ''' <summary>False stops drawing while many changes are made.</summary>
        Public Property Redraw As Boolean
            Get
                Return mRedraw
            End Get
            Set(ByVal value As Boolean)
                mRedraw = value
                If value Then Invalidate()
            End Set
        End Property

        ''' <summary>The designer's column layout: "count,fixed,...,default width,Columns:i{Width:n;...}".</summary>
        Public Property ColumnInfo As String
            Get
                Return ""
            End Get
            Set(ByVal value As String)
                If String.IsNullOrEmpty(value) Then Return
                Dim iAt As Integer = value.IndexOf("Columns:")
                Dim asHead() As String = If(iAt < 0, value, value.Substring(0, iAt)).Split(","c)
                If asHead.Length > 1 AndAlso IsNumeric(asHead(0)) AndAlso IsNumeric(asHead(1)) AndAlso Not PBound Then
                    mCols.Count = CInt(asHead(0))
                    mCols.Fixed = CInt(asHead(1))
                End If
                If asHead.Length > 5 AndAlso IsNumeric(asHead(5)) Then mCols.DefaultSize = CInt(asHead(5))
                If iAt < 0 Then Return
                For Each sCol As String In value.Substring(iAt + 8).Split(ChrW(9))
                    Dim iBrace As Integer = sCol.IndexOf("{"c)
                    If iBrace < 1 OrElse Not IsNumeric(sCol.Substring(0, iBrace)) Then Continue For
                    Dim iCol As Integer = CInt(sCol.Substring(0, iBrace))
                    If iCol >= mCols.Count Then Continue For
                    For Each sPair As String In sCol.Substring(iBrace + 1).TrimEnd("}"c).Split(";"c)
                        Dim asKV() As String = sPair.Split(":"c)
                        If asKV.Length <> 2 Then Continue For
                        Dim eAlign As TextAlignEnum
                        Select Case asKV(0).Trim()
                            Case "Width" : mCols(iCol).Width = CInt(asKV(1))
                            Case "AllowEditing" : mCols(iCol).AllowEditing = CBool(asKV(1))
                            Case "TextAlign" : If [Enum].TryParse(asKV(1), eAlign) Then mCols(iCol).TextAlign = eAlign
                        End Select
                    Next
                Next
            End Set
        End Property

        Public Property DataSource As Object
            Get
                Return mDataSource
            End Get
            Set(ByVal value As Object)
                SetDataBinding(value, "")
            End Set
        End Property

        Friend ReadOnly Property PBound As Boolean
            Get
                Return mView IsNot Nothing
            End Get
        End Property

        ''' <summary>Binds to a DataSet's table (by name, else its first), a DataTable or a DataView;
        ''' Nothing unbinds. Data columns and rows are made anew; fixed ones stay.</summary>
        Public Sub SetDataBinding(ByVal dataSource As Object, ByVal dataMember As String)
            PEndEdit(False)
            If mView IsNot Nothing Then RemoveHandler mView.ListChanged, AddressOf PListChanged
            mDataSource = dataSource
            mDataMember = dataMember
            Dim oTable As DataTable = TryCast(dataSource, DataTable)
            Dim oSet As DataSet = TryCast(dataSource, DataSet)
            If oSet IsNot Nothing Then
                If Not String.IsNullOrEmpty(dataMember) AndAlso oSet.Tables.Contains(dataMember) Then
                    oTable = oSet.Tables(dataMember)
                ElseIf oSet.Tables.Count > 0 Then
                    oTable = oSet.Tables(0)
                End If
            End If
            mView = TryCast(dataSource, DataView)
            If mView Is Nothing AndAlso oTable IsNot Nothing Then mView = oTable.DefaultView
            mCols.List.RemoveRange(mCols.Fixed, mCols.List.Count - mCols.Fixed)
            If mView IsNot Nothing Then
                AddHandler mView.ListChanged, AddressOf PListChanged
                For Each oDC As DataColumn In mView.Table.Columns
                    Dim oCol As New Column(Me) With {.Name = oDC.ColumnName, .DataType = oDC.DataType, .Bound = True}
                    mCols.List.Add(oCol)
                    If mRows.Fixed > 0 Then mRows.List(0).Values(oCol) = oDC.Caption
                Next
            End If
            mSortCol = -1
            PBindRows()
            mRow = -1 : mCol = -1
            If mRows.List.Count > mRows.Fixed AndAlso mCols.Count > mCols.Fixed Then
                mRow = mRows.Fixed : mCol = mCols.Fixed
            End If
            mRowSel = mRow : mColSel = mCol
            mTopRow = 0 : mScrollX = 0
        End Sub

        ''' <summary>Rebuilds the data rows from the bound view, keeping each data row's own state.</summary>
        Private Sub PBindRows()
            mDirty = False
            Dim oOld As New Dictionary(Of DataRow, Row)
            For i As Integer = mRows.Fixed To mRows.List.Count - 1
                Dim oRow As Row = mRows.List(i)
                If oRow.DataRow IsNot Nothing AndAlso Not oOld.ContainsKey(oRow.DataRow) Then oOld.Add(oRow.DataRow, oRow)
            Next
            mRows.List.RemoveRange(mRows.Fixed, mRows.List.Count - mRows.Fixed)
            If mView IsNot Nothing Then
                For Each oDRV As DataRowView In mView
                    Dim oRow As Row = Nothing
                    If Not oOld.TryGetValue(oDRV.Row, oRow) Then oRow = New Row(Me) With {.DataRow = oDRV.Row}
                    mRows.List.Add(oRow)
                Next
            End If
            PChanged()
        End Sub

        Private Sub PListChanged(ByVal sender As Object, ByVal e As ListChangedEventArgs)
            Select Case e.ListChangedType
                Case ListChangedType.ItemChanged
                    Invalidate()
                Case ListChangedType.PropertyDescriptorAdded, ListChangedType.PropertyDescriptorDeleted, ListChangedType.PropertyDescriptorChanged
                    SetDataBinding(mDataSource, mDataMember)
                Case Else
                    mDirty = True
                    Invalidate()
            End Select
        End Sub

        Friend Sub PSync()
            If mDirty Then PBindRows()
        End Sub

        ''' <summary>After a change of rows or columns: keeps the cursor on the grid and redraws.</summary>
        Friend Sub PChanged()
            If mRow >= mRows.List.Count OrElse mCol >= mCols.List.Count Then
                mRow = Math.Min(mRow, mRows.List.Count - 1) : mCol = Math.Min(mCol, mCols.List.Count - 1)
                If mRow < mRows.Fixed OrElse mCol < 0 Then mRow = -1
                mRowSel = mRow : mColSel = mCol
            End If
            Invalidate()
        End Sub

        Friend Function PGetData(ByVal oRow As Row, ByVal oCol As Column) As Object
            If oRow.DataRow IsNot Nothing AndAlso oCol.Bound Then
                If oRow.DataRow.RowState = DataRowState.Deleted OrElse oRow.DataRow.RowState = DataRowState.Detached Then Return Nothing
                Return oRow.DataRow(oCol.Name)
            End If
            Dim oValue As Object = Nothing
            oRow.Values.TryGetValue(oCol, oValue)
            Return oValue
        End Function

        Friend Sub PSetData(ByVal oRow As Row, ByVal oCol As Column, ByVal value As Object)
            If oRow.DataRow IsNot Nothing AndAlso oCol.Bound Then
                oRow.DataRow(oCol.Name) = If(value Is Nothing, DBNull.Value, value)
            Else
                oRow.Values(oCol) = value
            End If
            Invalidate()
        End Sub

        Default Public Property Item(ByVal row As Integer, ByVal col As Integer) As Object
            Get
                Return PGetData(Rows(row), mCols(col))
            End Get
            Set(ByVal value As Object)
                PSetData(Rows(row), mCols(col), value)
            End Set
        End Property

        ''' <summary>The cell's own style, Nothing if it has none.</summary>
        Public Function GetCellStyle(ByVal row As Integer, ByVal col As Integer) As CellStyle
            Dim oRow As Row = Rows(row)
            Dim oStyle As CellStyle = Nothing
            If oRow.CellStyles IsNot Nothing Then oRow.CellStyles.TryGetValue(mCols(col), oStyle)
            Return oStyle
        End Function

        Public Function GetCellRange(ByVal row As Integer, ByVal col As Integer) As CellRange
            Return New CellRange(Me, row, col, row, col)
        End Function
        Public Function GetCellRange(ByVal row1 As Integer, ByVal col1 As Integer, ByVal row2 As Integer, ByVal col2 As Integer) As CellRange
            Return New CellRange(Me, row1, col1, row2, col2)
        End Function

        ''' <summary>Empties every cell the grid holds itself (bound data stays).</summary>
        Public Sub Clear(ByVal flags As ClearFlags)
            For Each oRow As Row In Rows.List
                oRow.Values.Clear()
            Next
            Invalidate()
        End Sub
#End Region

#Region " Cursor and selection "
        ''' <summary>The cursor row (-1: none). Setting it also ends the selection there.</summary>
        Public Property Row As Integer
            Get
                Return mRow
            End Get
            Set(ByVal value As Integer)
                PSelect(value, mCol, value, mCol)
            End Set
        End Property
        Public Property Col As Integer
            Get
                Return mCol
            End Get
            Set(ByVal value As Integer)
                PSelect(mRow, value, mRow, value)
            End Set
        End Property
        ''' <summary>The row at the other end of the selection.</summary>
        Public Property RowSel As Integer
            Get
                Return mRowSel
            End Get
            Set(ByVal value As Integer)
                mRowSel = value
                Invalidate()
            End Set
        End Property
        Public ReadOnly Property Selection As CellRange
            Get
                If PRowMode() Then Return New CellRange(Me, mRow, mCols.Fixed, mRowSel, mCols.Count - 1)
                Return New CellRange(Me, mRow, mCol, mRowSel, mColSel)
            End Get
        End Property

        Private Function PRowMode() As Boolean
            Return SelectionMode = SelectionModeEnum.Row OrElse SelectionMode = SelectionModeEnum.RowRange
        End Function

        Private Sub PSelect(ByVal r As Integer, ByVal c As Integer, ByVal rs As Integer, ByVal cs As Integer)
            If r >= 0 AndAlso c < 0 Then c = Math.Min(mCols.Fixed, mCols.Count - 1) : cs = c
            If SelectionMode = SelectionModeEnum.Cell OrElse SelectionMode = SelectionModeEnum.Row Then rs = r : cs = c
            Dim bChanged As Boolean = r <> mRow OrElse c <> mCol
            mRow = r : mCol = c : mRowSel = rs : mColSel = cs
            PEnsureVisible(rs, cs)
            Invalidate()
            If bChanged Then RaiseEvent AfterRowColChange(Me, New RangeEventArgs)
        End Sub

        Private Sub PExtend(ByVal r As Integer, ByVal c As Integer)
            If SelectionMode = SelectionModeEnum.Cell OrElse SelectionMode = SelectionModeEnum.Row Then Return
            mRowSel = r : mColSel = c
            PEnsureVisible(r, c)
            Invalidate()
        End Sub

        Private Function PSelected(ByVal r As Integer, ByVal c As Integer) As Boolean
            If mRow < 0 OrElse HighLight = HighLightEnum.Never OrElse (HighLight = HighLightEnum.WithFocus AndAlso Not ContainsFocus) Then Return False
            If r < Math.Min(mRow, mRowSel) OrElse r > Math.Max(mRow, mRowSel) Then Return False
            If PRowMode() Then Return True
            If r = mRow AndAlso c = mCol Then Return False
            Return c >= Math.Min(mCol, mColSel) AndAlso c <= Math.Max(mCol, mColSel)
        End Function
#End Region

#Region " Sorting, subtotals "
        Public Sub Sort(ByVal flags As SortFlags, ByVal col As Integer)
            Sort(flags, col, col)
        End Sub
        ''' <summary>Orders the data rows by columns col1 to col2 (stable); subtotal rows go.</summary>
        Public Sub Sort(ByVal flags As SortFlags, ByVal col1 As Integer, ByVal col2 As Integer)
            PSync()
            PClearNodes()
            Dim iSign As Integer = If((flags And SortFlags.Descending) <> 0, -1, 1)
            mSortCol = col1
            mSortDesc = iSign < 0
            ' A bound grid sorts its view, so the order outlives changes of the data.
            Dim asSort As New List(Of String)
            For c As Integer = col1 To col2
                If PBound AndAlso mCols(c).Bound Then asSort.Add("[" & mCols(c).Name & "]" & If(iSign < 0, " DESC", " ASC"))
            Next
            If asSort.Count = col2 - col1 + 1 Then
                mView.Sort = String.Join(",", asSort)
                PBindRows()
                Return
            End If
            Dim oData As List(Of Row) = mRows.List.GetRange(mRows.Fixed, mRows.List.Count - mRows.Fixed)
            Dim oOrder As New Dictionary(Of Row, Integer)
            For i As Integer = 0 To oData.Count - 1
                oOrder(oData(i)) = i
            Next
            oData.Sort(Function(a As Row, b As Row) As Integer
                           For c As Integer = col1 To col2
                               Dim n As Integer = PCompare(PGetData(a, mCols(c)), PGetData(b, mCols(c)))
                               If n <> 0 Then Return n * iSign
                           Next
                           Return oOrder(a).CompareTo(oOrder(b))
                       End Function)
            mRows.List.RemoveRange(mRows.Fixed, oData.Count)
            mRows.List.AddRange(oData)
            PChanged()
        End Sub

        Private Shared Function PCompare(ByVal a As Object, ByVal b As Object) As Integer
            Dim bNullA As Boolean = a Is Nothing OrElse IsDBNull(a)
            Dim bNullB As Boolean = b Is Nothing OrElse IsDBNull(b)
            If bNullA OrElse bNullB Then Return If(bNullA, If(bNullB, 0, -1), 1)
            If PIsNumber(a) AndAlso PIsNumber(b) Then Return CDbl(a).CompareTo(CDbl(b))
            If a.GetType() Is b.GetType() AndAlso TypeOf a Is IComparable AndAlso Not TypeOf a Is String Then Return DirectCast(a, IComparable).CompareTo(b)
            Return String.Compare(a.ToString(), b.ToString(), StringComparison.CurrentCulture)
        End Function

        Private Shared Function PIsNumber(ByVal value As Object) As Boolean
            If value Is Nothing Then Return False
            Dim eCode As TypeCode = Type.GetTypeCode(value.GetType())
            Return eCode >= TypeCode.SByte AndAlso eCode <= TypeCode.Decimal
        End Function

        ''' <summary>Clear removes all subtotal rows.</summary>
        Public Sub Subtotal(ByVal aggType As AggregateEnum)
            If aggType = AggregateEnum.Clear Then PClearNodes()
        End Sub
        ''' <summary>Groups on the columns from the first scrollable one to groupOn (-1: one group of all rows).</summary>
        Public Sub Subtotal(ByVal aggType As AggregateEnum, ByVal level As Integer, ByVal groupOn As Integer, ByVal totalOn As Integer, ByVal caption As String)
            Subtotal(aggType, level, mCols.Fixed, groupOn, totalOn, caption)
        End Sub
        ''' <summary>Adds (or fills) a subtotal row of the given level for each run of data rows with
        ''' equal values in columns groupFrom to groupTo, holding the sum of column totalOn. The
        ''' caption ("{0}" is the group's value) goes in the tree column, else the group column.</summary>
        Public Sub Subtotal(ByVal aggType As AggregateEnum, ByVal level As Integer, ByVal groupFrom As Integer, ByVal groupTo As Integer, ByVal totalOn As Integer, ByVal caption As String)
            If aggType = AggregateEnum.Clear Then PClearNodes() : Return
            PSync()
            Dim oList As List(Of Row) = mRows.List
            Dim oGroups As New List(Of List(Of Row))
            Dim oGroup As List(Of Row) = Nothing
            Dim sKey As String = Nothing
            For i As Integer = mRows.Fixed To oList.Count - 1
                Dim oRow As Row = oList(i)
                If oRow.IsNode Then
                    If oRow.Level <= level Then oGroup = Nothing
                    Continue For
                End If
                Dim sRowKey As String = ""
                For c As Integer = Math.Max(groupFrom, 0) To groupTo
                    sRowKey &= Convert.ToString(PGetData(oRow, mCols(c))) & ChrW(0)
                Next
                If oGroup Is Nothing OrElse sRowKey <> sKey Then oGroup = New List(Of Row) : oGroups.Add(oGroup) : sKey = sRowKey
                oGroup.Add(oRow)
            Next
            Dim iTextCol As Integer = If(mTree.Column >= 0 AndAlso mTree.Column < mCols.Count, mTree.Column, If(groupTo >= 0, groupTo, mCols.Fixed))
            For Each oGroup In oGroups
                Dim oFirst As Row = oGroup(0)
                Dim oNode As Row = oList.Find(Function(x) x.IsNode AndAlso x.Level = level AndAlso x.GroupFirst Is oFirst)
                If oNode Is Nothing Then
                    oNode = New Row(Me) With {.IsNode = True, .Level = level, .GroupFirst = oFirst}
                    Dim iAt As Integer
                    If SubtotalPosition = SubtotalPositionEnum.AboveData Then
                        iAt = oList.IndexOf(oFirst)
                        Do While iAt > mRows.Fixed AndAlso oList(iAt - 1).IsNode AndAlso oList(iAt - 1).Level > level
                            iAt -= 1
                        Loop
                    Else
                        iAt = oList.IndexOf(oGroup(oGroup.Count - 1)) + 1
                        Do While iAt < oList.Count AndAlso oList(iAt).IsNode AndAlso oList(iAt).Level > level
                            iAt += 1
                        Loop
                    End If
                    oList.Insert(iAt, oNode)
                    Dim sValue As String = If(groupTo >= 0 AndAlso groupTo < mCols.Count, Convert.ToString(PGetData(oFirst, mCols(groupTo))), "")
                    If iTextCol < mCols.Count Then oNode.Values(mCols(iTextCol)) = caption.Replace("{0}", sValue)
                End If
                Dim dSum As Decimal = 0
                For Each oRow As Row In oGroup
                    Dim oValue As Object = PGetData(oRow, mCols(totalOn))
                    If oValue IsNot Nothing AndAlso Not IsDBNull(oValue) AndAlso IsNumeric(oValue) Then dSum += CDec(oValue)
                Next
                oNode.Values(mCols(totalOn)) = dSum
            Next
            PChanged()
        End Sub

        Private Sub PClearNodes()
            mRows.List.RemoveAll(Function(x) x.IsNode)
            PChanged()
        End Sub
#End Region

#Region " Layout "
        Private Function PArea() As Rectangle
            Return New Rectangle(0, 0, ClientSize.Width - If(mVBar.Visible, mVBar.Width, 0), ClientSize.Height - If(mHBar.Visible, mHBar.Height, 0))
        End Function

        ''' <summary>Indexes of the rows shown: visible, and not inside a closed outline node.</summary>
        Private Function PShownRows() As List(Of Integer)
            Dim oList As List(Of Row) = mRows.List
            Dim abHidden(oList.Count) As Boolean
            Dim iStep As Integer = If(SubtotalPosition = SubtotalPositionEnum.AboveData, 1, -1)
            For i As Integer = mRows.Fixed To oList.Count - 1
                Dim oRow As Row = oList(i)
                If Not (oRow.IsNode AndAlso oRow.Collapsed) Then Continue For
                Dim j As Integer = i + iStep
                Do While j >= mRows.Fixed AndAlso j < oList.Count AndAlso Not (oList(j).IsNode AndAlso oList(j).Level <= oRow.Level)
                    abHidden(j) = True
                    j += iStep
                Loop
            Next
            Dim oShown As New List(Of Integer)
            For i As Integer = 0 To oList.Count - 1
                If Not abHidden(i) AndAlso oList(i).Visible Then oShown.Add(i)
            Next
            Return oShown
        End Function

        Private Function PRowBands(ByVal oShown As List(Of Integer), ByVal iFirst As Integer, ByVal iHeight As Integer) As List(Of Band)
            Dim oBands As New List(Of Band)
            Dim y, k As Integer
            Do While k < oShown.Count AndAlso oShown(k) < mRows.Fixed
                Dim h As Integer = mRows.List(oShown(k)).HeightDisplay
                oBands.Add(New Band With {.Index = oShown(k), .Pos = y, .Size = h})
                y += h : k += 1
            Loop
            k += iFirst
            Do While k < oShown.Count AndAlso y < iHeight
                Dim h As Integer = mRows.List(oShown(k)).HeightDisplay
                oBands.Add(New Band With {.Index = oShown(k), .Pos = y, .Size = h})
                y += h : k += 1
            Loop
            Return oBands
        End Function

        Private Function PColBands(ByVal iScrollX As Integer) As List(Of Band)
            Dim oBands As New List(Of Band)
            Dim x As Integer
            For i As Integer = 0 To mCols.Count - 1
                If i = mCols.Fixed Then x -= iScrollX
                Dim oCol As Column = mCols(i)
                If oCol.Visible Then oBands.Add(New Band With {.Index = i, .Pos = x, .Size = oCol.WidthDisplay}) : x += oCol.WidthDisplay
            Next
            Return oBands
        End Function

        Private Shared Function PFixedSize(ByVal oBands As List(Of Band), ByVal iFixed As Integer) As Integer
            Dim iSize As Integer
            For Each oBand As Band In oBands
                If oBand.Index < iFixed Then iSize += oBand.Size
            Next
            Return iSize
        End Function

        Private Function PLayout() As GridLayout
            PSync()
            Dim oLayout As New GridLayout With {.Area = PArea()}
            oLayout.RowBands = PRowBands(PShownRows(), mTopRow, oLayout.Area.Height)
            oLayout.ColBands = PColBands(mScrollX)
            oLayout.FixW = PFixedSize(oLayout.ColBands, mCols.Fixed)
            oLayout.FixH = PFixedSize(oLayout.RowBands, mRows.Fixed)
            Return oLayout
        End Function

        Private Function PHit(ByVal oLayout As GridLayout, ByVal x As Integer, ByVal y As Integer, ByRef r As Integer, ByRef c As Integer, ByRef oRect As Rectangle) As Boolean
            r = -1 : c = -1
            If Not oLayout.Area.Contains(x, y) Then Return False
            For Each b As Band In oLayout.RowBands
                If y >= b.Pos AndAlso y < b.Pos + b.Size AndAlso (b.Index < mRows.Fixed OrElse y >= oLayout.FixH) Then r = b.Index : oRect.Y = b.Pos : oRect.Height = b.Size
            Next
            For Each b As Band In oLayout.ColBands
                If x >= b.Pos AndAlso x < b.Pos + b.Size AndAlso (b.Index < mCols.Fixed OrElse x >= oLayout.FixW) Then c = b.Index : oRect.X = b.Pos : oRect.Width = b.Size
            Next
            Return r >= 0 AndAlso c >= 0
        End Function

        Private Function PCellRect(ByVal r As Integer, ByVal c As Integer) As Rectangle
            Dim oLayout As GridLayout = PLayout()
            Dim oRow As Band = oLayout.RowBands.Find(Function(b) b.Index = r)
            Dim oCol As Band = oLayout.ColBands.Find(Function(b) b.Index = c)
            If oRow.Size = 0 OrElse oCol.Size = 0 Then Return Rectangle.Empty
            Return New Rectangle(oCol.Pos, oRow.Pos, oCol.Size, oRow.Size)
        End Function

        Private Sub PEnsureVisible(ByVal r As Integer, ByVal c As Integer)
            PSync()
            Dim oArea As Rectangle = PArea()
            If r >= mRows.Fixed AndAlso r < mRows.List.Count Then
                Dim oShown As List(Of Integer) = PShownRows()
                Dim iFixed As Integer = oShown.FindAll(Function(i) i < mRows.Fixed).Count
                Dim iFixH As Integer = PFixedSize(PRowBands(oShown, 0, 0), mRows.Fixed)
                Dim k As Integer = oShown.IndexOf(r) - iFixed
                If k >= 0 AndAlso k < mTopRow Then
                    mTopRow = k
                ElseIf k >= 0 Then
                    Dim h As Integer = mRows.List(r).HeightDisplay
                    Dim t As Integer = k
                    Do While t > 0 AndAlso h + mRows.List(oShown(iFixed + t - 1)).HeightDisplay <= oArea.Height - iFixH
                        t -= 1
                        h += mRows.List(oShown(iFixed + t)).HeightDisplay
                    Loop
                    If mTopRow < t Then mTopRow = t
                End If
            End If
            If c >= mCols.Fixed AndAlso c < mCols.Count Then
                Dim x, iFixW As Integer
                For i As Integer = 0 To c - 1
                    If Not mCols(i).Visible Then Continue For
                    If i < mCols.Fixed Then iFixW += mCols(i).WidthDisplay Else x += mCols(i).WidthDisplay
                Next
                Dim w As Integer = mCols(c).WidthDisplay
                If x < mScrollX Then
                    mScrollX = x
                ElseIf x + w > mScrollX + oArea.Width - iFixW Then
                    mScrollX = Math.Min(x, x + w - (oArea.Width - iFixW))
                End If
            End If
            PUpdateScrollBars()
        End Sub

        Private Sub PUpdateScrollBars()
            If mUpdating Then Return
            mUpdating = True
            Try
                Dim oShown As List(Of Integer) = PShownRows()
                Dim oHeights As New List(Of Integer)
                Dim iFixH, iBodyH, iFixW, iBodyW As Integer
                For Each i As Integer In oShown
                    Dim h As Integer = mRows.List(i).HeightDisplay
                    If i < mRows.Fixed Then iFixH += h Else oHeights.Add(h) : iBodyH += h
                Next
                For i As Integer = 0 To mCols.Count - 1
                    If Not mCols(i).Visible Then Continue For
                    If i < mCols.Fixed Then iFixW += mCols(i).WidthDisplay Else iBodyW += mCols(i).WidthDisplay
                Next
                Dim w As Integer = ClientSize.Width, h0 As Integer = ClientSize.Height
                Dim bV, bH As Boolean
                For iPass As Integer = 1 To 2
                    bH = (ScrollBars And System.Windows.Forms.ScrollBars.Horizontal) <> 0 AndAlso iFixW + iBodyW > w - If(bV, mVBar.Width, 0)
                    bV = (ScrollBars And System.Windows.Forms.ScrollBars.Vertical) <> 0 AndAlso iFixH + iBodyH > h0 - If(bH, mHBar.Height, 0)
                Next
                Dim iAvailH As Integer = h0 - If(bH, mHBar.Height, 0) - iFixH
                Dim iFit, iSum As Integer
                For t As Integer = oHeights.Count - 1 To 0 Step -1
                    If iSum + oHeights(t) > iAvailH AndAlso iFit > 0 Then Exit For
                    iSum += oHeights(t) : iFit += 1
                Next
                Dim iMaxTop As Integer = Math.Max(0, oHeights.Count - iFit)
                mTopRow = Math.Max(0, Math.Min(mTopRow, iMaxTop))
                Dim iAvailW As Integer = w - If(bV, mVBar.Width, 0) - iFixW
                Dim iMaxX As Integer = Math.Max(0, iBodyW - iAvailW)
                mScrollX = Math.Max(0, Math.Min(mScrollX, iMaxX))
                mVBar.Visible = bV
                If bV Then
                    mVBar.SetBounds(w - mVBar.Width, 0, mVBar.Width, h0 - If(bH, mHBar.Height, 0))
                    mVBar.Maximum = iMaxTop + Math.Max(1, iFit) - 1
                    mVBar.LargeChange = Math.Max(1, iFit)
                    mVBar.Value = mTopRow
                End If
                mHBar.Visible = bH
                If bH Then
                    mHBar.SetBounds(0, h0 - mHBar.Height, w - If(bV, mVBar.Width, 0), mHBar.Height)
                    mHBar.Maximum = iMaxX + Math.Max(1, iAvailW) - 1
                    mHBar.LargeChange = Math.Max(1, iAvailW)
                    mHBar.SmallChange = 20
                    mHBar.Value = mScrollX
                End If
            Finally
                mUpdating = False
            End Try
        End Sub

        Private Sub PScrolled(ByVal sender As Object, ByVal e As EventArgs)
            If mUpdating Then Return
            PEndEdit(True)
            mTopRow = mVBar.Value
            mScrollX = mHBar.Value
            Invalidate()
        End Sub
#End Region

#Region " Drawing and printing "
        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            If Not mRedraw Then Return
            PSync()
            PUpdateScrollBars()
            MyBase.OnPaintBackground(e)
            Dim oLayout As GridLayout = PLayout()
            PDrawBands(e.Graphics, oLayout.RowBands, oLayout.ColBands, oLayout.Area)
            e.Graphics.ResetClip()
            Select Case BorderStyle
                Case Util.BaseControls.BorderStyleEnum.Fixed3D
                    ControlPaint.DrawBorder3D(e.Graphics, ClientRectangle, Border3DStyle.Sunken)
                Case Util.BaseControls.BorderStyleEnum.Light3D
                    ControlPaint.DrawBorder(e.Graphics, ClientRectangle, SystemColors.ControlDark, ButtonBorderStyle.Solid)
            End Select
        End Sub

        ''' <summary>Draws the cells column by column; equal cells of merging columns as one.</summary>
        Private Sub PDrawBands(ByVal g As Graphics, ByVal oRowBands As List(Of Band), ByVal oColBands As List(Of Band), ByVal oArea As Rectangle)
            Dim iFixW As Integer = PFixedSize(oColBands, mCols.Fixed)
            Dim iFixH As Integer = PFixedSize(oRowBands, mRows.Fixed)
            mMaxLevel = -1
            For Each oRow As Row In mRows.List
                If oRow.IsNode Then mMaxLevel = Math.Max(mMaxLevel, oRow.Level)
            Next
            For Each oCB As Band In oColBands
                If oCB.Size <= 0 OrElse oCB.Pos >= oArea.Width Then Continue For
                Dim bFixC As Boolean = oCB.Index < mCols.Fixed
                Dim k As Integer = 0
                Do While k < oRowBands.Count
                    Dim m As Integer = k
                    Do While m + 1 < oRowBands.Count AndAlso PMerged(oRowBands(m).Index, oRowBands(m + 1).Index, oCB.Index)
                        m += 1
                    Loop
                    Dim oRB As Band = oRowBands(k)
                    Dim oRect As New Rectangle(oArea.X + oCB.Pos, oArea.Y + oRB.Pos, oCB.Size, oRowBands(m).Pos + oRowBands(m).Size - oRB.Pos)
                    If oRect.Height > 0 Then
                        Dim bFixR As Boolean = oRB.Index < mRows.Fixed
                        g.SetClip(New Rectangle(oArea.X + If(bFixC, 0, iFixW), oArea.Y + If(bFixR, 0, iFixH),
                                                If(bFixC, iFixW, oArea.Width - iFixW), If(bFixR, iFixH, oArea.Height - iFixH)))
                        If DrawMode = DrawModeEnum.OwnerDraw Then
                            Dim oArgs As New OwnerDrawCellEventArgs(Me, g, oRB.Index, oCB.Index, oRect)
                            RaiseEvent OwnerDrawCell(Me, oArgs)
                            If Not oArgs.Handled Then PPaintCell(g, oRB.Index, oCB.Index, oRect)
                        Else
                            PPaintCell(g, oRB.Index, oCB.Index, oRect)
                        End If
                    End If
                    k = m + 1
                Loop
            Next
        End Sub

        Private Function PMerged(ByVal ra As Integer, ByVal rb As Integer, ByVal c As Integer) As Boolean
            If AllowMerging = AllowMergingEnum.None OrElse Not mCols(c).AllowMerging OrElse (ra < mRows.Fixed) <> (rb < mRows.Fixed) Then Return False
            Dim iFirst As Integer = c
            Do While iFirst > 0 AndAlso mCols(iFirst - 1).AllowMerging
                iFirst -= 1
            Loop
            For i As Integer = iFirst To c
                Dim sText As String = PText(mRows.List(ra), mCols(i))
                If sText = "" OrElse sText <> PText(mRows.List(rb), mCols(i)) Then Return False
            Next
            Return True
        End Function

        ''' <summary>The text a cell shows: mapped by DataMap, formatted by Format.</summary>
        Private Function PText(ByVal oRow As Row, ByVal oCol As Column) As String
            Dim oValue As Object = PGetData(oRow, oCol)
            If oValue Is Nothing OrElse IsDBNull(oValue) Then Return ""
            If oCol.DataMap IsNot Nothing Then
                For Each oEntry As DictionaryEntry In oCol.DataMap
                    If Convert.ToString(oEntry.Key) = Convert.ToString(oValue) Then Return Convert.ToString(oEntry.Value)
                Next
            End If
            If oCol.Format <> "" AndAlso TypeOf oValue Is IFormattable Then Return DirectCast(oValue, IFormattable).ToString(oCol.Format, Nothing)
            Return oValue.ToString()
        End Function

        Private Shared Sub PApply(ByVal oStyle As CellStyle, ByRef oBack As Color, ByRef oFore As Color, ByRef oFont As Font)
            If oStyle Is Nothing Then Return
            If oStyle.BackColor.A > 0 Then oBack = oStyle.BackColor
            If Not oStyle.ForeColor.IsEmpty Then oFore = oStyle.ForeColor
            If oStyle.mFont IsNot Nothing Then oFont = oStyle.mFont
        End Sub

        Private Shared Function PTrue(ByVal value As Object) As Boolean
            Try
                Return value IsNot Nothing AndAlso Not IsDBNull(value) AndAlso CBool(value)
            Catch ex As InvalidCastException
                Return False
            End Try
        End Function

        ''' <summary>The grid's own drawing of one cell: background, grid lines, outline, text or check box.</summary>
        Friend Sub PPaintCell(ByVal g As Graphics, ByVal r As Integer, ByVal c As Integer, ByVal oRect As Rectangle)
            Dim oRow As Row = mRows.List(r)
            Dim oCol As Column = mCols(c)
            Dim bFixed As Boolean = r < mRows.Fixed OrElse c < mCols.Fixed
            Dim oBack As Color = BackColor, oFore As Color = ForeColor, oFont As Font = Font
            PApply(mStyles.Normal, oBack, oFore, oFont)
            Dim eAlign As TextAlignEnum = If(bFixed, oCol.TextAlignFixed, oCol.TextAlign)
            If bFixed Then
                PApply(mStyles(CellStyleEnum.Fixed), oBack, oFore, oFont)
            Else
                If oRow.IsNode Then PApply(mStyles(If(oRow.Level < 0, "GrandTotal", "Subtotal" & Math.Min(oRow.Level, 4))), oBack, oFore, oFont)
                PApply(oRow.mStyle, oBack, oFore, oFont)
                PApply(GetCellStyle(r, c), oBack, oFore, oFont)
                If PSelected(r, c) Then PApply(mStyles.Highlight, oBack, oFore, oFont)
            End If
            Using oBrush As New SolidBrush(oBack)
                g.FillRectangle(oBrush, oRect)
            End Using
            Using oPen As New Pen(If(bFixed, SystemColors.ControlDark, mStyles.Normal.Border.Color))
                g.DrawLine(oPen, oRect.Right - 1, oRect.Top, oRect.Right - 1, oRect.Bottom - 1)
                g.DrawLine(oPen, oRect.Left, oRect.Bottom - 1, oRect.Right - 1, oRect.Bottom - 1)
            End Using
            Dim oText As Rectangle = Rectangle.Inflate(oRect, -2, 0)
            If Not bFixed AndAlso c = mTree.Column AndAlso mTree.Style <> TreeStyleFlags.None Then
                Dim iIndent As Integer = If(oRow.IsNode, Math.Max(oRow.Level, 0), mMaxLevel + 1) * 12
                If oRow.IsNode Then
                    Dim oBox As New Rectangle(oRect.X + iIndent + 2, oRect.Y + oRect.Height \ 2 - 4, 8, 8)
                    g.FillRectangle(Brushes.White, oBox)
                    g.DrawRectangle(Pens.Gray, oBox)
                    g.DrawLine(Pens.Black, oBox.X + 2, oBox.Y + 4, oBox.Right - 2, oBox.Y + 4)
                    If oRow.Collapsed Then g.DrawLine(Pens.Black, oBox.X + 4, oBox.Y + 2, oBox.X + 4, oBox.Bottom - 2)
                End If
                oText.X += iIndent + 12
                oText.Width -= iIndent + 12
            End If
            Dim oValue As Object = PGetData(oRow, oCol)
            If Not bFixed AndAlso Not oRow.IsNode AndAlso oCol.DataType Is GetType(Boolean) Then
                ControlPaint.DrawCheckBox(g, New Rectangle(oRect.X + (oRect.Width - 13) \ 2, oRect.Y + (oRect.Height - 13) \ 2, 13, 13),
                                          If(PTrue(oValue), ButtonState.Checked, ButtonState.Normal) Or ButtonState.Flat)
            Else
                Dim sText As String = PText(oRow, oCol)
                If eAlign = TextAlignEnum.GeneralCenter Then eAlign = If(PIsNumber(oValue), TextAlignEnum.RightCenter, TextAlignEnum.LeftCenter)
                Using oFormat As New StringFormat(StringFormatFlags.NoWrap)
                    oFormat.LineAlignment = StringAlignment.Center
                    oFormat.Trimming = StringTrimming.EllipsisCharacter
                    oFormat.Alignment = If(eAlign = TextAlignEnum.CenterCenter, StringAlignment.Center, If(eAlign = TextAlignEnum.RightCenter, StringAlignment.Far, StringAlignment.Near))
                    Using oBrush As New SolidBrush(oFore)
                        g.DrawString(sText, oFont, oBrush, oText, oFormat)
                    End Using
                End Using
            End If
            If ShowSort AndAlso c = mSortCol AndAlso r = mRows.Fixed - 1 Then
                Dim x As Integer = oRect.Right - 10, y As Integer = oRect.Y + oRect.Height \ 2
                g.FillPolygon(Brushes.Gray, If(mSortDesc, {New Point(x - 4, y - 2), New Point(x + 4, y - 2), New Point(x, y + 2)},
                                                        {New Point(x - 4, y + 2), New Point(x + 4, y + 2), New Point(x, y - 2)}))
            End If
            If r = mRow AndAlso c = mCol AndAlso Not mPrinting AndAlso Focused AndAlso FocusRect <> FocusRectEnum.None AndAlso Not PRowMode() Then
                ControlPaint.DrawFocusRectangle(g, Rectangle.Inflate(oRect, -1, -1))
            End If
        End Sub

        Friend Sub PBeginPrint(ByVal sender As Object, ByVal e As PrintEventArgs)
            mPrintRow = 0
        End Sub

        ''' <summary>Prints the header rows and as many further rows as fit on the page.</summary>
        Friend Sub PPrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs)
            PSync()
            Dim oShown As List(Of Integer) = PShownRows()
            Dim oBands As List(Of Band) = PRowBands(oShown, 0, 0)
            Dim iFixed As Integer = oBands.Count
            Dim y As Integer = PFixedSize(oBands, mRows.Fixed)
            Dim oBody As List(Of Integer) = oShown.FindAll(Function(i) i >= mRows.Fixed)
            Do While mPrintRow < oBody.Count
                Dim h As Integer = mRows.List(oBody(mPrintRow)).HeightDisplay
                If y + h > e.MarginBounds.Height AndAlso oBands.Count > iFixed Then Exit Do
                oBands.Add(New Band With {.Index = oBody(mPrintRow), .Pos = y, .Size = h})
                y += h : mPrintRow += 1
            Loop
            mPrinting = True
            Try
                PDrawBands(e.Graphics, oBands, PColBands(0), e.MarginBounds)
            Finally
                mPrinting = False
            End Try
            e.HasMorePages = mPrintRow < oBody.Count
        End Sub
#End Region

#Region " Mouse, keyboard, editing "
        Protected Overrides Sub OnResize(ByVal e As EventArgs)
            MyBase.OnResize(e)
            PUpdateScrollBars()
        End Sub
        Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
            MyBase.OnGotFocus(e)
            Invalidate()
        End Sub
        Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)
            MyBase.OnLostFocus(e)
            Invalidate()
        End Sub

        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            PEndEdit(True)
            Focus()
            If e.Button <> MouseButtons.Left Then Return
            Dim oLayout As GridLayout = PLayout()
            If PResizeHit(oLayout, e.X, e.Y) Then Return
            Dim r, c As Integer
            Dim oRect As Rectangle
            If Not PHit(oLayout, e.X, e.Y, r, c, oRect) Then Return
            If r < mRows.Fixed Then
                If c >= mCols.Fixed AndAlso AllowSorting <> AllowSortingEnum.None AndAlso mCols(c).AllowSorting Then
                    Sort(If(c = mSortCol AndAlso Not mSortDesc, SortFlags.Descending, SortFlags.Ascending), c)
                    RaiseEvent AfterSort(Me, New SortColEventArgs)
                ElseIf c >= mCols.Fixed AndAlso mRows.List.Count > mRows.Fixed Then
                    PSelect(mRows.Fixed, c, mRows.List.Count - 1, c)
                End If
                Return
            End If
            If c < mCols.Fixed Then
                PSelect(r, mCols.Fixed, r, mCols.Count - 1)
                Return
            End If
            Dim oRow As Row = mRows.List(r)
            If oRow.IsNode AndAlso c = mTree.Column AndAlso mTree.Style <> TreeStyleFlags.None AndAlso e.X < oRect.X + Math.Max(oRow.Level, 0) * 12 + 12 Then
                oRow.Collapsed = Not oRow.Collapsed
                PChanged()
                Return
            End If
            If (ModifierKeys And Keys.Shift) <> 0 AndAlso mRow >= 0 Then PExtend(r, c) Else PSelect(r, c, r, c)
            mDrag = 1
            If mCols(c).DataType Is GetType(Boolean) AndAlso Not oRow.IsNode Then PStartEdit(r, c, Nothing)
        End Sub

        ''' <summary>On a column edge in the header, or a row edge in the fixed column, starts a resize.</summary>
        Private Function PResizeHit(ByVal oLayout As GridLayout, ByVal x As Integer, ByVal y As Integer, Optional ByVal bStart As Boolean = True) As Boolean
            If (AllowResizing = AllowResizingEnum.Columns OrElse AllowResizing = AllowResizingEnum.Both) AndAlso y < oLayout.FixH Then
                For Each b As Band In oLayout.ColBands
                    If Math.Abs(x - (b.Pos + b.Size)) <= 3 AndAlso (b.Index < mCols.Fixed OrElse x > oLayout.FixW) Then
                        If bStart Then mDrag = 2 : mDragIndex = b.Index : mDragPos = b.Pos
                        Return True
                    End If
                Next
            End If
            If (AllowResizing = AllowResizingEnum.Rows OrElse AllowResizing = AllowResizingEnum.Both) AndAlso x < oLayout.FixW Then
                For Each b As Band In oLayout.RowBands
                    If Math.Abs(y - (b.Pos + b.Size)) <= 2 AndAlso (b.Index < mRows.Fixed OrElse y > oLayout.FixH) Then
                        If bStart Then mDrag = 3 : mDragIndex = b.Index : mDragPos = b.Pos
                        Return True
                    End If
                Next
            End If
            Return False
        End Function

        Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            Select Case mDrag
                Case 2
                    mCols(mDragIndex).Width = Math.Max(Math.Max(mCols.MinSize, 2), e.X - mDragPos)
                Case 3
                    mRows.List(mDragIndex).HeightDisplay = Math.Max(2, e.Y - mDragPos)
                Case 1
                    Dim r, c As Integer
                    Dim oRect As Rectangle
                    If e.Button = MouseButtons.Left AndAlso PHit(PLayout(), e.X, e.Y, r, c, oRect) AndAlso r >= mRows.Fixed AndAlso c >= mCols.Fixed AndAlso (r <> mRowSel OrElse c <> mColSel) Then PExtend(r, c)
                Case Else
                    Dim oLayout As GridLayout = PLayout()
                    Cursor = If(PResizeHit(oLayout, e.X, e.Y, False), If(e.Y < oLayout.FixH, Cursors.VSplit, Cursors.HSplit), Cursors.Default)
            End Select
        End Sub

        Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            If mDrag = 2 Then RaiseEvent AfterResizeColumn(Me, New RowColEventArgs(-1, mDragIndex))
            If mDrag = 3 Then RaiseEvent AfterResizeRow(Me, New RowColEventArgs(mDragIndex, -1))
            mDrag = 0
        End Sub

        Protected Overrides Sub OnDoubleClick(ByVal e As EventArgs)
            MyBase.OnDoubleClick(e)
            Dim p As Point = PointToClient(MousePosition)
            Dim r, c As Integer
            Dim oRect As Rectangle
            If PHit(PLayout(), p.X, p.Y, r, c, oRect) AndAlso r >= mRows.Fixed AndAlso c >= mCols.Fixed AndAlso mCols(c).DataType IsNot GetType(Boolean) Then PStartEdit(r, c, Nothing)
        End Sub

        Protected Overrides Sub OnMouseWheel(ByVal e As MouseEventArgs)
            MyBase.OnMouseWheel(e)
            If mVBar.Visible Then mVBar.Value = Math.Max(0, Math.Min(mVBar.Maximum - mVBar.LargeChange + 1, mVBar.Value - Math.Sign(e.Delta) * 3))
        End Sub

        Protected Overrides Function IsInputKey(ByVal keyData As Keys) As Boolean
            Select Case keyData And Keys.KeyCode
                Case Keys.Up, Keys.Down, Keys.Left, Keys.Right, Keys.PageUp, Keys.PageDown, Keys.Home, Keys.End, Keys.Enter
                    Return True
            End Select
            Return MyBase.IsInputKey(keyData)
        End Function

        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If e.Handled OrElse mRow < 0 Then Return
            Dim oShown As List(Of Integer) = PShownRows()
            Dim iFirst As Integer = oShown.FindAll(Function(i) i < mRows.Fixed).Count
            If iFirst >= oShown.Count Then Return
            Dim k As Integer = oShown.IndexOf(If(e.Shift, mRowSel, mRow))
            Dim c As Integer = If(e.Shift, mColSel, mCol)
            Select Case e.KeyCode
                Case Keys.Up : k -= 1
                Case Keys.Down, Keys.Enter : k += 1
                Case Keys.PageUp : k -= 10
                Case Keys.PageDown : k += 10
                Case Keys.Home : k = iFirst
                Case Keys.End : k = oShown.Count - 1
                Case Keys.Left, Keys.Right
                    Dim iStep As Integer = If(e.KeyCode = Keys.Left, -1, 1)
                    Dim i As Integer = c + iStep
                    Do While i >= mCols.Fixed AndAlso i < mCols.Count AndAlso Not mCols(i).Visible
                        i += iStep
                    Loop
                    If i >= mCols.Fixed AndAlso i < mCols.Count Then c = i
                Case Keys.F2
                    PStartEdit(mRow, mCol, Nothing)
                    Return
                Case Else
                    Return
            End Select
            Dim r As Integer = oShown(Math.Max(iFirst, Math.Min(oShown.Count - 1, k)))
            If e.Shift Then PExtend(r, c) Else PSelect(r, c, r, c)
            e.Handled = True
        End Sub

        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            MyBase.OnKeyPress(e)
            If Not e.Handled AndAlso mRow >= mRows.Fixed AndAlso mCol >= mCols.Fixed AndAlso Not Char.IsControl(e.KeyChar) Then
                PStartEdit(mRow, mCol, e.KeyChar.ToString())
                e.Handled = True
            End If
        End Sub

        ''' <summary>Opens the editor on a cell the user may edit (after BeforeEdit); a check box cell toggles.</summary>
        Private Sub PStartEdit(ByVal r As Integer, ByVal c As Integer, ByVal sInitial As String)
            If mEditor IsNot Nothing OrElse r < mRows.Fixed OrElse c < mCols.Fixed OrElse r >= mRows.List.Count Then Return
            Dim oRow As Row = mRows.List(r)
            Dim oCol As Column = mCols(c)
            If Not AllowEditing OrElse Not oCol.AllowEditing OrElse oRow.IsNode Then Return
            Dim oArgs As New RowColEventArgs(r, c)
            RaiseEvent BeforeEdit(Me, oArgs)
            If oArgs.Cancel Then Return
            Dim oValue As Object = PGetData(oRow, oCol)
            If oCol.DataType Is GetType(Boolean) Then
                PSetData(oRow, oCol, Not PTrue(oValue))
                RaiseEvent AfterEdit(Me, New RowColEventArgs(r, c))
                Return
            End If
            PEnsureVisible(r, c)
            Dim oRect As Rectangle = PCellRect(r, c)
            If oRect.IsEmpty Then Return
            If oCol.DataMap IsNot Nothing Then
                Dim oCombo As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .DisplayMember = "Value"}
                For Each oEntry As DictionaryEntry In oCol.DataMap
                    oCombo.Items.Add(oEntry)
                    If Convert.ToString(oEntry.Key) = Convert.ToString(oValue) Then oCombo.SelectedIndex = oCombo.Items.Count - 1
                Next
                AddHandler oCombo.SelectionChangeCommitted, Sub() PEndEdit(True)
                mEditor = oCombo
            Else
                mEditor = New TextBox With {.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle,
                    .Text = If(sInitial, If(oValue Is Nothing OrElse IsDBNull(oValue), "", oValue.ToString()))}
            End If
            mEditRow = r : mEditCol = c
            mEditor.Font = Font
            mEditor.Bounds = oRect
            AddHandler mEditor.KeyDown, AddressOf PEditorKeyDown
            AddHandler mEditor.Leave, Sub() PEndEdit(True)
            Controls.Add(mEditor)
            mEditor.Focus()
            If TypeOf mEditor Is TextBox Then DirectCast(mEditor, TextBox).SelectionStart = mEditor.Text.Length
        End Sub

        Private Sub PEditorKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
            If e.KeyCode = Keys.Enter OrElse e.KeyCode = Keys.Escape Then
                PEndEdit(e.KeyCode = Keys.Enter)
                e.Handled = True
                e.SuppressKeyPress = True
            End If
        End Sub

        ''' <summary>Closes the editor, storing its value (typed to the column's DataType) when asked; then AfterEdit.</summary>
        Private Sub PEndEdit(ByVal bCommit As Boolean)
            Dim oEditor As Control = mEditor
            If oEditor Is Nothing Then Return
            mEditor = Nothing
            Dim bDone As Boolean
            If bCommit AndAlso mEditRow < mRows.List.Count AndAlso mEditCol < mCols.Count Then
                Dim oCol As Column = mCols(mEditCol)
                Try
                    Dim oValue As Object = Nothing
                    Dim oCombo As ComboBox = TryCast(oEditor, ComboBox)
                    If oCombo IsNot Nothing Then
                        If oCombo.SelectedIndex >= 0 Then oValue = DirectCast(oCombo.SelectedItem, DictionaryEntry).Key : bDone = True
                    Else
                        If oEditor.Text <> "" Then oValue = oEditor.Text
                        If oValue IsNot Nothing AndAlso oCol.DataType IsNot Nothing AndAlso oCol.DataType IsNot GetType(String) AndAlso oCol.DataType IsNot GetType(Object) Then
                            oValue = Convert.ChangeType(oValue, oCol.DataType)
                        End If
                        bDone = True
                    End If
                    If bDone Then PSetData(mRows.List(mEditRow), oCol, oValue)
                Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is InvalidCastException OrElse TypeOf ex Is ArgumentException OrElse TypeOf ex Is OverflowException
                    bDone = False
                End Try
            End If
            Controls.Remove(oEditor)
            oEditor.Dispose()
            Focus()
            If bDone Then RaiseEvent AfterEdit(Me, New RowColEventArgs(mEditRow, mEditCol))
        End Sub
#End Region
    End Class
End Namespace
