' Adjusts how report output is laid out in the form's grids, with each step chosen by the report
' ID in iReportJID. The helpers read the shared oReportDataSet, where table 0 holds master rows
' and an optional table 1 holds detail rows. From these they style thisGrid, link grdList to
' flgDetail through a replaceable oMasterDetail, and fill cmbAccFormat with format choices once
' per form. Other helpers zero quantity or amount fields in a data row, build a comma-joined
' column list, and write running row numbers into column 0.
Partial Public Class TSReportOutputForm
  Inherits ClientShare.UIBrowseForm

#Region "私有变量"

#End Region
#Region "私有方法和函数"

  ''' <summary>
  ''' 按JID分组交替设置行颜色
  ''' </summary>
  ''' <remarks></remarks>
  Private Sub PSetRowColor()
    ' bAlternate starts False and flips whenever a new JID begins, so consecutive rows with the
    ' same JID share one colour; for JIDs 5, 5, 7, 7, 9 the rows get Cornsilk, Cornsilk,
    ' Transparent, Transparent, Cornsilk.
    Dim bAlternate As Boolean
    Dim iLastJID As Integer
    Dim oRow As C1.Win.C1FlexGrid.Row
    ' Shading runs only when the data set has exactly one table and the report ID is 61901.
    If Not oReportDataSet Is Nothing Then
      If oReportDataSet.Tables.Count = 1 AndAlso iReportJID = 61901 Then
        ' Starting from 0 means a first JID of 0 causes no flip, so that group stays Transparent.
        iLastJID = 0
        For Each oRow In thisGrid.Rows
          ' Rows whose JID is not numeric, such as header rows, are skipped and leave iLastJID
          ' unchanged, so they do not split a group.
          If IsNumeric(oRow("JID")) Then
            If oRow("JID") <> iLastJID Then
              bAlternate = Not bAlternate
            End If
            If bAlternate Then
              oRow.StyleNew.BackColor = Color.Cornsilk
            Else
              oRow.StyleNew.BackColor = Color.Transparent
            End If
            iLastJID = CInt(oRow("JID"))
          End If
        Next
      End If
    End If
  End Sub

  ''' <summary>
  ''' 根据数量类型清空Row的数据
  ''' </summary>
  ''' <param name="oRow">记图Row</param>
  ''' <remarks></remarks>
  Private Sub PClearRowByQty(ByVal oRow As System.Data.DataRow)

    ' Only quantity-based fields and the goods code and name are cleared here; the amount fields
    ' are left to PClearRowByAmt, and the values are written straight into the DataRow.
    oRow("JGoodsCode") = ""
    oRow("JGoodsName") = ""
    oRow("JMissionQty") = 0
    oRow("JInMissionQty") = 0
    oRow("JInPeriodReturn") = 0
    oRow("JOutMissionQty") = 0
    oRow("JOutPeriodReturn") = 0

    oRow("JReturnProfitByQty") = 0

    If oRow("JReturnType") = 1 Then
      oRow("JGoodsCode") = ""
      oRow("JGoodsName") = ""
    End If
  End Sub

  ''' <summary>
  ''' 根据金额类型清空Row的数据
  ''' </summary>
  ''' <param name="oRow">记图Row</param>
  ''' <remarks></remarks>
  Private Sub PClearRowByAmt(ByVal oRow As System.Data.DataRow)
    ' Counterpart of PClearRowByQty for the amount columns: each field it touches is set to 0, and
    ' the goods code and name are kept.
    oRow("JMissionAmt") = 0
    oRow("JInMissionAmt") = 0
    oRow("JInMissionReturn") = 0
    oRow("JOutMissionAmt") = 0
    oRow("JOutMissionReturn") = 0
    oRow("JReturnProfitByAmt") = 0
  End Sub
  ''' <summary>
  ''' 获取人员单据的数据列
  ''' </summary>
  ''' <param name="oBillDS">DataSet</param>
  ''' <returns>字符串</returns>
  ''' <remarks></remarks>
  Private Function PGetBillCol(ByVal oBillDS As DataSet) As String
    ' Builds "A,B,C" from every column of table 0 except JID, then drops the trailing comma; table
    ' 0 needs at least one other column, since otherwise sCol stays empty and Remove(-1, 1)
    ' throws.
    Dim sCol As String = ""
    Dim oCol As DataColumn
    For Each oCol In oBillDS.Tables(0).Columns
      If oCol.ColumnName <> "JID" Then
        sCol = sCol & oCol.ColumnName & ","
      End If
    Next
    Return sCol.Remove(sCol.Length - 1, 1)
  End Function
    ''' <summary>
  ''' 如果有明细Table，设置明细Flexgrid
  ''' </summary>
  ''' <remarks></remarks>
  Private Sub PSetDetailGrid()
    If oReportDataSet.Tables.Count > 1 Then
      If oReportDataSet.Tables(1).Rows.Count > 0 Then

        ' Events hooked by any earlier MasterDetail are released before a new one is created.
        If Not oMasterDetail Is Nothing Then
          oMasterDetail.PRemoveEvent()
          oMasterDetail = Nothing
        End If

       
        oMasterDetail = New ClientShare.MasterDetail(grdList, flgDetail)
        oMasterDetail.iFunID = Me.iReportJID
        ' The child key column depends on the report: JMemParentID for 61921, JID for 61901, and
        ' JBillID otherwise; the parent key is always table 0's JID.
        If iReportJID = 61921 Then
          '取成品委托方
          oMasterDetail.ParentCol = oReportDataSet.Tables(0).Columns("JID")
          oMasterDetail.ChildCol = oReportDataSet.Tables(1).Columns("JMemParentID")
        ElseIf iReportJID = 61901 Then
          '仓库业绩明细表
          oMasterDetail.ParentCol = oReportDataSet.Tables(0).Columns("JID")
          oMasterDetail.ChildCol = oReportDataSet.Tables(1).Columns("JID")
        Else
          oMasterDetail.ParentCol = oReportDataSet.Tables(0).Columns("JID")
          oMasterDetail.ChildCol = oReportDataSet.Tables(1).Columns("JBillID")
        End If

        ' Both tables and both key columns are assigned before PMasterDetailGird is called.
        oMasterDetail.DetailDataTable = oReportDataSet.Tables(1)
        oMasterDetail.MasterDataTable = oReportDataSet.Tables(0)
        oMasterDetail.PMasterDetailGird()
      End If
      '过滤或筛选后,明细行数据为0，则全部清空
      If Not oMasterDetail Is Nothing And oReportDataSet.Tables(1).Rows.Count = 0 Then
        oMasterDetail.PRemoveEvent()
      End If
    End If
  End Sub

  Private Sub PMergethisGridCols()
    Select Case iReportJID

      Case 61230, 61752
       
        ' With RestrictCols, C1FlexGrid merges cells only in columns whose AllowMerging is True;
        ' here every non-fixed column is enabled.
        thisGrid.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.RestrictCols

        For iCol As Integer = thisGrid.Cols.Fixed To thisGrid.Cols.Count - 1

          thisGrid.Cols(iCol).AllowMerging = True
        Next


      ' For these reports, and for 61813 and 61814 when iTradeVer is 6, only column 0 may merge;
      ' other report IDs leave the merge settings untouched.
      Case 61316, 61317, 61325, 61327
        thisGrid.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.RestrictCols

        thisGrid.Cols(0).AllowMerging = True

      Case 61813, 61814
        'JTradeBill按委托客户显示

        If iTradeVer = 6 Then
          thisGrid.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.RestrictCols

          thisGrid.Cols(0).AllowMerging = True
        End If

    End Select
  End Sub

