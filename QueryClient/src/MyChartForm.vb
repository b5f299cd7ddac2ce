' Shows the first table of a supplied DataSet as a bar, XY-plot or pie chart, and the user picks
' the columns that take part from a checked list. On load, captions from the second name array are
' applied to matching columns, the list is filled with those captions, and checking the first
' items raises the selection handler. Each selection change first rebuilds a filtered copy of the
' table (PGetShowPara) and then redraws from it (PUpdateChart, which ends in PSetLabel), so the
' two must run in that order. In the filtered table the first kept column names each series, and
' every later column becomes one X position. Mouse handlers tilt the 3D view by dragging, hide or
' show series from the legend, and shift a clicked series.
Imports System
Imports System.Data
Imports System.Data.SqlClient


Public Class MyChartForm
    Inherits SystemShare.ImeForm
    ''' <summary>
    ''' Set to 1 by MouseDown only while 3D is on, and reset to 0 by MouseUp; MouseMove rotates the
    ''' view only while it is 1.
    ''' </summary>
    Dim iMousedown As Integer



    ''' <summary>
    ''' Last mouse position in screen coordinates; MouseMove replaces it after every step, so each
    ''' move is measured from the previous step rather than from the press.
    ''' </summary>
    Dim PointClick As New Point
    Dim PointMoved As New Point
    ''' <summary>
    ''' Parallel to sColName2: entry i here is a column name in oShowDS table 0, and entry i of
    ''' sColName2 is the caption it gets; both arrays and oShowDS must be set before the form loads.
    ''' </summary>
    Public sColName() As String
    Public sColName2() As String
    ''' <summary>
    ''' Captions of the list items currently chosen for display; PGetShowPara keeps exactly the
    ''' columns whose caption appears here.
    ''' </summary>
    Dim sCheckedCol As New ArrayList
    Dim oWholeCol As New ArrayList
    Dim sColForRemove As New ArrayList
    Dim oCheckedDS As New DataSet
    ''' <summary>
    ''' Filtered copy of oShowDS table 0 holding only the chosen columns in their table order, so
    ''' the label column is the first chosen column in table order, not in click order.
    ''' </summary>
    Dim oCheckedDT As New DataTable
    ''' <summary>
    ''' Upper bounds for the per-series X and Y arrays, set by PGetShowPara to the number of value
    ''' columns minus one.
    ''' </summary>
    Dim iXCount As Integer
    Dim iYcount As Integer
    Public oShowDS As DataSet

    '以图形形式显示查询结果
    Private Sub PUpdateChart()
        Dim axisX As C1.Win.C1Chart.Axis = C1Chart1.ChartArea.AxisX
        Dim i As Integer
        ' VB array bounds are inclusive, so with three kept columns iXCount is 1 and each array
        ' holds two points, one per value column.
        Dim XData(iXCount) As Single
        Dim iData(iYcount) As Single

        ' With no chosen column there is nothing to plot, so the axis labels and series are wiped
        ' and the chart stays empty.
        If oCheckedDT.Columns.Count < 1 Then
            axisX.ValueLabels.Clear()
            C1Chart1.ChartGroups(0).ChartData.SeriesList.Clear()
            Exit Sub
        End If
        With axisX
            '先清除原有图形
            .ValueLabels.Clear()
            '读入标签
            For i = 1 To oCheckedDT.Columns.Count - 1
                .ValueLabels.Add(i, oCheckedDT.Columns(i).Caption)
                XData(i - 1) = i
            Next
            .AnnoMethod = C1.Win.C1Chart.AnnotationMethodEnum.ValueLabels
            .Visible = True

        End With


        '清除系列信息
        C1Chart1.ChartGroups(0).ChartData.SeriesList.Clear()
        '载入系列信息
        For i = 0 To oCheckedDT.Rows.Count - 1
            C1Chart1.ChartGroups(0).ChartData.SeriesList.AddNewSeries()
            If Not IsDBNull(oCheckedDT.Rows(i)(0)) Then
                C1Chart1.ChartGroups(0).ChartData.SeriesList(i).Label = oCheckedDT.Rows(i)(0)
            End If
        Next

        '载入数据
        Dim j As Integer
        Dim k As Integer
        ' Each value goes through Val, so text yields its leading number or 0, and nulls are
        ' plotted as 0.
        For j = 0 To C1Chart1.ChartGroups(0).ChartData.SeriesList.Count - 1
            For k = 0 To oCheckedDT.Columns.Count - 2
                Try
                    If Not IsDBNull(oCheckedDT.Rows(j)(k + 1)) Then
                        iData(k) = Val(oCheckedDT.Rows(j)(k + 1))
                    Else
                        iData(k) = 0
                    End If
                Catch ex As Exception
                    MsgBox("导入参数有误!图形无法显示!", MsgBoxStyle.SystemModal, "提示!")
                    Exit Sub
                End Try
            Next
            With C1Chart1.ChartGroups(0).ChartData
                .SeriesList(j).X.CopyDataIn(XData)
                .SeriesList(j).Y.CopyDataIn(iData)
            End With
        Next
        ' Labels read back the Y values just loaded, so they have to be rebuilt after the data.
        PSetLabel()
    End Sub

    '在各数据点处显示标签
    Private Sub PSetLabel()
        Dim iSum As Integer
        Dim iRow As Integer
        Dim iCol As Integer
        Dim iPointValue As Integer
        Dim iPercent As Single
        Dim strTemp As String

        If C1Chart1.ChartGroups(0).ChartData.SeriesList.Count > 0 Then
            C1Chart1.ChartLabels.LabelsCollection.Clear()


            ' The point count comes from the first series; every series copies arrays of the same
            ' length, so all share that count.
            For iRow = 0 To C1Chart1.ChartGroups(0).ChartData.SeriesList.Item(0).Y.Count - 1
                ' iSum totals every series at this point and is used only for pie percentages;
                ' values 30 and 10 give 40, so the labels read 75.00% and 25.00%.
                iSum = 0
                For iCol = 0 To C1Chart1.ChartGroups(0).ChartData.SeriesList.Count - 1
                    iSum += (C1Chart1.ChartGroups(0).ChartData.SeriesList.Item(iCol).Y.Item(iRow))
                Next

                For iCol = 0 To C1Chart1.ChartGroups(0).ChartData.SeriesList.Count - 1
                    With C1Chart1
                        ' The value is converted to Integer, so labels and the pie share use whole
                        ' numbers.
                        iPointValue = C1Chart1.ChartGroups(0).ChartData.SeriesList.Item(iCol).Y.Item(iRow)

                        Dim chartLabel As C1.Win.C1Chart.Label
                        ' Each label is attached by group, series and point index, so it stays
                        ' with its data point when the view changes.
                        chartLabel = .ChartLabels.LabelsCollection.AddNewLabel()
                        chartLabel.AttachMethod = C1.Win.C1Chart.AttachMethodEnum.DataIndex
                        With chartLabel.AttachMethodData
                            .GroupIndex = 0
                        End With
                        chartLabel.Visible = True
                        ' Placement depends on the current chart type name; for any other type the
                        ' label is added with no text or position set.
                        strTemp = C1Chart1.ChartGroups(0).ChartType.ToString()
                        If strTemp = "XYPlot" Then
                            chartLabel.AttachMethodData.PointIndex = iRow
                            chartLabel.AttachMethodData.SeriesIndex = iCol
                            chartLabel.Text = iPointValue
                            chartLabel.Compass = C1.Win.C1Chart.LabelCompassEnum.North
                            chartLabel.Offset = 3
                            chartLabel.Connected = False
                        ElseIf strTemp = "Bar" Then
                            chartLabel.AttachMethodData.PointIndex = iRow
                            chartLabel.AttachMethodData.SeriesIndex = iCol
                            chartLabel.Text = iPointValue
                            chartLabel.Compass = C1.Win.C1Chart.LabelCompassEnum.South
                            chartLabel.Offset = 1
                            chartLabel.Connected = False
                        ElseIf strTemp = "Pie" Then
                            iPercent = iPointValue / iSum
                            chartLabel.AttachMethodData.PointIndex = iRow
                            chartLabel.AttachMethodData.SeriesIndex = iCol
                            chartLabel.Text = Format(iPercent * 100, "##,##0.00") + "%"
                            chartLabel.Compass = C1.Win.C1Chart.LabelCompassEnum.Center
                            chartLabel.Offset = 10
                            chartLabel.Connected = True
                        End If

                    End With
                Next
            Next
        End If


    End Sub

    ''' <summary>
    ''' Captions must be set before the list is filled from them, and the chart type before items
    ''' are checked, because selecting each checked item raises SelectedIndexChanged, which records
    ''' it and redraws.
    ''' </summary>
    Private Sub MyChart_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        PSetUpCaption()
        PCreatSeleCol()
        PSetupChart()
        C1Chart1.ChartGroups(0).ChartData.SeriesList.Clear()
        rdbBar.Checked = True
        ' With two or more items, the first two are shown by default: one column for series names
        ' and one for values.
        If chlCheck.Items.Count > 1 Then
            chlCheck.SetItemChecked(0, True)
            chlCheck.SelectedIndex = 0
            chlCheck.SetItemChecked(1, True)
            chlCheck.SelectedIndex = 1
        ElseIf chlCheck.Items.Count > 0 Then
            chlCheck.SetItemChecked(0, True)
        End If
    End Sub

    Private Sub chk3D_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk3D.CheckedChanged
        If chk3D.Checked = True Then
            nudDepth.Enabled = True
            nudElev.Enabled = True
            nudRotation.Enabled = True
            ' If this changes the selection, SelectedIndexChanged re-reads item 0 and redraws the
            ' chart.
            If chlCheck.Items.Count > 0 Then
                chlCheck.SelectedIndex = 0
            End If
            C1Chart1.ChartArea.PlotArea.View3D.Depth = Convert.ToInt32(nudDepth.Value)
            C1Chart1.ChartArea.PlotArea.View3D.Elevation = Convert.ToInt32(nudElev.Value)
            C1Chart1.ChartArea.PlotArea.View3D.Rotation = Convert.ToInt32(nudRotation.Value)
        Else
            ' Turning 3D off only zeroes the depth; elevation and rotation keep their values and
            ' are reapplied when 3D is turned back on.
            C1Chart1.ChartArea.PlotArea.View3D.Depth = 0
            nudDepth.Enabled = False
            nudElev.Enabled = False
            nudRotation.Enabled = False
        End If

    End Sub

    Private Sub chkGrid_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkGrid.CheckedChanged
        If chkGrid.Checked = True Then
            C1Chart1.ChartArea.AxisX.GridMajor.Visible = True
            C1Chart1.ChartArea.AxisY.GridMajor.Visible = True
        Else
            C1Chart1.ChartArea.AxisX.GridMajor.Visible = False
            C1Chart1.ChartArea.AxisY.GridMajor.Visible = False
        End If
    End Sub

    Private Sub rdbPlot_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbPlot.CheckedChanged
        If rdbPlot.Checked = True Then
            ' Labels are rebuilt because their text and placement differ by chart type.
            C1Chart1.ChartGroups(0).ChartType = C1.Win.C1Chart.Chart2DTypeEnum.XYPlot
            PSetLabel()
        End If
    End Sub

    Private Sub rdbBar_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbBar.CheckedChanged
        If rdbBar.Checked = True Then
            C1Chart1.ChartGroups(0).ChartType = C1.Win.C1Chart.Chart2DTypeEnum.Bar
            PSetLabel()
        End If
    End Sub

    Private Sub rdbPie_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbPie.CheckedChanged
        If rdbPie.Checked = True Then
            C1Chart1.ChartGroups(0).ChartType = C1.Win.C1Chart.Chart2DTypeEnum.Pie
            PSetLabel()
        End If
    End Sub

    ''' <summary>
    ''' Spinner changes reach the chart only in 3D mode; otherwise the value waits until chk3D is
    ''' checked.
    ''' </summary>
    Private Sub nudDepth_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudDepth.ValueChanged
        If chk3D.Checked = True Then
            C1Chart1.ChartArea.PlotArea.View3D.Depth = Convert.ToInt32(nudDepth.Value)
        End If
    End Sub

    Private Sub nudElev_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudElev.ValueChanged
        If chk3D.Checked = True Then
            C1Chart1.ChartArea.PlotArea.View3D.Elevation = Convert.ToInt32(nudElev.Value)
        End If
    End Sub

    Private Sub nudRotation_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudRotation.ValueChanged
        If chk3D.Checked = True Then
            C1Chart1.ChartArea.PlotArea.View3D.Rotation = Convert.ToInt32(nudRotation.Value)
        End If
    End Sub

    Private Sub C1Chart1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles C1Chart1.MouseDown
        If chk3D.Checked = True Then
            iMousedown = 1
            PointClick = Control.MousePosition
        End If
    End Sub

    Private Sub C1Chart1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles C1Chart1.MouseMove
        Dim a As Integer
        Dim b As Integer
        ' Dragging down raises the elevation and dragging right lowers the rotation, one unit per
        ' pixel.
        If iMousedown = 1 Then
            PointMoved = Control.MousePosition
            a = PointMoved.X - PointClick.X '水平定位点上的坐标移动距离
            b = PointMoved.Y - PointClick.Y '垂直定位点上的坐标移动距离
            PointClick = PointMoved
            ' A step is applied only if both new angles stay within -45 to 45; otherwise it is
            ' dropped, and since PointClick has already moved, that distance is lost. With
            ' elevation 40, a drag 10 pixels down would give 50, so nothing changes.
            If ((nudElev.Value + b) >= -45 And (nudElev.Value + b) <= 45) And ((nudRotation.Value - a) >= -45 And (nudRotation.Value - a) <= 45) Then
                ' Setting the spinners also raises their ValueChanged handlers, which assign the
                ' same angles to the view.
                nudElev.Value = nudElev.Value + b  '改变水平定位点上的值
                nudRotation.Value = nudRotation.Value - a '改变垂直定位点上的值
                C1Chart1.ChartArea.PlotArea.View3D.Elevation = Convert.ToInt32(nudElev.Value)
                C1Chart1.ChartArea.PlotArea.View3D.Rotation = Convert.ToInt32(nudRotation.Value)

            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills the list in sColName order with the captions PSetUpCaption assigned; names missing
    ''' from the table add no item, so list positions need not match sColName positions.
    ''' </summary>
    Private Sub PCreatSeleCol()
        If Not sColName Is Nothing Then

            chlCheck.Items.Clear()
            Dim i As Integer
            For i = 0 To sColName.Length - 1
                For Each f As DataColumn In oShowDS.Tables(0).Columns
                    If f.ColumnName = sColName(i) Then
                        chlCheck.Items.Add(f.Caption)
                    End If
                Next
            Next

        End If
    End Sub



    Private Sub chlCheck_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chlCheck.SelectedIndexChanged
        Dim iIndex As Integer
        iIndex = chlCheck.SelectedIndex
        ' The check state is read when the selection changes; sCheckedCol is updated without
        ' duplicates, then the filtered table and the chart are rebuilt.
        If chlCheck.GetItemChecked(iIndex) = True Then
            If sCheckedCol.IndexOf(chlCheck.SelectedItem) < 0 Then
                sCheckedCol.Add(chlCheck.SelectedItem)
            End If
        Else
            If sCheckedCol.IndexOf(chlCheck.SelectedItem) >= 0 Then
                sCheckedCol.Remove(chlCheck.SelectedItem)
            End If
        End If
        PGetShowPara()
        PUpdateChart()
    End Sub

    Private Sub PGetShowPara()
        ' Clear drops the previous rows so Merge loads a fresh copy of oShowDS; the table is then
        ' copied so that removing columns leaves the source untouched.
        oCheckedDS.Clear()
        sColForRemove.Clear()
        oCheckedDS.Merge(oShowDS)
        oCheckedDT = oCheckedDS.Tables(0).Copy()

        Dim i As Integer
        ' Columns are matched by Caption, as stored in sCheckedCol, but removed by ColumnName;
        ' names are gathered first because removing inside this index loop would skip columns.
        For i = 0 To oCheckedDT.Columns.Count - 1
            If sCheckedCol.IndexOf(oCheckedDT.Columns(i).Caption) < 0 Then
                sColForRemove.Add(oCheckedDT.Columns(i).ColumnName)
            End If
        Next

        For i = 0 To sColForRemove.Count - 1
            oCheckedDT.Columns.Remove(sColForRemove(i))
        Next
        ' Counts follow the kept value columns; with fewer than two columns there is no value
        ' column, so -1 gives empty arrays.
        If oCheckedDT.Columns.Count - 2 >= 0 Then
            iXCount = oCheckedDT.Columns.Count - 2
            iYcount = oCheckedDT.Columns.Count - 2
        Else
            iXCount = -1
            iYcount = -1
        End If

    End Sub

    ''' <summary>
    ''' Any failure, such as sColName2 being shorter than sColName or either array being Nothing,
    ''' shows a message and keeps the captions already assigned.
    ''' </summary>
    Private Sub PSetUpCaption()
        Try
            Dim i As Integer
            Dim oDataColumn As DataColumn
            For i = 0 To sColName.Length - 1
                For Each oDataColumn In oShowDS.Tables(0).Columns
                    If oDataColumn.ColumnName = sColName(i) Then
                        oDataColumn.Caption = sColName2(i)
                    End If
                Next
            Next
        Catch ex As Exception
            MsgBox("列名转换失败!", MsgBoxStyle.SystemModal, "提示")
        End Try


    End Sub

    '配置图形显示环境
    Private Sub PSetupChart()
        C1Chart1.Style.BackColor = Color.LightBlue
        C1Chart1.Style.Border.BorderStyle = 9
        C1Chart1.Style.Border.Thickness = 1
        C1Chart1.ChartArea.Style.BackColor = Color.LightBlue
        C1Chart1.Legend.Style.Border.BorderStyle = C1.Win.C1Chart.BorderStyleEnum.Linear
        C1Chart1.Legend.Style.Border.Thickness = 2
        C1Chart1.Legend.Style.Border.Color = Color.LightBlue
        C1Chart1.Legend.Style.HorizontalAlignment = C1.Win.C1Chart.AlignHorzEnum.Near
        C1Chart1.Legend.Style.Font = New Font("Tahoma", 10)
        C1Chart1.Legend.Text = "图形注释"
        C1Chart1.Legend.Visible = True
        C1Chart1.ChartArea.AxisX.GridMajor.Color = Color.Black
        C1Chart1.ChartArea.AxisY.GridMajor.Color = Color.Black
        ' Grid lines start hidden; chkGrid turns them on for both axes together.
        C1Chart1.ChartArea.AxisX.GridMajor.Visible = False
        C1Chart1.ChartArea.AxisY.GridMajor.Visible = False

    End Sub

    Private Sub c1Chart1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles C1Chart1.MouseUp
        ' Releasing any button ends a 3D drag.
        iMousedown = 0
        Dim chart As C1.Win.C1Chart.C1Chart = CType(sender, C1.Win.C1Chart.C1Chart)
        ' Left clicks only: a click on a legend entry toggles that series between shown and hidden
        ' and stops there, while a click elsewhere looks for the data point under the cursor.
        If e.Button.Equals(MouseButtons.Left) Then

            Dim legend As Integer = -1
            Dim series As Integer = -1
            Dim iDataIndex As Integer = -1
            Dim iGroupIndex As Integer = -1
            Dim group As C1.Win.C1Chart.ChartGroup = chart.ChartGroups(0)
            Dim chartData As C1.Win.C1Chart.ChartDataSeries = Nothing
            Dim nOffset As Integer


            Dim oRegion As C1.Win.C1Chart.ChartRegionEnum = chart.ChartRegionFromCoord(e.X, e.Y)
            If oRegion.Equals(C1.Win.C1Chart.ChartRegionEnum.Legend) Then

                If chart.Legend.SeriesFromCoord(e.X, e.Y, legend, series) Then

                    chartData = group.ChartData.SeriesList(series)

                    If chartData.Display.Equals(C1.Win.C1Chart.SeriesDisplayEnum.Show) Then

                        chartData.Display = C1.Win.C1Chart.SeriesDisplayEnum.Hide

                    Else
                        chartData.Display = C1.Win.C1Chart.SeriesDisplayEnum.Show
                    End If
                End If

                Exit Sub

            End If
            ' Calculate data at current mouse offset X and Y coordinates

            If group.CoordToDataIndex(e.X, e.Y, C1.Win.C1Chart.CoordinateFocusEnum.YCoord, series, iDataIndex, iGroupIndex) Then

                ' Only a hit in group 0 with non-negative series and point indexes changes the
                ' offset, so clicks away from the data do nothing.
                If ((iGroupIndex = 0) AndAlso (series >= 0) AndAlso (iDataIndex >= 0)) Then

                    chartData = group.ChartData.SeriesList(series)

                    ' Toggle offset between 0 and 40
                    nOffset = chartData.Offset

                    If nOffset = 0 Then
                        nOffset = 40
                    Else
                        nOffset = 0
                    End If

                    ' Assign new offset
                    chartData.Offset = nOffset
                End If
            End If
        End If
    End Sub
End Class
