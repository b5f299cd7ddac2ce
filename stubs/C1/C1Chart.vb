' Stands in for ComponentOne's C1.Win.C1Chart (C1.Win.C1Chart.dll): the C1Chart control with what
' the comparison chart form uses. It draws the first chart group's series with GDI+ as lines
' (XYPlot), grouped bars (Bar) or one pie per point (Pie, each series a slice, pulled out by its
' Offset), with the X axis value labels, the point labels and a legend whose entries a click can
' hide and show. The 3D view settings and the saved PropBag are taken but not drawn.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D

Namespace C1.Win.C1Chart

    Public Enum Chart2DTypeEnum
        XYPlot
        Pie
        Bar
    End Enum
    Public Enum AnnotationMethodEnum
        Values
        ValueLabels
    End Enum
    Public Enum LabelCompassEnum
        North
        South
        Center
    End Enum
    Public Enum AttachMethodEnum
        Coordinate
        DataIndex
    End Enum
    Public Enum SeriesDisplayEnum
        Show
        Hide
    End Enum
    Public Enum ChartRegionEnum
        ChartArea
        Legend
    End Enum
    Public Enum CoordinateFocusEnum
        XandYCoord
        XCoord
        YCoord
    End Enum
    Public Enum BorderStyleEnum
        None
        Solid
        Linear
    End Enum
    Public Enum AlignHorzEnum
        Near
        Center
        Far
    End Enum

    Public Class Border
        Public Property BorderStyle As BorderStyleEnum
        Public Property Thickness As Integer
        Public Property Color As Color = Color.Black
    End Class
    Public Class Style
        Public Property BackColor As Color = Color.Empty
        Public ReadOnly Property Border As New Border
        Public Property HorizontalAlignment As AlignHorzEnum
        Public Property Font As Font
    End Class
    Public Class View3D
        Public Property Depth As Integer
        Public Property Elevation As Integer
        Public Property Rotation As Integer
    End Class
    Public Class PlotArea
        Public ReadOnly Property View3D As New View3D
    End Class

    Public Class GridLines
        Private ReadOnly mChart As C1Chart
        Private mVisible As Boolean
        Public Property Color As Color = Color.Black
        Friend Sub New(ByVal chart As C1Chart)
            mChart = chart
        End Sub
        Public Property Visible As Boolean
            Get
                Return mVisible
            End Get
            Set(ByVal value As Boolean)
                mVisible = value : mChart.Invalidate()
            End Set
        End Property
    End Class

    Public Class ValueLabelsCollection
        Private ReadOnly mChart As C1Chart
        Friend ReadOnly Items As New List(Of KeyValuePair(Of Double, String))
        Friend Sub New(ByVal chart As C1Chart)
            mChart = chart
        End Sub
        Public Sub Clear()
            Items.Clear() : mChart.Invalidate()
        End Sub
        Public Sub Add(ByVal value As Double, ByVal text As String)
            Items.Add(New KeyValuePair(Of Double, String)(value, text)) : mChart.Invalidate()
        End Sub
    End Class

    Public Class Axis
        Public Property AnnoMethod As AnnotationMethodEnum
        Public Property Visible As Boolean = True
        Public ReadOnly ValueLabels As ValueLabelsCollection
        Public ReadOnly GridMajor As GridLines
        Friend Sub New(ByVal chart As C1Chart)
            ValueLabels = New ValueLabelsCollection(chart)
            GridMajor = New GridLines(chart)
        End Sub
    End Class

    Public Class Area
        Public ReadOnly AxisX, AxisY As Axis
        Public ReadOnly Property Style As New Style
        Public ReadOnly Property PlotArea As New PlotArea
        Friend Sub New(ByVal chart As C1Chart)
            AxisX = New Axis(chart)
            AxisY = New Axis(chart)
        End Sub
    End Class

    Public Class ChartDataArray
        Private ReadOnly mChart As C1Chart
        Friend Values As Double() = {}
        Friend Sub New(ByVal chart As C1Chart)
            mChart = chart
        End Sub
        Public Sub CopyDataIn(ByVal data As Object)
            Dim oArray As Array = DirectCast(data, Array)
            ReDim Values(oArray.Length - 1)
            For i As Integer = 0 To oArray.Length - 1
                Values(i) = Convert.ToDouble(oArray.GetValue(i))
            Next
            mChart.Invalidate()
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return Values.Length
            End Get
        End Property
        Default Public ReadOnly Property Item(ByVal index As Integer) As Object
            Get
                Return Values(index)
            End Get
        End Property
    End Class

    Public Class ChartDataSeries
        Private ReadOnly mChart As C1Chart
        Private mDisplay As SeriesDisplayEnum
        Private mOffset As Integer
        Public Property Label As String = ""
        Public ReadOnly X, Y As ChartDataArray
        Friend Sub New(ByVal chart As C1Chart)
            mChart = chart
            X = New ChartDataArray(chart)
            Y = New ChartDataArray(chart)
        End Sub
        Public Property Display As SeriesDisplayEnum
            Get
                Return mDisplay
            End Get
            Set(ByVal value As SeriesDisplayEnum)
                mDisplay = value : mChart.Invalidate()
            End Set
        End Property
        ''' <summary>Pixels a pie slice is pulled out.</summary>
        Public Property Offset As Integer
            Get
                Return mOffset
            End Get
            Set(ByVal value As Integer)
                mOffset = value : mChart.Invalidate()
            End Set
        End Property
    End Class

    Public Class ChartDataSeriesCollection
        Private ReadOnly mChart As C1Chart
        Friend ReadOnly Items As New List(Of ChartDataSeries)
        Friend Sub New(ByVal chart As C1Chart)
            mChart = chart
        End Sub
        Public Sub Clear()
            Items.Clear() : mChart.Invalidate()
        End Sub
        Public Function AddNewSeries() As ChartDataSeries
            Dim oSeries As New ChartDataSeries(mChart)
            Items.Add(oSeries) : mChart.Invalidate()
            Return oSeries
        End Function
        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(ByVal index As Integer) As ChartDataSeries
            Get
                Return Items(index)
            End Get
        End Property
    End Class

    Public Class ChartData
        Public ReadOnly SeriesList As ChartDataSeriesCollection
        Friend Sub New(ByVal chart As C1Chart)
            SeriesList = New ChartDataSeriesCollection(chart)
        End Sub
    End Class

    Public Class ChartGroup
        Private ReadOnly mChart As C1Chart
        Private mType As Chart2DTypeEnum
        Public ReadOnly ChartData As ChartData
        Friend Sub New(ByVal chart As C1Chart)
            mChart = chart
            ChartData = New ChartData(chart)
        End Sub
        Public Property ChartType As Chart2DTypeEnum
            Get
                Return mType
            End Get
            Set(ByVal value As Chart2DTypeEnum)
                mType = value : mChart.Invalidate()
            End Set
        End Property
        ''' <summary>The series and point drawn at (x, y): inside a bar or slice (distance 0), or
        ''' else the nearest line point and its distance in pixels.</summary>
        Public Function CoordToDataIndex(ByVal x As Integer, ByVal y As Integer, ByVal focus As CoordinateFocusEnum, ByRef seriesIndex As Integer, ByRef pointIndex As Integer, ByRef distance As Integer) As Boolean
            Return mChart.PHitData(x, y, seriesIndex, pointIndex, distance)
        End Function
    End Class

    Public Class ChartGroupsCollection
        Private ReadOnly mGroups As ChartGroup()
        Friend Sub New(ByVal chart As C1Chart)
            mGroups = {New ChartGroup(chart), New ChartGroup(chart)}
        End Sub
        Default Public ReadOnly Property Item(ByVal index As Integer) As ChartGroup
            Get
                Return mGroups(index)
            End Get
        End Property
    End Class

    Public Class AttachMethodData
        Public Property GroupIndex As Integer
        Public Property PointIndex As Integer
        Public Property SeriesIndex As Integer
    End Class

    ''' <summary>A text drawn by a data point (AttachMethod DataIndex), to its Compass side.</summary>
    Public Class Label
        Public Property AttachMethod As AttachMethodEnum
        Public ReadOnly Property AttachMethodData As New AttachMethodData
        Public Property Compass As LabelCompassEnum
        Public Property Offset As Integer
        Public Property Connected As Boolean
        Public Property Text As String = ""
        Public Property Visible As Boolean
    End Class

    Public Class LabelsCollection
        Private ReadOnly mChart As C1Chart
        Friend ReadOnly Items As New List(Of Label)
        Friend Sub New(ByVal chart As C1Chart)
            mChart = chart
        End Sub
        Public Sub Clear()
            Items.Clear() : mChart.Invalidate()
        End Sub
        Public Function AddNewLabel() As Label
            Dim oLabel As New Label
            Items.Add(oLabel) : mChart.Invalidate()
            Return oLabel
        End Function
    End Class

    Public Class ChartLabels
        Public ReadOnly LabelsCollection As LabelsCollection
        Friend Sub New(ByVal chart As C1Chart)
            LabelsCollection = New LabelsCollection(chart)
        End Sub
    End Class

    Public Class Legend
        Private ReadOnly mChart As C1Chart
        Public ReadOnly Property Style As New Style
        Public Property Text As String = ""
        Public Property Visible As Boolean
        Friend Sub New(ByVal chart As C1Chart)
            mChart = chart
        End Sub
        ''' <summary>The series whose legend entry is at (x, y).</summary>
        Public Function SeriesFromCoord(ByVal x As Integer, ByVal y As Integer, ByRef legend As Integer, ByRef series As Integer) As Boolean
            legend = 0
            series = mChart.PLegendHit(x, y)
            Return series >= 0
        End Function
    End Class

    Public Class C1Chart
        Inherits Control
        Implements ISupportInitialize

        Private Shared ReadOnly Palette As Color() = {Color.RoyalBlue, Color.OrangeRed, Color.SeaGreen, Color.Goldenrod, Color.MediumPurple,
            Color.Sienna, Color.DeepPink, Color.Teal, Color.Olive, Color.SlateGray}
        Public ReadOnly ChartArea As Area
        Public ReadOnly ChartGroups As ChartGroupsCollection
        Public ReadOnly ChartLabels As ChartLabels
        Public ReadOnly Legend As Legend
        Public ReadOnly Property Style As New Style
        Public Property DataSource As Object
        Public Property PropBag As String
        ' What the last drawing put where, for the hit tests.
        Private ReadOnly mShapes As New List(Of KeyValuePair(Of Point, GraphicsPath))
        Private ReadOnly mPoints As New List(Of KeyValuePair(Of Point, Point))
        Private ReadOnly mLegendRows As New List(Of KeyValuePair(Of Integer, Rectangle))
        Private mLegendRect As Rectangle

        Public Sub New()
            ChartArea = New Area(Me)
            ChartGroups = New ChartGroupsCollection(Me)
            ChartLabels = New ChartLabels(Me)
            Legend = New Legend(Me)
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint Or ControlStyles.OptimizedDoubleBuffer Or
                     ControlStyles.ResizeRedraw Or ControlStyles.SupportsTransparentBackColor, True)
        End Sub
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Public Function ChartRegionFromCoord(ByVal x As Integer, ByVal y As Integer) As ChartRegionEnum
            Return If(Legend.Visible AndAlso mLegendRect.Contains(x, y), ChartRegionEnum.Legend, ChartRegionEnum.ChartArea)
        End Function

        Friend Function PLegendHit(ByVal x As Integer, ByVal y As Integer) As Integer
            For Each oRow As KeyValuePair(Of Integer, Rectangle) In mLegendRows
                If oRow.Value.Contains(x, y) Then Return oRow.Key
            Next
            Return -1
        End Function

        Friend Function PHitData(ByVal x As Integer, ByVal y As Integer, ByRef iSeries As Integer, ByRef iPoint As Integer, ByRef iDistance As Integer) As Boolean
            iSeries = -1 : iPoint = -1 : iDistance = -1
            For Each oShape As KeyValuePair(Of Point, GraphicsPath) In mShapes
                If oShape.Value.IsVisible(x, y) Then iSeries = oShape.Key.X : iPoint = oShape.Key.Y : iDistance = 0 : Return True
            Next
            For Each oPoint As KeyValuePair(Of Point, Point) In mPoints
                Dim d As Integer = CInt(Math.Sqrt((oPoint.Value.X - x) ^ 2 + (oPoint.Value.Y - y) ^ 2))
                If iDistance < 0 OrElse d < iDistance Then iSeries = oPoint.Key.X : iPoint = oPoint.Key.Y : iDistance = d
            Next
            Return iSeries >= 0
        End Function

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Dim g As Graphics = e.Graphics
            g.SmoothingMode = SmoothingMode.AntiAlias
            mShapes.Clear() : mPoints.Clear() : mLegendRows.Clear()
            Dim oBounds As Rectangle = ClientRectangle
            If Not Style.BackColor.IsEmpty Then g.Clear(Style.BackColor) Else MyBase.OnPaintBackground(e)
            If Style.Border.Thickness > 0 Then
                Using oPen As New Pen(Style.Border.Color, Style.Border.Thickness)
                    g.DrawRectangle(oPen, 0, 0, Width - 1, Height - 1)
                End Using
            End If
            Dim oGroup As ChartGroup = ChartGroups(0)
            Dim oSeries As List(Of ChartDataSeries) = oGroup.ChartData.SeriesList.Items
            ' Legend on the right.
            Dim iRight As Integer = oBounds.Right - 10
            If Legend.Visible Then
                Dim oFont As Font = If(Legend.Style.Font, Font)
                Dim iRowH As Integer = oFont.Height + 4
                mLegendRect = New Rectangle(oBounds.Right - 130, 20, 120, iRowH * (oSeries.Count + 1) + 8)
                Using oBrush As New SolidBrush(If(Legend.Style.BackColor.IsEmpty, Color.White, Legend.Style.BackColor)), oPen As New Pen(Legend.Style.Border.Color, Math.Max(1, Legend.Style.Border.Thickness))
                    g.FillRectangle(oBrush, mLegendRect)
                    g.DrawRectangle(oPen, mLegendRect)
                End Using
                g.DrawString(Legend.Text, oFont, Brushes.Black, mLegendRect.X + 4, mLegendRect.Y + 4)
                For i As Integer = 0 To oSeries.Count - 1
                    Dim oRow As New Rectangle(mLegendRect.X + 4, mLegendRect.Y + 4 + iRowH * (i + 1), mLegendRect.Width - 8, iRowH)
                    mLegendRows.Add(New KeyValuePair(Of Integer, Rectangle)(i, oRow))
                    Dim bShow As Boolean = oSeries(i).Display = SeriesDisplayEnum.Show
                    Using oBrush As New SolidBrush(If(bShow, Palette(i Mod Palette.Length), Color.LightGray))
                        g.FillRectangle(oBrush, oRow.X, oRow.Y + 3, 12, iRowH - 6)
                    End Using
                    g.DrawString(oSeries(i).Label, oFont, If(bShow, Brushes.Black, Brushes.Gray), oRow.X + 16, oRow.Y + 1)
                Next
                iRight = mLegendRect.X - 10
            End If
            Dim oPlot As Rectangle = Rectangle.FromLTRB(oBounds.X + 55, oBounds.Y + 20, iRight, oBounds.Bottom - 35)
            If oPlot.Width < 20 OrElse oPlot.Height < 20 Then Return
            If Not ChartArea.Style.BackColor.IsEmpty Then
                Using oBrush As New SolidBrush(ChartArea.Style.BackColor)
                    g.FillRectangle(oBrush, oPlot)
                End Using
            End If
            Dim oShown As New List(Of Integer)
            Dim iPoints As Integer
            For i As Integer = 0 To oSeries.Count - 1
                If oSeries(i).Display = SeriesDisplayEnum.Show Then oShown.Add(i) : iPoints = Math.Max(iPoints, oSeries(i).Y.Count)
            Next
            Dim oAt As New Dictionary(Of Point, Point)
            If oGroup.ChartType = Chart2DTypeEnum.Pie Then
                PDrawPies(g, oPlot, oSeries, oShown, iPoints, oAt)
            Else
                PDrawAxes(g, oPlot, oGroup, oSeries, oShown, iPoints, oAt)
            End If
            ' Point labels.
            For Each oLabel As Label In ChartLabels.LabelsCollection.Items
                Dim p As Point
                If Not oLabel.Visible OrElse oLabel.AttachMethod <> AttachMethodEnum.DataIndex OrElse
                   Not oAt.TryGetValue(New Point(oLabel.AttachMethodData.SeriesIndex, oLabel.AttachMethodData.PointIndex), p) Then Continue For
                Dim oSize As SizeF = g.MeasureString(oLabel.Text, Font)
                Dim y As Single = p.Y - oSize.Height / 2
                If oLabel.Compass = LabelCompassEnum.North Then y = p.Y - oLabel.Offset - oSize.Height
                If oLabel.Compass = LabelCompassEnum.South Then y = p.Y + oLabel.Offset
                g.DrawString(oLabel.Text, Font, Brushes.Black, p.X - oSize.Width / 2, y)
            Next
        End Sub

        Private Sub PDrawAxes(ByVal g As Graphics, ByVal oPlot As Rectangle, ByVal oGroup As ChartGroup, ByVal oSeries As List(Of ChartDataSeries), ByVal oShown As List(Of Integer), ByVal iPoints As Integer, ByVal oAt As Dictionary(Of Point, Point))
            Dim dMin As Double = 0, dMax As Double = 0
            For Each i As Integer In oShown
                For Each d As Double In oSeries(i).Y.Values
                    dMin = Math.Min(dMin, d) : dMax = Math.Max(dMax, d)
                Next
            Next
            If dMax = dMin Then dMax = dMin + 1
            dMax += (dMax - dMin) * 0.1
            Dim fY As Func(Of Double, Integer) = Function(d) CInt(oPlot.Bottom - (d - dMin) / (dMax - dMin) * oPlot.Height)
            Dim fX As Func(Of Double, Integer) = Function(d) CInt(oPlot.X + (d - 0.5) / Math.Max(1, iPoints) * oPlot.Width)
            Using oGrid As New Pen(ChartArea.AxisY.GridMajor.Color) With {.DashStyle = DashStyle.Dot}
                For t As Integer = 0 To 5
                    Dim d As Double = dMin + (dMax - dMin) * t / 5
                    Dim y As Integer = fY(d)
                    If ChartArea.AxisY.GridMajor.Visible Then g.DrawLine(oGrid, oPlot.X, y, oPlot.Right, y)
                    Dim s As String = d.ToString("#,##0.##")
                    g.DrawString(s, Font, Brushes.Black, oPlot.X - g.MeasureString(s, Font).Width - 3, y - Font.Height \ 2)
                Next
            End Using
            g.DrawLine(Pens.Black, oPlot.X, oPlot.Y, oPlot.X, oPlot.Bottom)
            g.DrawLine(Pens.Black, oPlot.X, fY(0), oPlot.Right, fY(0))
            If ChartArea.AxisX.Visible Then
                For p As Integer = 1 To iPoints
                    Dim s As String = p.ToString()
                    If ChartArea.AxisX.AnnoMethod = AnnotationMethodEnum.ValueLabels Then
                        s = ChartArea.AxisX.ValueLabels.Items.Find(Function(v) v.Key = p).Value
                    End If
                    If ChartArea.AxisX.GridMajor.Visible Then
                        Using oGrid As New Pen(ChartArea.AxisX.GridMajor.Color) With {.DashStyle = DashStyle.Dot}
                            g.DrawLine(oGrid, fX(p), oPlot.Y, fX(p), oPlot.Bottom)
                        End Using
                    End If
                    If s <> "" Then g.DrawString(s, Font, Brushes.Black, fX(p) - g.MeasureString(s, Font).Width / 2, oPlot.Bottom + 4)
                Next
            End If
            Dim iSlot As Single = CSng(oPlot.Width / Math.Max(1, iPoints))
            For k As Integer = 0 To oShown.Count - 1
                Dim i As Integer = oShown(k)
                Dim oColor As Color = Palette(i Mod Palette.Length)
                Dim oValues As Double() = oSeries(i).Y.Values
                Dim oLine As New List(Of Point)
                For p As Integer = 0 To oValues.Length - 1
                    Dim x As Double = If(p < oSeries(i).X.Count, oSeries(i).X.Values(p), p + 1)
                    If oGroup.ChartType = Chart2DTypeEnum.Bar Then
                        Dim w As Single = iSlot * 0.8F / oShown.Count
                        Dim oBar As RectangleF = RectangleF.FromLTRB(fX(x) - iSlot * 0.4F + w * k, Math.Min(fY(oValues(p)), fY(0)), fX(x) - iSlot * 0.4F + w * (k + 1), Math.Max(fY(oValues(p)), fY(0)))
                        Using oBrush As New SolidBrush(oColor)
                            g.FillRectangle(oBrush, oBar)
                        End Using
                        Dim oPath As New GraphicsPath
                        oPath.AddRectangle(oBar)
                        mShapes.Add(New KeyValuePair(Of Point, GraphicsPath)(New Point(i, p), oPath))
                        oAt(New Point(i, p)) = New Point(CInt(oBar.X + oBar.Width / 2), fY(oValues(p)))
                    Else
                        oLine.Add(New Point(fX(x), fY(oValues(p))))
                        mPoints.Add(New KeyValuePair(Of Point, Point)(New Point(i, p), oLine(p)))
                        oAt(New Point(i, p)) = oLine(p)
                    End If
                Next
                If oLine.Count > 1 Then
                    Using oPen As New Pen(oColor, 2)
                        g.DrawLines(oPen, oLine.ToArray())
                    End Using
                End If
                For Each p As Point In oLine
                    Using oBrush As New SolidBrush(oColor)
                        g.FillEllipse(oBrush, p.X - 3, p.Y - 3, 7, 7)
                    End Using
                Next
            Next
        End Sub

        ''' <summary>One pie per point; the shown series are its slices.</summary>
        Private Sub PDrawPies(ByVal g As Graphics, ByVal oPlot As Rectangle, ByVal oSeries As List(Of ChartDataSeries), ByVal oShown As List(Of Integer), ByVal iPoints As Integer, ByVal oAt As Dictionary(Of Point, Point))
            If iPoints = 0 Then Return
            ' As many pies to a row as gives the largest pies.
            Dim iCols, iBest As Integer
            For n As Integer = 1 To iPoints
                Dim iFit As Integer = Math.Min(oPlot.Width \ n, oPlot.Height \ CInt(Math.Ceiling(iPoints / n)) - Font.Height - 4)
                If iFit > iBest Then iBest = iFit : iCols = n
            Next
            If iCols = 0 Then Return
            Dim iRows As Integer = CInt(Math.Ceiling(iPoints / iCols))
            Dim w As Integer = oPlot.Width \ iCols, h As Integer = oPlot.Height \ iRows
            For p As Integer = 0 To iPoints - 1
                Dim oCell As New Rectangle(oPlot.X + (p Mod iCols) * w, oPlot.Y + (p \ iCols) * h, w, h)
                Dim iSize As Integer = Math.Max(10, iBest * 4 \ 5)
                Dim oPie As New Rectangle(oCell.X + (w - iSize) \ 2, oCell.Y + (h - Font.Height - iSize) \ 2, iSize, iSize)
                Dim dTotal As Double = 0
                For Each i As Integer In oShown
                    If p < oSeries(i).Y.Count Then dTotal += Math.Abs(oSeries(i).Y.Values(p))
                Next
                If ChartArea.AxisX.AnnoMethod = AnnotationMethodEnum.ValueLabels Then
                    Dim s As String = ChartArea.AxisX.ValueLabels.Items.Find(Function(v) v.Key = p + 1).Value
                    If s <> "" Then g.DrawString(s, Font, Brushes.Black, oCell.X + (w - g.MeasureString(s, Font).Width) / 2, oCell.Bottom - Font.Height - 2)
                End If
                If dTotal = 0 Then Continue For
                Dim fStart As Single = -90
                For Each i As Integer In oShown
                    If p >= oSeries(i).Y.Count Then Continue For
                    Dim fSweep As Single = CSng(Math.Abs(oSeries(i).Y.Values(p)) / dTotal * 360)
                    Dim dMid As Double = (fStart + fSweep / 2) * Math.PI / 180
                    Dim oSlice As Rectangle = oPie
                    oSlice.Offset(CInt(Math.Cos(dMid) * oSeries(i).Offset * iSize / 400), CInt(Math.Sin(dMid) * oSeries(i).Offset * iSize / 400))
                    Dim oPath As New GraphicsPath
                    If fSweep >= 360 Then oPath.AddEllipse(oSlice) Else oPath.AddPie(oSlice, fStart, fSweep)
                    Using oBrush As New SolidBrush(Palette(i Mod Palette.Length))
                        g.FillPath(oBrush, oPath)
                    End Using
                    g.DrawPath(Pens.White, oPath)
                    mShapes.Add(New KeyValuePair(Of Point, GraphicsPath)(New Point(i, p), oPath))
                    oAt(New Point(i, p)) = New Point(CInt(oSlice.X + iSize / 2 + Math.Cos(dMid) * iSize / 3), CInt(oSlice.Y + iSize / 2 + Math.Sin(dMid) * iSize / 3))
                    fStart += fSweep
                Next
            Next
        End Sub
    End Class
End Namespace
