' Saves client datasets through objTransData and turns the integer result into a message and a
' Boolean. Most save methods first check required columns with PUpdateChk, which reads column
' rules from the schema set that PFindSchDatset returns. Some reshape chosen tables with
' PReBuildDS, then show a wait cursor and status text and pass one to five datasets, plus
' iDALPara, to the matching objTransData call. A negative result is shown as a message by ID and
' gives False, a positive result is stored in iVID, and an exception is shown as its text and
' gives False. Option Strict Off lets the Object-to-literal comparisons below compile as
' late-bound checks.
Option Strict Off
Option Explicit On
Imports SystemShare
Imports System.Windows.Forms
Partial Public Class ClientData
    Inherits BasicClientData

    '盘点录入使用 2010-06-04

    Public Function PUpdateNotChk(ByVal UpDataSet As System.Data.DataSet, Optional ByVal iOperationID As Integer = 0) As Boolean
        ' Saves with no required-column check; only the four view tables listed below are rebuilt
        ' first, and iOperationID is passed straight through to objTransData.
        PUpdateNotChk = True
        Dim ErrRes As Integer
        Dim Err As Boolean
        Try
            Err = False
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            sStatus = "正在连接到数据库......"

            Select Case UpDataSet.Tables(0).TableName
                Case "VGoodsPrice", "VConstruction", "VSupClientGoodsPrice", "VGoodsRelation"
                    PReBuildDS(UpDataSet, 0)
            End Select

            '开始处理
            ErrRes = objTransData.PUpdate(UpDataSet, iDALPara, iOperationID)
        Catch e As Exception
            Err = True
            ' Exit Function inside Catch still runs the Finally block before returning, so the
            ' status and cursor are reset on failure too.
            objMsg.PMsgString(e.Message)
            PUpdateNotChk = False
            Exit Function
        Finally
            ' Runs on success and on exception, so the wait cursor set above never stays on
            ' screen.
            System.Windows.Forms.Cursor.Current = Cursors.Default
            sStatus = "就绪"
        End Try
        ' A negative ErrRes is a message ID, shown through PMsgIDFromXml; zero and positive both
        ' count as success.
        If ErrRes < 0 Then
            objMsg.PMsgIDFromXml(ErrRes)
            PUpdateNotChk = False
        Else
            If ErrRes > 0 Then
                ' A positive result is kept as the new ID, e.g. 1234 sets iVID to 1234, while 0
                ' leaves the previous iVID untouched.
                iVID = ErrRes
            End If
            PUpdateNotChk = True
        End If
    End Function

    '要检查数据
    Private Function PUpdateChk(ByVal UpDataSet As System.Data.DataSet, ByVal mySchDataset As System.Data.DataSet) As Boolean
        ' Returns True when every non-deleted row of Tables(0) has a value in each column the
        ' schema marks not nullable. The value passed in mySchDataset is replaced by the
        ' PFindSchDatset lookup, and being ByVal the caller's variable is not changed.
        Dim RowCount As Integer
        PUpdateChk = True

        ' Rows.Count also counts rows marked Deleted, so a table holding only deleted rows is not
        ' treated as empty by the check further down.
        RowCount = UpDataSet.Tables(0).Rows.Count
        ' The listed names fall into a Case with no body, so they skip both the column check and
        ' the empty-table check and return True with no message.
        Select Case UpDataSet.Tables(0).TableName
                '以下单据不会判断空行
            Case "VInvoiceGrid", "TSaveCardClassItemDisc", "TSaveCardGoodsClassDisc", _
                "VAuxRelationManual", "VRepairGrid", "TDeptGoods", "VUnitBankDaily", "VBankStatement", "TBankStatement", "VNetGoodsPara"

            Case Else
                mySchDataset = PFindSchDatset(UpDataSet.Tables(0).TableName)
                ' With no schema rows there is nothing to enforce, but the empty-table check after
                ' the label still applies.
                If mySchDataset Is Nothing OrElse mySchDataset.Tables(0).Rows.Count = 0 Then
                    PUpdateChk = True
                Else
                    Dim Col As DataColumn
                    Dim Row As DataRow
                    Dim schRows() As DataRow
                    Dim sChkColumn As String
                    For Each Row In UpDataSet.Tables(0).Rows
                        ' Reading fields of a Deleted row throws, so those rows are skipped.
                        If Not (Row.RowState = DataRowState.Deleted) Then
                            For Each Col In UpDataSet.Tables(0).Columns
                                sChkColumn = Col.ColumnName
                                ' JID is neither defaulted nor checked.
                                If sChkColumn <> "JID" Then
                                    '处理数值
                                    If Col.DataType Is GetType(System.Decimal) AndAlso Row.Item(Col.ColumnName) Is DBNull.Value Then
                                        ' Null decimals become 0 in the caller's own dataset
                                        ' before any schema test, so a null amount in a
                                        ' non-nullable column fails as a zero, not as a null.
                                        Row.Item(Col.ColumnName) = 0
                                    End If
                                    ' Schema rows are matched on their name column; a data column
                                    ' with no schema row is not checked at all.
                                    schRows = mySchDataset.Tables(0).Select("name = '" & sChkColumn & "'")
                                    If schRows.Length = 0 Then
                                        Continue For
                                    End If
                                    If schRows(0).Item("isnullable") = False Then
                                        If Row.Item(Col.ColumnName) Is DBNull.Value Then
                                            PUpdateChk = False
                                            ' The first failure leaves both loops at once, so one
                                            ' message is shown however many rows are bad.
                                            GoTo UpdateCheckExit
                                        End If
                                        ' For text an empty string counts as missing, and for
                                        ' Int32 a zero counts as missing, e.g. a required key
                                        ' column holding 0.
                                        If Col.DataType Is GetType(System.String) Then
                                            '空串
                                            If Row.Item(Col.ColumnName) = "" Then
                                                PUpdateChk = False
                                                GoTo UpdateCheckExit
                                            End If
                                        ElseIf Col.DataType Is GetType(System.Int32) Then
                                            If Row.Item(Col.ColumnName) = 0 Then
                                                PUpdateChk = False
                                                GoTo UpdateCheckExit
                                            End If
                                        ElseIf Col.DataType Is GetType(System.Decimal) Then
                                            '如果是小数点，只有等于零才出错
                                            If Int(SystemPara.iVerID / 10) = 6 Then
                                                '开票类型
                                            ElseIf Col.ColumnName = "JSharedAmt" Then
                                                '如果是JSharedAmt则不处理
                                                Continue For
                                            ElseIf Row.Item(Col.ColumnName) = 0 Then
                                                ' Decimal columns are not checked at all when
                                                ' Int(iVerID / 10) is 6, e.g. 65 gives 6.5 and then
                                                ' 6. JSharedAmt is always skipped, and any other
                                                ' required decimal fails at 0. DateTime columns are
                                                ' only tested for null.
                                                PUpdateChk = False
                                                GoTo UpdateCheckExit
                                            End If
                                        ElseIf Col.DataType Is GetType(System.DateTime) Then
                                        End If
                                    End If
                                End If
                            Next

                        End If
                    Next
                End If