#End Region
#Region "私有变量"

#End Region


#Region "私有方法和函数"


  ''' <summary>
  ''' 设置成本核算表、代申请价补差表的报表格式
  ''' </summary>
  Private Sub PDispAccFormat()
    ' The combo is filled only while it is empty, so each report fills it once; once filled, only
    ' reports 61751, 61752, 61753 and 61763 reapply the stored format through PChangeAccFormat.
    Select Case Me.iReportJID

      Case 61751, 61752, 61753, 61763
        ''成本核算表、代申请价补差表
        If Me.cmbAccFormat.Items.Count = 0 Then
          Select Case iReportJID
            Case 61751, 61753
              Me.cmbAccFormat.Items.Add("自定义格式")
              Me.cmbAccFormat.Items.Add("金额式")
              Me.cmbAccFormat.Items.Add("数量金额式")
            Case 61752, 61763
              Me.cmbAccFormat.Items.Add("自定义格式")
              Me.cmbAccFormat.Items.Add("金额式")
          End Select
          ' Each branch places the combo 30 pixels above the bottom of pnlReportTitle.
          Me.cmbAccFormat.Location = New Point(cmbAccFormat.Location.X, Me.pnlReportTitle.Size.Height - 30)
          Me.cmbAccFormat.Visible = True
          ' bFormLoad is set before SelectedIndex is assigned, so the flag is already True when
          ' that assignment raises SelectedIndexChanged.
          bFormLoad = True
          ' These reports start at the stored iAccFormatID, while every other branch below starts
          ' at index 0.
          Me.cmbAccFormat.SelectedIndex = iAccFormatID
        Else
          PChangeAccFormat(iAccFormatID)
        End If

        '客户往来统计表
      Case 61507, 61517
        If cmbAccFormat.Items.Count = 0 Then
          cmbAccFormat.Items.Add("通用格式")
          cmbAccFormat.Items.Add("分类小计")
          cmbAccFormat.Items.Add("单位小计")
          cmbAccFormat.Items.Add("单位汇总")
          cmbAccFormat.Location = New Point(cmbAccFormat.Location.X, pnlReportTitle.Size.Height - 30)

          cmbAccFormat.Visible = True
          bFormLoad = True
          cmbAccFormat.SelectedIndex = 0
        End If

      Case 61208
        '暂估款明细表
        If cmbAccFormat.Items.Count = 0 Then
          cmbAccFormat.Items.Add("按日期排序")
          cmbAccFormat.Items.Add("按单位排序")
          cmbAccFormat.Items.Add("按机构+单位排序")
          cmbAccFormat.Location = New Point(cmbAccFormat.Location.X, pnlReportTitle.Size.Height - 30)
          cmbAccFormat.Visible = True
          bFormLoad = True
          cmbAccFormat.SelectedIndex = 0
        End If
      Case 61803
        ''货品物流表
        If Me.cmbAccFormat.Items.Count = 0 Then
          cmbAccFormat.Items.Add("通用格式")
          cmbAccFormat.Items.Add("货品汇总小计")
          Me.cmbAccFormat.Location = New Point(cmbAccFormat.Left, Me.pnlReportTitle.Height - 30)
          Me.cmbAccFormat.Visible = True
          bFormLoad = True
          Me.cmbAccFormat.SelectedIndex = 0
        End If

      Case 61911
        ''退税单汇总统计表
        If Me.cmbAccFormat.Items.Count = 0 Then
          cmbAccFormat.Items.Add("按日小计")
          cmbAccFormat.Items.Add("按收款内容小计")
          Me.cmbAccFormat.Location = New Point(cmbAccFormat.Location.X, pnlReportTitle.Size.Height - 30)
          Me.cmbAccFormat.Visible = True
          bFormLoad = True
          cmbAccFormat.SelectedIndex = 0
        End If

      Case 61904
        '货品进销存业绩汇总
        If Me.cmbAccFormat.Items.Count = 0 Then
          Me.cmbAccFormat.Items.Add("通用格式")
          Me.cmbAccFormat.Items.Add("按机构汇总")
          Me.cmbAccFormat.Location = New Point(cmbAccFormat.Location.X, pnlReportTitle.Size.Height - 30)
          Me.cmbAccFormat.Visible = True
          bFormLoad = True
          Me.cmbAccFormat.SelectedIndex = 0
        End If

      ' Any other report leaves cmbAccFormat as it is.
      Case Else

    End Select

  End Sub

  Private Sub PDispRowID()
    ' Numbering starts at grid row 2, which shows 1, then row 3 shows 2, and so on; column 0 is
    ' overwritten, and grids with two or fewer rows are left alone.
    If Me.thisGrid.Rows.Count > 2 Then
      For iRow As Integer = 2 To Me.thisGrid.Rows.Count - 1
        Me.thisGrid.Item(iRow, 0) = iRow - 1
      Next
    End If

  End Sub


#End Region

End Class