' Reached after the loops finish or by GoTo; message 60018 reports a missing required value.
UpdateCheckExit:
                If Not PUpdateChk Then
                    objMsg.PMsgIDFromXml(60018)
                End If
                ' An empty table fails with 60019 unless its name is listed here. With zero rows
                ' the loop above did nothing, so this is then the only message shown. And
                ' evaluates every comparison; it does not short-circuit.
                If RowCount = 0 And UpDataSet.Tables(0).TableName <> "VPayCollectGrid" And UpDataSet.Tables(0).TableName <> "TUserDeptFunc" And _
                UpDataSet.Tables(0).TableName <> "TUserDeptReport" And UpDataSet.Tables(0).TableName <> "TMultiUnit" And UpDataSet.Tables(0).TableName <> "VSettleRelationGrid" And _
                   UpDataSet.Tables(0).TableName <> "VUnitBankDaily" And UpDataSet.Tables(0).TableName <> "VBankStatement" And UpDataSet.Tables(0).TableName <> "VSettleJointSaleGrid" And _
                   UpDataSet.Tables(0).TableName <> "TFixAssetWorkload" Then
                    PUpdateChk = False
                    objMsg.PMsgIDFromXml(60019)
                End If
        End Select

    End Function



    ''' <summary>
    ''' Always checks Tables(0) first and saves with operation ID 0. Unlike PUpdate2 to PUpdate4, it
    ''' shows no success message.
    ''' </summary>
    Public Function PUpdate(ByVal UpDataSet As System.Data.DataSet) As Boolean
        Dim ErrRes As Integer
        Dim Err As Boolean
        PUpdate = True
        ' oSchDataset is only passed along; PUpdateChk does its own schema lookup by table name.
        If Not PUpdateChk(UpDataSet, oSchDataset) Then
            PUpdate = False
            Exit Function
        End If

        Try
            Err = False
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            sStatus = "正在连接到数据库......"

            '开始处理
            ErrRes = objTransData.PUpdate(UpDataSet, iDALPara, 0)
        Catch e As Exception
            Err = True
            objMsg.PMsgString(e.Message)
            PUpdate = False
            Exit Function
        Finally
            System.Windows.Forms.Cursor.Current = Cursors.Default
            sStatus = "就绪"
        End Try
        If ErrRes < 0 Then
            objMsg.PMsgIDFromXml(ErrRes)
            PUpdate = False
        Else
            If ErrRes > 0 Then
                iVID = ErrRes
            End If
            PUpdate = True
        End If
    End Function

    ''' <summary>
    ''' UpDataSet1 may be Nothing and is then neither checked nor rebuilt, but UpDataSet2 must exist
    ''' because its table name is read right away.
    ''' </summary>
    Public Function PUpdate2(ByVal UpDataSet1 As System.Data.DataSet, ByVal UpDataSet2 As System.Data.DataSet) As Boolean
        Dim ErrRes As Integer
        Dim Err As Boolean
        PUpdate2 = True
        If Not UpDataSet1 Is Nothing Then
            Select Case UpDataSet1.Tables(0).TableName
                ' TFixAsset skips the check, so a batch of several new assets goes straight to the
                ' save.
                Case "TFixAsset"    '20071117,否则批量增加时只保存第一条
                Case "TProductCode", "VClientPromoSale", "TBankIOBill"
                Case Else
                    If Not PUpdateChk(UpDataSet1, oSchDataset) Then
                        PUpdate2 = False
                        Exit Function
                    End If
            End Select
        End If
        Select Case UpDataSet2.Tables(0).TableName
            Case "VFixAssetDept", "TFixAssetChangeDeptGrid"
                PReBuildDS(UpDataSet2, 0)
            Case "VStockAcc", "VGoodsAux", "VPurchSalePlanGrid", "TMultiUnit", "VContractGrid"
                PReBuildDS(UpDataSet2, 0)
            ' VGoodsAux already matched the Case above, and Select Case takes the first match, so
            ' that table is rebuilt and only VAuxRelationManual lands here.
            Case "VGoodsAux", "VAuxRelationManual"
            Case "TAccountAuxiliaty", "VMarketResearchGrid"
            Case "VVerifyGrid"
            Case "TPromoSaleMember"
            Case "TDeptGoods", "TSaveBill", "VDepreciation"
            Case Else
                ' Names not listed are checked against the schema; any listed name skips the
                ' check.
                If Not PUpdateChk(UpDataSet2, oSchDataset2) Then
                    PUpdate2 = False
                    Exit Function
                End If
        End Select

        Try
            Err = False
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            sStatus = "正在连接到数据库......"

            '开始处理
            ErrRes = objTransData.PUpdate2(UpDataSet1, UpDataSet2, iDALPara)
        Catch e As Exception
            Err = True
            objMsg.PMsgString(e.Message)
            PUpdate2 = False
            Exit Function
        Finally
            System.Windows.Forms.Cursor.Current = Cursors.Default
            sStatus = "就绪"
        End Try
        If ErrRes < 0 Then
            objMsg.PMsgIDFromXml(ErrRes)
            PUpdate2 = False
        Else
            If ErrRes > 0 Then
                iVID = ErrRes
            End If
            ' Message 60020 is shown on success here and in the other multi-dataset saves, not in
            ' PUpdate or PUpdateNotChk.
            objMsg.PMsgIDFromXml(60020)
            PUpdate2 = True
        End If
    End Function

    ''' <summary>
    ''' The first two datasets are always checked and must not be Nothing; the third is optional and
    ''' checked only when its name is not listed below.
    ''' </summary>
    Public Function PUpdate3(ByVal UpDataSet1 As System.Data.DataSet, ByVal UpDataSet2 As System.Data.DataSet, ByVal UpDataSet3 As System.Data.DataSet) As Boolean
        Dim ErrRes As Integer
        Dim Err As Boolean
        PUpdate3 = True
        If Not PUpdateChk(UpDataSet1, oSchDataset) Then
            PUpdate3 = False
            Exit Function
        End If
        If Not PUpdateChk(UpDataSet2, oSchDataset2) Then
            PUpdate3 = False
            Exit Function
        End If
        If Not UpDataSet3 Is Nothing Then
            Select Case UpDataSet3.Tables(0).TableName
                Case "TSupplyDept"
                Case "TMultiUnit"
                    PReBuildDS(UpDataSet3, 0)
                ' TDeptGoods is saved without checking non-nullable fields.
                Case "TDeptGoods" '不判断非空字段直接保存
                Case Else
                    If Not PUpdateChk(UpDataSet3, oSchDataset2) Then
                        PUpdate3 = False
                        Exit Function
                    End If
            End Select
        End If

        Try
            Err = False
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            sStatus = "正在连接到数据库......"

            '开始处理
            ErrRes = objTransData.PUpdate3(UpDataSet1, UpDataSet2, UpDataSet3, iDALPara)
        Catch e As Exception
            Err = True
            objMsg.PMsgString(e.Message)
            PUpdate3 = False
            Exit Function
        Finally
            System.Windows.Forms.Cursor.Current = Cursors.Default
            sStatus = "就绪"
        End Try
        If ErrRes < 0 Then
            objMsg.PMsgIDFromXml(ErrRes)
            PUpdate3 = False
        Else
            If ErrRes > 0 Then
                iVID = ErrRes
            End If
            objMsg.PMsgIDFromXml(60020)
            PUpdate3 = True
        End If
    End Function

    '为客退使用
    Public Function PUpdate4(ByVal UpDataSet1 As System.Data.DataSet, ByVal UpDataSet2 As System.Data.DataSet, ByVal UpDataSet3 As System.Data.DataSet, _
                             ByVal UpDataSet4 As System.Data.DataSet, Optional ByVal UpDataSet5 As System.Data.DataSet = Nothing) As Boolean
        ' Only UpDataSet1 is checked. The second and fourth sets go to the save unchecked, and the
        ' optional fifth is forwarded as it is, even when Nothing.
        Dim ErrRes As Integer
        Dim Err As Boolean
        PUpdate4 = True
        If Not PUpdateChk(UpDataSet1, oSchDataset) Then
            PUpdate4 = False
            Exit Function
        End If
        If Not UpDataSet3 Is Nothing Then
            Select Case UpDataSet3.Tables(0).TableName
                Case "TMultiUnit"
                    PReBuildDS(UpDataSet3, 0)
            End Select
        End If

        Try
            Err = False
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            sStatus = "正在连接到数据库......"

            '开始处理
            ErrRes = objTransData.PUpdate4(UpDataSet1, UpDataSet2, UpDataSet3, UpDataSet4, iDALPara, UpDataSet5)
        Catch e As Exception
            Err = True
            objMsg.PMsgString(e.Message)
            PUpdate4 = False
            Exit Function
        Finally
            System.Windows.Forms.Cursor.Current = Cursors.Default
            sStatus = "就绪"
        End Try
        If ErrRes < 0 Then
            objMsg.PMsgIDFromXml(ErrRes)
            PUpdate4 = False
        Else
            If ErrRes > 0 Then
                iVID = ErrRes
            End If
            objMsg.PMsgIDFromXml(60020)
            PUpdate4 = True
        End If
    End Function

    '销售促销策略专用的方法
    '因为批购只返回按分店批购的数据，以及商品其他分店的批购数据不会返回，这样
    '如果处理了分店的数据，则返回后直接将返回的集合追加或者删除原来的数据集即可
    Public Function PUpdatePerSalePer(ByVal UpDataSet1 As System.Data.DataSet, ByVal UpDataSet2 As System.Data.DataSet) As Boolean
        ' Runs no PUpdateChk. The caller's rows are first copied into the set that PFindNewDatset
        ' gives for TPerSalePresentBill, and both sets are rebuilt before saving.
        Dim ErrRes As Integer
        Dim Err As Boolean
        Dim myUpdateSaleDataset As System.Data.DataSet
        PUpdatePerSalePer = True
        Try
            Err = False
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            sStatus = "正在连接到数据库......"

            myUpdateSaleDataset = PFindNewDatset("TPerSalePresentBill")
            ' The caller's table is renamed to match the target set, so Merge maps its rows.
            ' Columns the target lacks are dropped by MissingSchemaAction.Ignore. The caller's
            ' table gets its original name back after the merge.
            Dim sOldTableName As String = UpDataSet1.Tables(0).TableName
            UpDataSet1.Tables(0).TableName = "TPerSalePresentBill"
            ' If Merge throws, the name restore below does not run and control goes to the Catch
            ' block.
            myUpdateSaleDataset.Merge(UpDataSet1, False, MissingSchemaAction.Ignore)
            UpDataSet1.Tables(0).TableName = sOldTableName
            PReBuildDS(myUpdateSaleDataset, 0)
            PReBuildDS(UpDataSet2, 0)
            '开始处理
            ErrRes = objTransData.PUpdatePerSalePer(myUpdateSaleDataset, UpDataSet2, iDALPara)
            ' After the save, the merged set's table takes the view name; UpDataSet1 already has
            ' its own name back from before.
            myUpdateSaleDataset.Tables(0).TableName = "VPerSalePresentBill"
        Catch e As Exception
            Err = True
            objMsg.PMsgString(e.Message)
            PUpdatePerSalePer = False
            Exit Function
        Finally
            System.Windows.Forms.Cursor.Current = Cursors.Default
            sStatus = "就绪"
        End Try
        If ErrRes < 0 Then
            objMsg.PMsgIDFromXml(ErrRes)
            PUpdatePerSalePer = False
        Else
            If ErrRes > 0 Then
                iVID = ErrRes
            End If
            objMsg.PMsgIDFromXml(60020)
            PUpdatePerSalePer = True
        End If
    End Function

    ''' <summary>
    ''' Appends a one-row condition table and then runs the full PUpdate, whose check covers only
    ''' Tables(0), not the added table.
    ''' </summary>
    Public Function PUpdate3(ByVal UpDataSet As System.Data.DataSet, ByVal sCondition As String) As Boolean
        PAddTableToDS(UpDataSet, sCondition)
        PUpdate3 = PUpdate(UpDataSet)
    End Function
    ''' <summary>
    ''' Adds a table with a single string column sCondition holding one row. The table goes into the
    ''' caller's dataset object, so each call adds one more table to it.
    ''' </summary>
    Public Sub PAddTableToDS(ByRef myDataset As System.Data.DataSet, ByVal sCon As String)
        Dim myTable As DataTable = New DataTable
        Dim myRow As DataRow

        myTable.Columns.Add("sCondition", Type.GetType("System.String"))
        myRow = myTable.NewRow()
        myRow(0) = sCon
        myTable.Rows.Add(myRow)
        myDataset.Tables.Add(myTable)
    End Sub


    ''' <summary>
    ''' Rebuilds Tables(0) before the condition table is added, then saves through PUpdate3 and
    ''' PUpdate. This overload is picked over the five-dataset PUpdate4 by its (DataSet, String)
    ''' signature.
    ''' </summary>
    Public Function PUpdate4(ByVal UpDataSet As System.Data.DataSet, ByVal sCondition As String) As Boolean
        PReBuildDS(UpDataSet, 0)
        PUpdate4 = PUpdate3(UpDataSet, sCondition)
    End Function

End Class
