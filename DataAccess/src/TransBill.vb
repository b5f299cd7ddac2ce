Imports SystemShare

''' <summary>
''' Saves, checks, cancels, deletes and completes bills, and builds order and stock bills
''' automatically from grid data, using the data-access members inherited from TransBasic. The
''' public save methods validate iDALPara, take the add path when the header JID is null and the
''' modify path otherwise, and each path writes header, grid, auxiliary and fourth datasets in one
''' transaction on objConnection and objTrans. Bill number allocation is serialised across all
''' instances by the shared bBillNumInUse flag, claimed in PEnterBillNum and cleared in the Finally
''' of PUpdateAddBill and PAutoUpdateAddBill. The auto-build methods open one transaction, reuse one
''' header row per group, save each group through PAutoUpdateAddBill and commit once.
''' </summary>
Public Class TransBill
    Inherits TransBasic
    Implements ITransBill
#Region "成员变量"
    ''' <summary>
    ''' Holds the product code that failed the last code check; PChkProdCode and
    ''' PChkProdCodeForReplaceBill reset it, and the save methods copy it into sMyErrCode before
    ''' returning an error.
    ''' </summary>
    Private sErrProdCode As String '错误返回商品编号
    Protected iSupClientID As Integer
    ''' <summary>
    ''' Set from the header's JBillType by each save method before any check runs, because
    ''' PChkProdCode chooses its rules by this field rather than by a parameter; PBatchCheckBill and
    ''' PCancelBill also overwrite it.
    ''' </summary>
    Protected iBillType As Integer
    Protected iDeptID As Integer
    Protected iDept2ID As Integer
    Protected iStockID As Integer
    Protected iGoodsID As Integer
    Protected iBankID As Integer
    Protected iInOneAccID As Integer
    Protected dCurInAmt, dCurOutAmt, dCurInQty, dCurOutQty As Decimal
    Protected myRow As DataRow
    Protected multID As Integer = 1 '是否多计量单位的标记
    ''' <summary>
    ''' Shared by every instance, so only one bill-number allocation runs at a time in the process.
    ''' Only PEnterBillNum sets it, under oBillNumLock; PUpdateAddBill and PAutoUpdateAddBill clear
    ''' it in Finally, so an exception still frees it.
    ''' </summary>
    Private Shared bBillNumInUse As Boolean = False '单据编号是否正在使用中
    ''' <summary>
    ''' Guards only the test-and-set of bBillNumInUse; the lock is released straight away, and the
    ''' flag, not this lock, keeps other callers out while the counter is read and written.
    ''' </summary>
    Private Shared ReadOnly oBillNumLock As New Object
    ''' <summary>
    ''' bAddBill is set by PUpdateBill to record whether the header arrived without a JID, that is,
    ''' whether the add path was taken.
    ''' </summary>
    Private bAddBill, bRowDelete As Boolean ''新增单据，红冲行为作记录
    ''' <summary>
    ''' PChkStockIO changes this only for bill types strictly between 1100 and 1200 or between 1200
    ''' and 1300; any other type returns the value left by the previous call, starting at True.
    ''' </summary>
    Private bIO As Boolean = True '标记是入库还是出库True 入库False出库
#End Region
#Region "函数"
    ''' <summary>
    ''' Decides flow delivery from the first header row: JPurchSaleMethod 4002 or 5002 gives True
    ''' directly; any other method reads the department's parameter 7007 from TDeptPara and converts
    ''' its JPara to Boolean, so a nonzero value means True.
    ''' </summary>
    Private Function PIsBillFlow(ByVal UpDataSet1 As DataSet) As Boolean
        Dim bFlow As Boolean = False '标记是否流程交付
        Dim iJPurchSaleMethod, iJDeptID As Integer
        Dim DS As DataSet
        iJPurchSaleMethod = UpDataSet1.Tables(0).Rows(0).Item("JPurchSaleMethod")
        If iJPurchSaleMethod = 4002 Or iJPurchSaleMethod = 5002 Then
            bFlow = True
        Else
            iJDeptID = UpDataSet1.Tables(0).Rows(0).Item("JDeptID")
            DS = PSelectDS("TDeptPara", " Where JDeptID = " & iJDeptID & " and JParaID =7007")
            ' When PSelectDS returns Nothing the result stays False; a returned dataset is read at
            ' Rows(0), so the department parameter row must exist.
            If Not DS Is Nothing Then
                bFlow = DS.Tables(0).Rows(0).Item("JPara")
            End If
        End If
        Return bFlow
    End Function
    ''' <summary>
    ''' Copies checker or use IDs from the caller's rows to the stored bills: iType 1000 copies
    ''' JChkrID, iType 1001 copies JUseID, and any other value only sends the notice. Returns 1 on
    ''' success or a negative code; the updates run without a transaction, so rows written before an
    ''' exception stay written.
    ''' </summary>
    Public Function PBatchCheckBill(ByVal UpDataSet As DataSet, ByVal iDALPara() As Integer, ByVal iType As Integer) As Integer Implements ITransBill.PBatchCheckBill
        Dim iRet As Integer = 1
        ' A negative result from PBuildString is returned as is, before the connection is opened.
        Dim iResult As Integer = PBuildString(iDALPara)
        If iResult < 0 Then Return iResult
        objConnection.Open()

        Try
            Dim iChkUseTmp As Integer
            ' TBillInfo is read once into memory so each row's bill type can be mapped to its
            ' storage table without another query.
            Dim DS As DataSet = PSelectWithConNoTrans("Select * from TBillInfo")
            Dim RowArr() As DataRow
            Dim Rowkey As DataRow
            For Each Rowkey In UpDataSet.Tables(0).Rows
                ' Deleted rows have no readable current values, so they are skipped entirely,
                ' notice included.
                If Rowkey.RowState <> DataRowState.Deleted Then
                    iBillType = Rowkey.Item("JBillType")
                    RowArr = DS.Tables(0).Select("JID =" & iBillType)
                    ' A bill type with no TBillInfo entry skips the update, but PUseInform still
                    ' runs for the row because that call sits outside this check.
                    If RowArr.Length > 0 Then
                        sVTableName = RowArr(0).Item("JBillTable")
                        If iType = 1000 Then
                            sCondition = " Where JID = " & Rowkey.Item("JID")
                            ' The stored bill is reloaded by JID so only its checker and use
                            ' fields change and every other column keeps the database value.
                            Dim DS1 As DataSet = PSelectDS(sVTableName, sCondition)

                            DS1.Tables(0).Rows(0).Item("JChkrID") = Rowkey.Item("JChkrID")
                            iChkUseTmp = DS1.Tables(0).Rows(0).Item("JUseID")
                            ' A negative JUseID whose remainder by 10 is -5 becomes a positive ID:
                            ' VB Mod keeps the dividend's sign and \ truncates toward zero, so
                            ' -125 gives Mod -5, then -125 \ 10 = -12 and Abs gives 12; -5 becomes
                            ' 0.
                            If iChkUseTmp < 0 Then
                                If (iChkUseTmp Mod 10 = -5) Then
                                    iChkUseTmp = Math.Abs(iChkUseTmp \ 10)
                                    DS1.Tables(0).Rows(0).Item("JUseID") = iChkUseTmp
                                End If
                            End If
                            PUpdateByBuildCommand(DS1)
                        ElseIf iType = 1001 Then
                            sCondition = " Where JID = " & Rowkey.Item("JID")
                            Dim DS1 As DataSet = PSelectDS(sVTableName, sCondition)
                            DS1.Tables(0).Rows(0).Item("JUseID") = Rowkey.Item("JUseID")
                            PUpdateByBuildCommand(DS1)
                        End If
                    End If
                    ' Sends the notice with operation 35040 for every non-deleted row, whether or
                    ' not its type was found in TBillInfo.
                    PUseInform(Rowkey, 35040)
                End If
            Next

        Catch ex As Exception
            ' The error code depends on the operation; an iType other than 1000 or 1001 returns
            ' whatever iDBID already held.
            If iType = 1000 Then
                iDBID = -25019
            ElseIf iType = 1001 Then
                iDBID = -60600
            End If
            iRet = iDBID
            PSqlExceptionHandle(ex.ToString)
        Finally
            ' The connection is closed in Finally whether the loop finished or failed.
            objConnection.Close()

        End Try
        Return iRet
    End Function
    ''' <summary>
    ''' 检查在单据表头选择的仓库里，在库存上是否有足够的替换之后的商品的库存，
    ''' </summary>
    ''' <param name="iStockID">单据表头选定的仓库</param>
    ''' <param name="iBillJID">单据JID</param>
    ''' <param name="MyGridDS">单据分录数据集</param>
    ''' <returns>返回0代表检查通过，反之没有通过 </returns>
    ''' <remarks></remarks>
    Private Function PChkProdCodeForReplaceBill(ByVal iStockID As Integer, ByVal iBillJID As Object, ByVal MyGridDS As DataSet) As Integer

        ' Returns 0 when every added row, and every modified row whose JProductCode changed, names
        ' a code with positive stock for its goods in iStockID; otherwise 1 with sErrProdCode set.
        ' Grids whose table is not VProductCodeReplaceGrid are not examined and pass.
        Dim iRet, iGoodsID As Integer
        Dim myRowArray() As DataRow
        Dim InDS As DataSet

        iRet = 0 ''检查通过

        ''检查分录
        If MyGridDS.Tables(0).TableName = "VProductCodeReplaceGrid" Then
            ' A new bill has a null JID; -1 is substituted so the query text stays numeric and
            ' matches no stored replacement rows.
            If IsDBNull(iBillJID) Then
                iBillJID = -1
            End If
            If iBillJID = 0 Then
                iBillJID = 0
            End If

            ''考虑数据存在冲突时返回出错的商品编号
            sErrProdCode = ""
            sVTableName = "TProductCodeReplaceGrid"
            ' The stored replacement rows for this bill are loaded so modified rows can be
            ' compared with their saved product codes.
            sCmdText = "Select * From TProductCodeReplaceGrid  Where JBillID = " & iBillJID

            ''替换后的串码表，存的是替换之后的商品。
            PSelect()
            ' PSelect leaves its result in the shared MyDataSet, which the stock query below
            ' reuses, so the stored rows are copied first.
            Dim oldDS As DataSet = MyDataSet.Copy()
            For Each MyRow1 As DataRow In MyGridDS.Tables(0).Rows

                Dim bChangProd As Boolean = False
                ' Added rows are always checked; modified rows only when their code differs from
                ' the stored row with the same JID; unchanged and deleted rows are never checked.
                Select Case MyRow1.RowState
                    Case DataRowState.Added
                        bChangProd = True
                    Case DataRowState.Modified
                        myRowArray = oldDS.Tables(0).Select("JID =" & MyRow1!JID)
                        If myRowArray.Length > 0 Then
                            If MyRow1!JProductCode <> myRowArray(0).Item("JProductCode") Then
                                bChangProd = True
                            End If
                        End If
                End Select
                If bChangProd Then
                    ''判断改动的商品数量
                    iGoodsID = MyRow1!JGoodsID
                    sVTableName = "VProductCodeStock"
                    ' Single quotes in the product code are doubled before it is placed inside the
                    ' quoted SQL literal.
                    sCmdText = "Select JProductCode From " & sVTableName & " Where JStockID = " & iStockID & " and JGoodsID = " & iGoodsID & " and JProductCodeQty > 0  and JProductCode='" & Replace(Convert.ToString(MyRow1!JProductCode), "'", "''") & "'"
                    PSelect()
                    InDS = MyDataSet.Copy()
                    myRowArray = InDS.Tables(0).Select()
                    ' The loop continues after a failure, so when several rows fail the result
                    ' stays 1 and sErrProdCode ends holding the last failing code.
                    If myRowArray.Length = 0 Then
                        iRet = 1
                        sErrProdCode = MyRow1!JProductCode
                    End If
                End If
            Next

        End If
        Return iRet
    End Function
    ''' <summary>
    ''' 这里的产品编码的检查，主要是考虑销售出库析追加的产品编号在现有的库存的产品编号里是有数量的， 不考虑库存冲突问题。
    ''' 2013.7。2经理要求，新添销售出库单的时候复制盘亏单的产品编号不受限制。
    ''' </summary>
    ''' <param name="iStockID"></param>
    ''' <param name="MyGridDS"></param>
    ''' <param name="UpDataSet"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function PChkProdCode(ByVal iStockID As Integer, ByVal MyGridDS As DataSet, ByRef UpDataSet As DataSet) As Integer
        ' For each non-deleted grid row, finds the unsaved product-code rows with the same goods
        ' and order ID and checks each code against the codes with positive stock for that goods
        ' in iStockID. Returns 0 when all pass, otherwise 60875, 60046 or 60047 at the first
        ' failure with sErrProdCode set; callers negate it.
        Dim iGoodsID As Integer
        Dim iRet As Integer = 0
        sErrProdCode = ""
        Dim InDS As DataSet
        Dim myRowArray() As DataRow
        For Each MyRow1 As DataRow In MyGridDS.Tables(0).Rows
            If MyRow1.RowState <> DataRowState.Deleted Then
                ' Only rows with a null JID are matched, so codes already stored with the bill are
                ' not rechecked.
                myRowArray = UpDataSet.Tables(0).Select("JGoodsID =" & MyRow1.Item("JGoodsID") & "and JOrderID =" & MyRow1.Item("JOrderID") & "and JID is Null")
                If myRowArray.Length > 0 Then
                    iGoodsID = MyRow1!JGoodsID
                    sVTableName = "VProductCodeStock"
                    ' Loads the codes of this goods with positive stock in the header's stock,
                    ' once per grid row, and keeps a copy because later PSelect calls overwrite
                    ' MyDataSet.
                    sCmdText = "Select JProductCode From " & sVTableName & " Where JStockID = " & iStockID & " And JGoodsID = " & iGoodsID & " And JProductCodeQty > 0"
                    PSelect()
                    InDS = MyDataSet.Copy()
                    '找出在现在库存中有的产品编号的数量， 如果为零就返回所在的行数；都有的话就通过条件。对于替换的商品就不考虑了。

                    For i As Integer = 0 To myRowArray.Length - 1
                        Dim ArrInByProd() As DataRow = InDS.Tables(0).Select("JProductCode ='" & myRowArray(i).Item("JProductCode") & "'")
                        Dim iCount As Integer = ArrInByProd.Length
                        ' The rules depend on the iBillType field, which the calling save method
                        ' sets from the header before calling.
                        Select Case iBillType
                            Case 1101, 1102, 1199, 1106, 1103, 1104, 1108
                                ' For these bill types a code that is already in stock is a
                                ' conflict, and the first such code returns 60875 at once.
                                If iCount > 0 Then
                                    iRet = 60875
                                    sErrProdCode = myRowArray(i).Item("JProductCode")
                                    Return iRet
                                Else
                                    ''针对后台是替换单的情况做处理
                                    If myRowArray(i).Item("JID") Is DBNull.Value And bRepProduct And iBillType <> 1103 Then
                                        MyDataSet = Nothing
                                        ' MyDataSet is set to Nothing before the query and the
                                        ' result copied, so the emptiness test below reads only
                                        ' this query's rows.
                                        sCmdText = " select JProductCode from TProductCode left outer join tStockIOBill on TProductCode.JBillID=tStockIOBill.JID " & _
                        " where JProductCode= '" & Replace(Convert.ToString(myRowArray(i).Item("JProductCode")), "'", "''") & "' " & _
                        "And JBillType in (1101, 1102, 1199, 1106, 1104, 1108) "
                                        PSelect()
                                        Dim oldDS As DataSet = MyDataSet.Copy()
                                        If Not oldDS Is Nothing AndAlso oldDS.Tables(0).Rows.Count > 0 Then
                                            iRet = 60875
                                            sErrProdCode = myRowArray(i).Item("JProductCode")
                                            Return iRet
                                        Else
                                            ''应该检查该产品编号是否曾经替换过，如果是的话，新加的单据就不能再使用这个旧的产品编号了，要防止出现两次的情况。
                                            MyDataSet = Nothing
                                            ' This second query looks for the code on the incoming
                                            ' side of any replacement record.
                                            sCmdText = " select JInProductCode from TProductCodeReplaceGrid " & _
                                                " where JInProductCode= '" & Replace(Convert.ToString(myRowArray(i).Item("JProductCode")), "'", "''") & "'"
                                            PSelect()
                                            oldDS = MyDataSet.Copy()
                                            If Not oldDS Is Nothing AndAlso oldDS.Tables(0).Rows.Count > 0 Then
                                                iRet = 60875
                                                sErrProdCode = myRowArray(i).Item("JProductCode")
                                                Return iRet
                                            End If
                                        End If
                                    End If
                                End If
                            ' All other bill types need the code to be in stock, then pass the
                            ' bRepProduct checks below.
                            Case Else
                                If iCount > 0 Then

                                Else
                                    ' With no positive-stock codes at all for the goods the result
                                    ' is 60047; when such codes exist but not this one it is
                                    ' 60046.
                                    If InDS.Tables(0).Rows.Count = 0 Then
                                        iRet = 60047
                                    Else
                                        ''取库存大于0 的时候所以没有找到商品编号
                                        iRet = 60046
                                    End If
                                    sErrProdCode = myRowArray(i).Item("JProductCode")
                                    Return iRet
                                End If
                                ' For unsaved rows with bRepProduct set, a stocked code is still
                                ' rejected with 60875 when it appears on TProductCode rows of bill
                                ' types outside the listed set, or as a JProductCode in
                                ' TProductCodeReplaceGrid.
                                If myRowArray(i).Item("JID") Is DBNull.Value And bRepProduct Then ''对于销售的单据中新添加的要检查，平账单，变价单，调拨单。
                                    MyDataSet = Nothing
                                    sCmdText = " select JProductCode from TProductCode left outer join tStockIOBill on TProductCode.JBillID=tStockIOBill.JID " & _
                                    " where JProductCode= '" & Replace(Convert.ToString(myRowArray(i).Item("JProductCode")), "'", "''") & "' " & _
                                    "And JBillType not in (1101, 1102, 1199, 1106, 1103,1203, 1104, 1108) "
                                    PSelect()
                                    Dim oldDS As DataSet = MyDataSet.Copy()
                                    If Not oldDS Is Nothing AndAlso oldDS.Tables(0).Rows.Count > 0 Then

                                        iRet = 60875
                                        sErrProdCode = myRowArray(i).Item("JProductCode")
                                        Return iRet
                                    Else
                                        ''应该检查该产品编号是否曾经替换过，如果是的话，新加的单据就不能再使用这个旧的产品编号了，要防止出现两次的情况。
                                        MyDataSet = Nothing
                                        sCmdText = " select JProductCode from TProductCodeReplaceGrid " & _
                                            " where JProductCode= '" & Replace(Convert.ToString(myRowArray(i).Item("JProductCode")), "'", "''") & "'"
                                        PSelect()
                                        oldDS = MyDataSet.Copy()
                                        If Not oldDS Is Nothing AndAlso oldDS.Tables(0).Rows.Count > 0 Then
                                            iRet = 60875
                                            sErrProdCode = myRowArray(i).Item("JProductCode")
                                            Return iRet
                                        End If
                                    End If
                                End If

                        End Select

                    Next

                End If
            End If

        Next
        ' Reached only when no row failed, so 0 is returned.
        Return iRet
    End Function
    ''' <summary>
    '''  更新检查串码表，将修改或新增的单号赋成表头的JID号
    ''' </summary>
    ''' <param name="UpDataSet3">数据集</param>
    ''' <remarks></remarks>
    Private Sub PUpdateProdCode(ByVal UpDataSet3 As DataSet)
        ' Stamps iVID into JBillID of every added or modified row, leaves deleted rows untouched,
        ' and writes the dataset. Callers run it after the header and grid writes, and iVID is
        ' taken as it stands at that moment.
        Dim iMyErr As Integer = 0
        For Each myCodeRow As DataRow In UpDataSet3.Tables(0).Rows
            If myCodeRow.RowState <> DataRowState.Unchanged Then
                If myCodeRow.RowState <> DataRowState.Deleted Then
                    myCodeRow.Item("JBillID") = iVID
                End If
            End If
        Next
        ' sCondition is shared across calls, so it is emptied before this write instead of
        ' carrying a condition left by an earlier query.
        sCondition = ""
        PUpdateByBuildCommand(UpDataSet3)
    End Sub
    ''' <summary>
    ''' 取得单据是入库单还是出库单
    ''' </summary>
    ''' <param name="UpDataSet1">主单据数据集</param>
    ''' <returns>True 入库单，False 出库单</returns>
    ''' <remarks></remarks>
    Private Function PChkStockIO(ByVal UpDataSet1 As DataSet) As Boolean
        ' Reads the first header row's JBillType and returns the bIO field after possibly updating
        ' it.
        Dim iMyBillType As Integer = UpDataSet1.Tables(0).Rows(0).Item("JBillType")
        If iMyBillType > 1100 And iMyBillType < 1200 Then bIO = True
        If iMyBillType > 1200 And iMyBillType < 1300 Then bIO = False
        Return bIO
    End Function
    Public Function PUpdateBill(ByVal UpDataSet1 As DataSet, ByVal UpDataSet2 As DataSet, ByVal bCodeModify As Boolean, ByRef iBillNum As Integer, ByVal iDALPara() As Integer, Optional ByVal iOperationID As Integer = 0) As Integer Implements SystemShare.ITransBill.PUpdateBill ''PUpdateBill将UpDataSet3对应的VID赋值给表头，除非是红冲才有明细数据集
        ' A parameter array rejected by PCheckArray returns -25228 before anything else is done.
        If Not oTransXml.PCheckArray(iDALPara) Then
            iVID = -25228
            Return iVID
        End If
        ' A negative PBuildString result is stored in iVID and returned, so callers read the same
        ' code from either.
        Dim iResult As Integer = PBuildString(iDALPara)
        If iResult < 0 Then
            iVID = iResult
            Return iVID
        End If
        ' iBillNum is ByRef, so it is reset to avoid handing back the caller's earlier value.
        iBillNum = 0
        iBillType = UpDataSet1.Tables(0).Rows(0)("JBillType")
        ' A null header JID marks a new bill; the add path returns the new sequence number, or 0
        ' when the code was edited, the modify path returns 0 on success, and both return a
        ' negative code on failure.
        If UpDataSet1.Tables(0).Rows(0)("JID") Is DBNull.Value Then ''新增单据
            bAddBill = True
            iBillNum = PUpdateAddBill(UpDataSet1, UpDataSet2, Nothing, Nothing, bCodeModify, iDALPara(0))
        Else
            bAddBill = False
            iBillNum = PUpdateModifyBill(UpDataSet1, UpDataSet2, Nothing, Nothing, iDALPara(0), iOperationID)
        End If
        ' Only a negative result overwrites iVID; on success the method returns iVID as left by
        ' the writes, while iBillNum carries the sequence number.
        If iBillNum < 0 Then
            iVID = iBillNum
        End If
        Return iVID
    End Function
    ''' <summary>
    ''' 用于修改辅助表的内容
    ''' </summary>
    ''' <param name="UpDataSet1">表头数据集</param>
    ''' <param name="UpDataSet2">表体数据集</param>
    ''' <param name="UpDataSet3">辅助表数据集</param>
    ''' <param name="bCodeModify">编号是否修改时更新，True是，False不是</param>
    ''' <param name="iBillNum">修改或更新后的返回编号，小于0为错误号</param>
    ''' <param name="iDALPara">数据库操作控制</param>
    ''' <returns>大于0为操作成功正常返回的连接编号 小于0为操作失败返回的错误编号</returns>
    ''' <remarks></remarks>
    Public Function PUpdateBillWithAux(ByVal UpDataSet1 As DataSet, ByVal UpDataSet2 As DataSet, ByVal UpDataSet3 As DataSet, ByVal bCodeModify As Boolean, ByRef iBillNum As Integer, ByVal iDALPara() As Integer) As Integer Implements SystemShare.ITransBill.PUpdateBillWithAux
        ' Same contract as PUpdateBill with an auxiliary dataset. When UpDataSet3 is Nothing the
        ' call is delegated to PUpdateBill; otherwise the add or modify path receives it. The
        ' modify path gets operation 0 here, so it sends no use notice.
        Dim bHasAux As Boolean
        If Not oTransXml.PCheckArray(iDALPara) Then
            iVID = -25228
            Return iVID
        End If
        Dim iResult As Integer = PBuildString(iDALPara)
        If iResult < 0 Then
            iVID = iResult
            Return iVID
        End If
        iBillNum = 0
        iBillType = UpDataSet1.Tables(0).Rows(0)("JBillType")
        If UpDataSet3 IsNot Nothing Then
            bHasAux = True
        Else
            bHasAux = False
        End If
        If bHasAux Then
            If UpDataSet1.Tables(0).Rows(0)("JID") Is DBNull.Value Then ''新增单据
                iBillNum = PUpdateAddBill(UpDataSet1, UpDataSet2, UpDataSet3, Nothing, bCodeModify, iDALPara(0))
            Else
                iBillNum = PUpdateModifyBill(UpDataSet1, UpDataSet2, UpDataSet3, Nothing, iDALPara(0), 0)
            End If
        Else
            ' The return value is ignored because PUpdateBill sets iVID and fills iBillNum by
            ' reference, and the lines below read those.
            PUpdateBill(UpDataSet1, UpDataSet2, bCodeModify, iBillNum, iDALPara, 0)
        End If

        If iBillNum < 0 Then
            iVID = iBillNum
        End If
        Return iVID
    End Function
    Public Function PUpdateBillWithDS4(ByVal UpDataSet1 As DataSet, ByVal UpDataSet2 As DataSet, ByVal UpDataSet3 As DataSet, ByVal UpDataSet4 As DataSet, ByVal bCodeModify As Boolean, ByRef iBillNum As Integer, ByRef sMyErrCode As String, ByVal iDALPara() As Integer, Optional ByVal iOperationID As Integer = 0) As Integer Implements SystemShare.ITransBill.PUpdateBillWithDS4
        ' Runs two optional checks, then saves up to four datasets. bHasAux is True when either
        ' UpDataSet3 or UpDataSet4 is given, bChkProd only when UpDataSet3 is; with neither, the
        ' save is delegated to PUpdateBill.
        Dim bHasAux, bChkProd As Boolean
        If Not oTransXml.PCheckArray(iDALPara) Then
            iVID = -25228
            Return iVID
        End If
        Dim iResult As Integer = PBuildString(iDALPara)
        If iResult < 0 Then
            iVID = iResult
            Return iVID
        End If
        iBillNum = 0
        iBillType = UpDataSet1.Tables(0).Rows(0)("JBillType")
        If UpDataSet3 Is Nothing And UpDataSet4 Is Nothing Then
            bHasAux = False
        Else
            bHasAux = True
        End If
        If UpDataSet3 IsNot Nothing Then
            bChkProd = True
        Else
            bChkProd = False
        End If

        ''检查串码表。
        ''检查销售时是否商品在库，检查替换的商品是否符合替换条件
        If bOutPCodeWithoutChk = 0 And (iVerID = 30 Or iVerID = 90) Then
            ''检查是否复制盘亏，主要是考虑对于替换过的商品不作库存替换商品之外的检查
            If UpDataSet1.Tables(0).Columns.Contains("JStockID") Then
                ' The replacement check runs only when bOutPCodeWithoutChk is 0, iVerID is 30 or
                ' 90 and the header has a JStockID column; the header JID, possibly null, is
                ' passed so a new bill compares against no stored rows. A failure returns -25107.
                If PChkProdCodeForReplaceBill(UpDataSet1.Tables(0).Rows(0).Item("JStockID"), UpDataSet1.Tables(0).Rows(0).Item("JID"), UpDataSet2) > 0 Then
                    iDBID = -25107
                    sMyErrCode = sErrProdCode
                    iVID = iDBID
                    Return iVID
                End If
            End If
        End If
        ' The stock check needs the same flags and also that UpDataSet3's table is named
        ' TProductCode; its positive result is negated, so 60875 returns -60875 with the code in
        ' sMyErrCode.
        If bChkProd And bOutPCodeWithoutChk = 0 And (iVerID = 30 Or iVerID = 90) Then
            If UpDataSet3.Tables(0).TableName = "TProductCode" Then
                If UpDataSet1.Tables(0).Columns.Contains("JStockID") Then
                    iDBID = PChkProdCode(UpDataSet1.Tables(0).Rows(0).Item("JStockID"), UpDataSet2, UpDataSet3)
                    If iDBID > 0 Then
                        sMyErrCode = sErrProdCode
                        iVID = -iDBID
                        Return iVID
                    End If
                End If
            End If
        End If
        ' Both checks have passed by this point; the add or modify path then writes all four
        ' datasets in one transaction.
        If bHasAux Then
            If UpDataSet1.Tables(0).Rows(0)("JID") Is DBNull.Value Then ''新增单据
                iBillNum = PUpdateAddBill(UpDataSet1, UpDataSet2, UpDataSet3, UpDataSet4, bCodeModify, iDALPara(0))
            Else
                iBillNum = PUpdateModifyBill(UpDataSet1, UpDataSet2, UpDataSet3, UpDataSet4, iDALPara(0), iOperationID)
            End If
        Else
            PUpdateBill(UpDataSet1, UpDataSet2, bCodeModify, iBillNum, iDALPara, iOperationID)
        End If
        If iBillNum < 0 Then
            iVID = iBillNum
        End If
        Return iVID
    End Function
    Public Function PUpdateBillWithCode(ByVal UpDataSet1 As DataSet, ByVal UpDataSet2 As DataSet, ByVal UpDataSet3 As DataSet, ByVal bCodeModify As Boolean, ByRef iBillNum As Integer, ByRef sMyErrCode As String, ByVal iDALPara() As Integer, Optional ByVal iOperationID As Integer = 0) As Integer Implements SystemShare.ITransBill.PUpdateBillWithCode
        ' Like PUpdateBillWithDS4 without the fourth dataset and the replacement check; here the
        ' stock check depends only on bOutPCodeWithoutChk, not on iVerID or the table name, so the
        ' header must carry JStockID whenever UpDataSet3 is given.
        Dim bChkProd As Boolean
        If Not oTransXml.PCheckArray(iDALPara) Then
            iVID = -25228
            Return iVID
        End If
        Dim iResult As Integer = PBuildString(iDALPara)
        If iResult < 0 Then
            iVID = iResult
            Return iVID
        End If
        iBillNum = 0
        iBillType = UpDataSet1.Tables(0).Rows(0)("JBillType")
        If UpDataSet3 IsNot Nothing Then
            bChkProd = True
        Else
            bChkProd = False
        End If
        ' A positive result from PChkProdCode is negated before being returned.
        If bChkProd And bOutPCodeWithoutChk = 0 Then
            iDBID = PChkProdCode(UpDataSet1.Tables(0).Rows(0).Item("JStockID"), UpDataSet2, UpDataSet3)
            If iDBID > 0 Then
                sMyErrCode = sErrProdCode
                iVID = -iDBID
                Return iVID
            End If
        End If
        If bChkProd Then
            If UpDataSet1.Tables(0).Rows(0)("JID") Is DBNull.Value Then ''新增单据
                iBillNum = PUpdateAddBill(UpDataSet1, UpDataSet2, UpDataSet3, Nothing, bCodeModify, iDALPara(0))
            Else
                iBillNum = PUpdateModifyBill(UpDataSet1, UpDataSet2, UpDataSet3, Nothing, iDALPara(0), iOperationID)
            End If
        Else
            PUpdateBill(UpDataSet1, UpDataSet2, bCodeModify, iBillNum, iDALPara, iOperationID)
        End If
        If iBillNum < 0 Then
            iVID = iBillNum
        End If
        Return iVID
    End Function
    ''' <summary>
    ''' 修改已经新增的单据，避免将已新增的单据当新增进行，导致单号加一次。
    ''' </summary>
    ''' <param name="UpDataSet1"></param>
    ''' <param name="UpDataSet2"></param>
    ''' <param name="UpDataSet3"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function PUpdateModifyBill(ByVal UpDataSet1 As DataSet, ByVal UpDataSet2 As DataSet, ByVal UpDataSet3 As DataSet, ByVal UpDataSet4 As DataSet, ByVal iAccSetID As Integer, Optional ByVal iOperationID As Integer = 0) As Integer

        ' Writes an existing bill in one transaction: header, grid, auxiliary dataset by table
        ' name or iVerID, fourth dataset, member card departments, then a use notice when the
        ' header table name ends in Bill and iOperationID is nonzero. Returns 0 on success or
        ' -25021 after rollback.
        Dim iMyErr As Integer = 0
        ''更新表头表体
        objConnection.Open()
        ' The transaction is held in the shared objTrans field and committed only after every
        ' write below has succeeded.
        objTrans = objConnection.BeginTransaction()

        Try
            ''表头表体
            PUpdateByBuildCommand(UpDataSet1)
            ' The grid is written after the header, inside the same transaction.
            PUpdateByBuildCommand(UpDataSet2)
            If UpDataSet3 IsNot Nothing Then
                ' An empty auxiliary dataset is skipped rather than written.
                If UpDataSet3.Tables(0).Rows.Count > 0 Then
                    Dim sMyTN As String = UpDataSet3.Tables(0).TableName
                    Select Case sMyTN
                        ' These grids are written as they are. This list lacks
                        ' TReturnContractJoinGrid and TSaveCard, which PUpdateAddBill writes
                        ' directly; here those tables fall to the iVerID branch.
                        Case "VPayCollectGoodsGrid", "VReturnContractGrid", "VReturnContractJoinGrid", "VReturnContractBrandGrid"
                            PUpdateByBuildCommand(UpDataSet3)
                        Case Else '检查该单据是否有串码
                            ' Int(iVerID / 10) takes the tens digit: 30 gives 3, 95 gives 9, 60
                            ' gives 6. Versions 3 and 9 treat the dataset as product codes stamped
                            ' with iVID, 6 writes it plainly, and any other version leaves it
                            ' unwritten.
                            Select Case Int(iVerID / 10)
                                Case 3, 9
                                    PUpdateProdCode(UpDataSet3)
                                Case 6
                                    PUpdateByBuildCommand(UpDataSet3)
                            End Select

                    End Select
                End If
            End If
            ' PUpdateDS4 writes the fourth dataset only when it is given and has rows.
            PUpdateDS4(UpDataSet4)
            Dim sVTN As String = UpDataSet1.Tables(0).TableName

            ' Member card issue bills move their cards to the department
            ' PUpdateTMemberCardUseDeptID picks for operation 1.
            If sVTN = "TMemberCardIssueBill" Then PUpdateTMemberCardUseDeptID(1, UpDataSet1.Tables(0).Rows(0), UpDataSet2.Tables(0))
            If Right(UpDataSet1.Tables(0).TableName, 4) = "Bill" And iOperationID <> 0 Then
                PUseInform(UpDataSet1.Tables(0).Rows(0), iOperationID)
            End If
            objTrans.Commit()

        Catch ex As Exception
            ' Rollback undoes every write above, so a failed save leaves the stored bill
            ' unchanged.
            objTrans.Rollback()
            iDBID = -25021
            iMyErr = iDBID
            PSqlExceptionHandle(ex.ToString)
        Finally
            '''连接关闭
            objConnection.Close()
        End Try
        Return iMyErr
    End Function
    ''' <summary>
    ''' 新添加一张单据，检查后台数据库新增单据编号，更新时必须向前台返回后台新生成的单据编号
    ''' </summary>
    ''' <param name="UpDataSet1"></param>
    ''' <param name="UpDataSet2"></param>
    ''' <param name="UpDataSet3"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function PUpdateAddBill(ByVal UpDataSet1 As DataSet, ByVal UpDataSet2 As DataSet, ByVal UpDataSet3 As DataSet, ByVal UpDataSet4 As DataSet, ByVal bCodeModify As Boolean, ByVal iAccSetID As Integer) As Integer

        ''先检查单号字段
        Dim iBillNum, iMyBillNum, iDeptID, iMyBillType, iYear, iMonth As Integer
        ' Saves a new bill under a fresh sequence number in one transaction. The code's last six
        ' characters hold the sequence; unless bCodeModify is set, a tail that is not the next
        ' number is replaced. Returns the number used, 0 when bCodeModify leaves the counter
        ' alone, or -25021.
        Dim sCurBilliNum, sCurBilliCode As String
        Dim oCurDS As DataSet
        sCurBilliCode = UpDataSet1.Tables(0).Rows(0)("JBillCode")
        ' The first ten characters are kept as the prefix. With a two-character TBillInfo JCode,
        ' PGetBillCode builds codes such as AB0012405-000000, whose first ten characters end with
        ' the dash.
        sCurBilliNum = Left(sCurBilliCode, 10)
        ' The month is read from characters 8 and 9 of the code, which in that layout is the month
        ' part, 05 in AB0012405-000000.
        iMonth = CInt(Mid(sCurBilliCode, 8, 2))
        sCurBilliCode = Right(sCurBilliCode, 6) ''将字符串截成后六位
        iDeptID = UpDataSet1.Tables(0).Rows(0)("JDeptID")
        iMyBillType = UpDataSet1.Tables(0).Rows(0)("JBillType")
        ' The year comes from JBillDate, while the month comes from the code.
        iYear = CDate(UpDataSet1.Tables(0).Rows(0)("JBillDate")).Year

        sVTableName = "TBillNumber" '只锁一条记录

        ' The counter row is keyed by department, bill type, month and year, so each combination
        ' numbers its bills separately.
        sCondition = " Where JDeptID = " & iDeptID & " and JBillInfoID = " & iMyBillType & _
                    " and JMonthNO = " & iMonth & " and JYear = " & iYear
        ' Claims the process-wide flag before the counter is read, so two saves cannot read the
        ' same JBillLastNO; the Finally below releases it on every path out of the Try.
        PEnterBillNum()
        Try
            oCurDS = PSelectIntoDataset(sVTableName, sCondition)
            ' With no counter row the last number is taken as 0, so the first bill gets sequence
            ' 1.
            If oCurDS.Tables(0).Rows.Count > 0 Then    ''部门，单据类型，年，月，加起来一个单号
                iBillNum = oCurDS.Tables(0).Rows(0)("JBillLastNO")
            Else
                iBillNum = 0
            End If
            iMyBillNum = iBillNum + 1
            objConnection.Open()
            objTrans = objConnection.BeginTransaction()
            ' The client's tail is kept when it equals the next number or bCodeModify is set: with
            ' JBillLastNO 6 and tail 000007 the bill is saved as sent and the counter dataset is
            ' written.
            If sCurBilliCode = oSystemLogic.ToLenStr(iBillNum + 1, 6, "0"c) Or bCodeModify Then
                PUpdateByBuildCommand(UpDataSet1)
                PUpdateByBuildCommand(UpDataSet2)
                ' With bCodeModify the counter dataset is not written and 0 is returned, so a
                ' manually numbered bill leaves the sequence alone.
                If Not bCodeModify Then
                    PUpdateByBuildCommand(oCurDS)
                Else
                    iMyBillNum = 0 ''单号已作改动则不更新单号
                End If
            Else
                ' Otherwise the tail is rewritten: if the client sent 000007 but JBillLastNO is
                ' already 7, the code becomes the prefix followed by 000008.
                UpDataSet1.Tables(0).Rows(0)("JBillCode") = sCurBilliNum & oSystemLogic.ToLenStr(iBillNum + 1, 6, "0"c)
                PUpdateByBuildCommand(UpDataSet1)
                PUpdateByBuildCommand(UpDataSet2)
                PUpdateByBuildCommand(oCurDS)
            End If

            ' Auxiliary data is dispatched as in PUpdateModifyBill, except that
            ' TReturnContractJoinGrid and TSaveCard are also written directly.
            If Not UpDataSet3 Is Nothing Then
                If UpDataSet3.Tables(0).Rows.Count > 0 Then
                    Dim sMyTN As String = UpDataSet3.Tables(0).TableName
                    Select Case sMyTN
                        Case "VPayCollectGoodsGrid", "VReturnContractGrid", "TReturnContractJoinGrid", "VReturnContractJoinGrid", "TSaveCard", "VReturnContractBrandGrid"
                            PUpdateByBuildCommand(UpDataSet3)
                        Case Else '检查该单据是否有串码
                            Select Case Int(iVerID / 10)
                                Case 3, 9
                                    PUpdateProdCode(UpDataSet3)
                                Case 6
                                    PUpdateByBuildCommand(UpDataSet3)
                            End Select
                    End Select
                End If
            End If

            PUpdateDS4(UpDataSet4)
            ' The add path sends the use notice with EnumBillOP.ADD on every save.
            PUseInform(UpDataSet1.Tables(0).Rows(0), EnumBillOP.ADD)
            Dim sVTN As String = UpDataSet1.Tables(0).TableName

            If sVTN = "TMemberCardIssueBill" Then PUpdateTMemberCardUseDeptID(1, UpDataSet1.Tables(0).Rows(0), UpDataSet2.Tables(0))

            objTrans.Commit()
        Catch ex As Exception
            ' Any failure rolls back header, grid, counter and auxiliary writes together and
            ' returns -25021.
            PRollbackTrans()
            iDBID = -25021
            iMyBillNum = iDBID
            PSqlExceptionHandle(ex.ToString)
        Finally
            objConnection.Close()
            ' Clears the allocation flag even when the save failed, so callers waiting in
            ' PEnterBillNum can go on.
            bBillNumInUse = False
        End Try
        Return iMyBillNum

    End Function
    ''' <summary>
    ''' Waits until the allocation flag is free and claims it. The lock covers only the check and
    ''' set; between attempts the thread sleeps 100 ms without holding it. There is no timeout, so
    ''' the wait lasts until the holder clears the flag.
    ''' </summary>
    Private Shared Sub PEnterBillNum()
        Do
            SyncLock oBillNumLock
                If Not bBillNumInUse Then
                    bBillNumInUse = True
                    Return
                End If
            End SyncLock
            Threading.Thread.Sleep(100)
        Loop
    End Sub
    ''' <summary>
    ''' Writes the fourth dataset only when it is given and has at least one row; Nothing or an
    ''' empty table is skipped.
    ''' </summary>
    Private Sub PUpdateDS4(ByVal myDS4 As DataSet)
        If Not myDS4 Is Nothing Then
            If myDS4.Tables(0).Rows.Count > 0 Then
                PUpdateByBuildCommand(myDS4)
            End If
        End If
    End Sub
    ''' <summary>
    ''' 自动新增单据，修改单号表，更新单据记录，更新自动生单源单
    ''' </summary>
    ''' <param name="UpDataSet1"></param>
    ''' <param name="UpDataSet2"></param>
    ''' <returns></returns>
    ''' <remarks>必须在事务开始之后调用</remarks>
    Private Function PAutoUpdateAddBill(ByVal UpDataSet1 As DataSet, ByVal UpDataSet2 As DataSet, ByVal UpDataSet3 As DataSet, Optional ByVal iOperationID As Integer = EnumBillOP.ADD) As Integer
        ''先检查单号字段
        Dim iBillNum, iMyBillNum, iDeptID, iMyBillType, iYear, iMonth As Integer
        ' Saves a generated bill under the next sequence number. It opens no connection or
        ' transaction, so the caller must have begun one, and exceptions are rethrown so the
        ' caller rolls back the whole batch. Unlike PUpdateAddBill, the month comes from
        ' JBillDate, the tail is always replaced, and the counter row must exist.
        Dim sCurBilliNum, sCurBilliCode As String
        Dim oCurDS As DataSet

        sCurBilliCode = UpDataSet1.Tables(0).Rows(0)("JBillCode")
        sCurBilliNum = Left(sCurBilliCode, 10)
        sCurBilliCode = Right(sCurBilliCode, 6) ''将字符串截成后六位
        iDeptID = UpDataSet1.Tables(0).Rows(0)("JDeptID")
        iMyBillType = UpDataSet1.Tables(0).Rows(0)("JBillType")
        iYear = CDate(UpDataSet1.Tables(0).Rows(0)("JBillDate")).Year
        ' Year and month both come from JBillDate, independent of the date parts written into the
        ' code prefix.
        iMonth = CDate(UpDataSet1.Tables(0).Rows(0)("JBillDate")).Month
        sVTableName = "TBillNumber" '只锁一条记录

        sCondition = " Where JDeptID = " & iDeptID & " and JBillInfoID = " & iMyBillType & _
                    " and JMonthNO = " & iMonth & " and JYear = " & iYear
        ' Claims the allocation flag before reading the counter; Finally releases it.
        PEnterBillNum()
        Try
            oCurDS = PSelectDS(sVTableName, sCondition)
            ' Rows(0) is read without a count check, so a missing counter row raises an exception
            ' that reaches the caller's rollback.
            iBillNum = oCurDS.Tables(0).Rows(0)("JBillLastNO")
            iMyBillNum = iBillNum + 1
            '自动更新单号字段
            UpDataSet1.Tables(0).Rows(0)("JBillCode") = sCurBilliNum & oSystemLogic.ToLenStr(iBillNum + 1, 6, "0"c)

            ' iUpdateType is a shared field; 0 matches none of the cases PPassDataSet handles.
            iUpdateType = 0
            PUpdateByBuildCommand(UpDataSet1)
            PUpdateByBuildCommand(UpDataSet2)
            PUpdateByBuildCommand(oCurDS)

            If Not UpDataSet3 Is Nothing Then
                ' The auxiliary dataset is dispatched by iVerID alone; a dataset with no tables or
                ' no rows is skipped.
                If UpDataSet3.Tables.Count > 0 AndAlso UpDataSet3.Tables(0).Rows.Count > 0 Then
                    Select Case Int(iVerID / 10)
                        Case 3, 9
                            PUpdateProdCode(UpDataSet3)
                        Case 6
                            PUpdateByBuildCommand(UpDataSet3)
                    End Select
                End If
            End If

            PUseInform(UpDataSet1.Tables(0).Rows(0), iOperationID)

        Catch ex As Exception
            ' The exception is passed on so the caller's catch rolls back its transaction.
            Throw ex
        Finally
            bBillNumInUse = False
        End Try
        Return iMyBillNum

    End Function
    ''' <summary>
    ''' 自动生单
    ''' </summary>
    ''' <param name="iInputrID">操作用户</param>
    ''' <param name="iDALPara">控制参数</param>
    ''' <param name="sBillDate">单据日期</param>
    ''' <param name="oGridDS">明细数据集</param>
    ''' <returns></returns>
    ''' <remarks>按部门分组，然后每个部门循环自动生单</remarks>
    Public Function PToPurchOrderBill(ByVal iInputrID As Integer, ByVal sBillDate As String, ByVal oGridDS As DataSet, ByVal iSupclientID As Integer, ByVal iDALPara() As Integer) As Integer Implements ITransBill.PToPurchOrderBill
        ' Groups the given rows by JSecondDeptID and saves one bill of type 1301 per department,
        ' merging rows of the same goods and, when SystemPara.iVerID is 60, aux rows of the same
        ' goods and attributes. All bills share one transaction; returns 0 on success or -25025
        ' after rollback.
        Dim i As Integer
        Dim iReturn As Integer = 0
        Dim RowNewRefGrid, RowNewGrid As DataRow
        Dim arrGridMain() As DataRow
        Dim RowNewMain As DataRow
        Dim GridDS As DataSet
        Dim oRefGridDS As New DataSet
        Dim iResult As Integer = PBuildString(iDALPara)
        Dim sGroupMain As String
        Dim MyTempDS, GridMainDS, GridRefDS As DataSet
        Dim MyRows(), arrGridAux() As DataRow
        If iResult < 0 Then Return iResult
        objConnection.Open()
        objTrans = objConnection.BeginTransaction()
        Try
            ' GridDS refers to the caller's dataset, so the caller's table is emptied and refilled
            ' by the loop below and ends empty.
            GridDS = oGridDS
            ' The copy keeps every row still to be grouped, since GridDS is cleared on each pass.
            oRefGridDS = GridDS.Copy
            If GridDS.Tables(0).Rows.Count > 0 Then
                '生成数据表结构
                MyTempDS = PSelectWithTrans("SELECT TOP 0 * FROM TOrderBill")
                MyTempDS.Tables(0).TableName = "TOrderBill"
                ' One header row is created and reused for every department; PClearRows resets it
                ' between bills.
                RowNewMain = oSystemLogic.PInsertRows(MyTempDS)
                oSystemLogic.PClearRows(RowNewMain, 0)
                GridMainDS = PSelectWithTrans(" SELECT TOP 0 * FROM VOrderGrid")
                GridMainDS.Tables(0).TableName = "VOrderGrid"
                GridRefDS = PSelectWithTrans(" SELECT TOP 0 * FROM VOrderGridAux")
                GridRefDS.Tables(0).TableName = "VOrderGridAux"
                ''按部门分组生单
                Do
                    ' Each pass takes its department from the first remaining row.
                    sGroupMain = " JSecondDeptID =" & GridDS.Tables(0).Rows(0)("JSecondDeptID")
                    arrGridMain = GridDS.Tables(0).Select(sGroupMain)
                    RowNewMain("JInputrID") = iInputrID
                    RowNewMain("JBillDate") = sBillDate
                    RowNewMain("JBillCode") = PGetBillCode(1301, arrGridMain(0)!JSecondDeptID, Now.Year, Now.Month)
                    RowNewMain("JBillAmt") = 0
                    RowNewMain("JDeptID") = arrGridMain(0)!JSecondDeptID ''取得所属部门
                    RowNewMain("JBillType") = 1301
                    '''每个部门只取一个仓库，取仓库ID最小的一个
                    RowNewMain("JStockID") = PSelectWithTrans("Select Min(JID) as JID from TStock Where JDeptID =" & arrGridMain(0)!JSecondDeptID).Tables(0).Rows(0).Item("JID")
                    RowNewMain("JSupClientID") = iSupclientID

                    For i = 0 To arrGridMain.Length - 1
                        ''同一商品合并数量
                        MyRows = GridMainDS.Tables(0).Select("JGoodsID =" & arrGridMain(i)!JGoodsID)
                        If MyRows.Length = 0 Then
                            RowNewGrid = oSystemLogic.PInsertRows(GridMainDS)
                            oSystemLogic.PClearRows(RowNewGrid, 0)
                            RowNewGrid("JGoodsID") = arrGridMain(i)!JGoodsID
                            RowNewGrid("JGridQty") = arrGridMain(i)!JGridQty
                            RowNewGrid("JChkrQty") = arrGridMain(i)!JGridQty
                            ' The amount on the next line uses the JGridPrice present on the row
                            ' after this price lookup.
                            PGetInOutPriceByBill(RowNewMain, RowNewGrid, RowNewGrid("JGoodsID"), True, 0D, False)
                            RowNewGrid("JGridAmt") = Format(RowNewGrid("JGridQty") * RowNewGrid("JGridPrice"), sPriceBit)
                            RowNewGrid("JUseID") = 0
                            RowNewGrid("JUseBillType") = 0
                            RowNewGrid("JReceivingInform") = ""
                        Else
                            ' Merging adds to both ordered and checked quantity, then recomputes
                            ' the amount from the summed quantity.
                            MyRows(0)("JGridQty") = MyRows(0)("JGridQty") + arrGridMain(i)!JGridQty
                            MyRows(0)("JChkrQty") = MyRows(0)("JChkrQty") + arrGridMain(i)!JGridQty
                            MyRows(0)("JGridAmt") = Format(MyRows(0)("JGridQty") * MyRows(0)("JGridPrice"), sPriceBit)
                        End If
                        If SystemPara.iVerID = 60 Then
                            ''辅助表按商品及辅助属性合并数量
                            arrGridAux = GridRefDS.Tables(0).Select("JGoodsID =" & arrGridMain(i)!JGoodsID & " and JAuxAttID1 =" & arrGridMain(i)!JAuxAttID1 & " and JAuxAttID2 =" & arrGridMain(i)!JAuxAttID2)
                            If arrGridAux.Length = 0 Then
                                RowNewRefGrid = oSystemLogic.PInsertRows(GridRefDS)
                                oSystemLogic.PClearRows(RowNewRefGrid, 0)
                                RowNewRefGrid("JGoodsID") = arrGridMain(i)!JGoodsID
                                RowNewRefGrid("JAuxAttID1") = arrGridMain(i)!JAuxAttID1
                                RowNewRefGrid("JAuxAttID2") = arrGridMain(i)!JAuxAttID2
                                RowNewRefGrid("JAuxQty") = arrGridMain(i)!JGridQty
                                RowNewRefGrid("JAuxChkrQty") = arrGridMain(i)!JGridQty
                            Else
                                arrGridAux(0)("JAuxQty") = arrGridAux(0)("JAuxQty") + arrGridMain(i)!JGridQty
                                arrGridAux(0)("JAuxChkrQty") = arrGridAux(0)("JAuxChkrQty") + arrGridMain(i)!JGridQty
                            End If
                        End If
                    Next
                    ' The header total is the sum of JGridAmt over the grid's default view;
                    ' MyTempDS's first row is RowNewMain.
                    MyTempDS.Tables(0).Rows(0)("JBillAmt") = oSystemLogic.PSum(GridMainDS.Tables(0).DefaultView, "JGridAmt")
                    ' The returned sequence number is not used; a failure raises an exception that
                    ' rolls back every bill in the batch.
                    PAutoUpdateAddBill(MyTempDS, GridMainDS, GridRefDS, EnumBillOP.ADD)
                    '''清除主分录辅助表，继续循环生单
                    oSystemLogic.PClearRows(RowNewMain, 0)
                    GridMainDS.Tables(0).Clear() ''清空分表，
                    GridRefDS.Tables(0).Clear() ''清空辅助分表
                    GridDS.Tables(0).Clear()
                    ' Rebuilds the working table from the copy without the department just saved:
                    ' with departments 3, 3 and 7, the first pass saves 3, the second saves 7,
                    ' then the table is empty and the loop ends.
                    GridDS.Merge(oRefGridDS.Tables(0).Select(" JSecondDeptID <>" & oRefGridDS.Tables(0).Rows(0).Item("JSecondDeptID")))
                    oRefGridDS.Clear()
                    oRefGridDS = GridDS.Copy()
                Loop While GridDS.Tables(0).Rows.Count > 0
            End If
            objTrans.Commit()
        Catch ex As Exception
            objTrans.Rollback()
            iDBID = -25025
            iReturn = iDBID
            PSqlExceptionHandle(ex.ToString)
        Finally
            objConnection.Close()
        End Try
        Return iReturn

    End Function
    ''' <summary>
    ''' 自动生单
    ''' </summary>
    ''' <param name="iInputrID">操作用户</param>
    ''' <param name="iDALPara">控制参数</param>
    '''<param name="sCon">查询条件</param>
    ''' <returns></returns>
    ''' <remarks>按供应商、供应类型、部门分组，循环自动生单</remarks>
    Public Function PToPurchOrderBill(ByVal iInputrID As Integer, ByVal sCon As String, ByVal iBuildType As Integer, ByVal iDALPara() As Integer) As Integer Implements SystemShare.ITransBill.PToPurchOrderBill
        ' Builds bills of type 1301 grouped by supplier, supply type and department. iBuildType 1
        ' reads the source rows whose JBillID is in sCon; 2 reads suppliers scheduled for today's
        ' weekday and sums their open quantities. Returns the number of bills saved, -25239 when
        ' no supplier is scheduled, or -25025 after rollback.
        Dim i As Integer
        Dim iReturn As Integer = 0
        Dim RowNewGrid As DataRow
        Dim arrGridMain() As DataRow
        Dim RowNewMain As DataRow
        Dim oGridDS As DataSet = Nothing
        Dim oGridDS2 As New DataSet
        Dim strParent As String = ""
        Dim iResult As Integer = PBuildString(iDALPara)
        Dim GridDS As DataSet
        Dim GridMainDS As DataSet
        If iResult < 0 Then Return iResult
        objConnection.Open()
        objTrans = objConnection.BeginTransaction()
        Try
            ' An iBuildType other than 1 or 2 leaves oGridDS as Nothing, so the Copy below throws
            ' and the call returns -25025.
            If iBuildType = 1 Then
                oGridDS = PSelectDS("VBuildPurchOrderGridBrow", " Where JBillID in " & sCon)
            ElseIf iBuildType = 2 Then
                oGridDS = PSelectWithTrans("select JSupClientID from TPurcherPeriod where JWeekDayID =" & Now.DayOfWeek)
                If oGridDS.Tables(0).Rows.Count = 0 Then
                    iReturn = -25239
                    ' Exit Try leaves before Commit; nothing has been written yet, and Finally
                    ' still closes the connection.
                    Exit Try '没有设置继续采购周期
                End If
                oGridDS = PSelectWithTrans("Select JSecondDeptID,JSupClientID,JSupplyType,JGoodsID,JBalanceQty=sum(JBalanceQty) From VRepairAllotCarryOutStatus Where JCarryOutStatus=0 and JSupClientID in (select JSupClientID from TPurcherPeriod where JWeekDayID =" & Now.DayOfWeek & ") group by JSecondDeptID,JSupClientID,JSupplyType,JGoodsID")

            End If

            oGridDS2 = oGridDS.Copy

            If oGridDS.Tables(0).Rows.Count > 0 Then
                '生成数据表结构
                GridDS = PSelectWithTrans("SELECT TOP 0 * FROM TOrderBill")
                GridDS.Tables(0).TableName = "TOrderBill"
                RowNewMain = oSystemLogic.PInsertRows(GridDS)
                oSystemLogic.PClearRows(RowNewMain, 0)
                GridMainDS = PSelectWithTrans(" SELECT TOP 0 * FROM VOrderGrid")
                GridMainDS.Tables(0).TableName = "VOrderGrid"

                Do
                    If iBuildType = 1 Then
                        ' Both build types group on the same three keys, taken from the first
                        ' remaining row.
                        strParent = "JSupClientID =" & oGridDS.Tables(0).Rows(0)!JSupClientID & " and JSupplyType =" & oGridDS.Tables(0).Rows(0)!JSupplyType & " and JSecondDeptID =" & oGridDS.Tables(0).Rows(0)!JSecondDeptID
                    ElseIf iBuildType = 2 Then
                        strParent = "JSecondDeptID = " & oGridDS.Tables(0).Rows(0)!JSecondDeptID & " and JSupClientID =" & oGridDS.Tables(0).Rows(0)!JSupClientID & " and JSupplyType =" & oGridDS.Tables(0).Rows(0)!JSupplyType
                    End If
                    arrGridMain = oGridDS.Tables(0).Select(strParent)
                    If iBuildType = 1 Then
                        RowNewMain!JDeptID = arrGridMain(0)!JSecondDeptID ''取得所属部门
                    ElseIf iBuildType = 2 Then
                        RowNewMain!JDeptID = arrGridMain(0)!JSecondDeptID ''取得所属部门
                    End If

                    RowNewMain("JInputrID") = iInputrID
                    RowNewMain("JBillDate") = Now
                    RowNewMain("JBillCode") = PGetBillCode(1301, RowNewMain!JDeptID, Now.Year, Now.Month)
                    RowNewMain("JBillAmt") = 0
                    RowNewMain("JBillType") = 1301

                    '''每个部门只取一个仓库，取仓库ID最小的一个
                    RowNewMain("JStockID") = PSelectWithTrans("Select Min(JID) as JID from TStock Where JDeptID =" & RowNewMain!JDeptID).Tables(0).Rows(0).Item("JID")
                    ' A positive supply type stores the supplier ID in the header's JSecondDeptID
                    ' and sets JSupplyType to 1; otherwise it goes into JSupClientID.
                    If oGridDS.Tables(0).Rows(0)!JSupplyType > 0 Then
                        RowNewMain!JSecondDeptID = oGridDS.Tables(0).Rows(0)!JSupClientID
                        RowNewMain!JSupplyType = 1
                    Else
                        RowNewMain!JSupClientID = oGridDS.Tables(0).Rows(0)!JSupClientID
                    End If

                    For i = 0 To arrGridMain.Length - 1
                        If iBuildType = 1 Then
                            RowNewGrid = oSystemLogic.PInsertRows(GridMainDS)
                            oSystemLogic.PClearRows(RowNewGrid, 0)
                            RowNewGrid!JGoodsID = arrGridMain(i)!JGoodsID
                            ' Type 1 orders the checked quantity of each source row and records
                            ' the source bill in JUseID.
                            RowNewGrid!JGridQty = arrGridMain(i)!JChkrQty
                            RowNewGrid!JChkrQty = arrGridMain(i)!JChkrQty
                            RowNewGrid!JReceivingInform = arrGridMain(i)!JReceivingInform
                            RowNewGrid.Item("JUseID") = arrGridMain(i).Item("JBillID")
                            PGetInOutPriceByBill(RowNewMain, RowNewGrid, RowNewGrid!JGoodsID, True, 0D, False)
                            RowNewGrid!JGridAmt = Format(RowNewGrid!JGridQty * RowNewGrid!JGridPrice, sPriceBit)
                        ElseIf iBuildType = 2 Then
                            ' Type 2 orders the open quantity plus the department shortfall minus
                            ' what open purchase orders already cover (quantity times JTransRate):
                            ' open 10, shortfall 5, covered 8 gives 7; a result of 0 or less adds
                            ' no row.
                            Dim iReapirQty As Decimal = PGetAllotDeptRepairQty(arrGridMain(0)!JSecondDeptID, arrGridMain(i)!JGoodsID)
                            Dim iJPurchaseQty As Decimal = PSelectWithTrans("select isnull(sum(JBalanceQty*JTransRate),0.0) as JBalanceQty from VPurchOrderCarryOutStatus Where JDeptID =" & arrGridMain(0).Item("JSecondDeptID") & " and JGoodsID=" & arrGridMain(i).Item("JGoodsID")).Tables(0).Rows(0).Item("JBalanceQty")
                            Dim iBalanceQty As Decimal = arrGridMain(i)!JBalanceQty + iReapirQty - iJPurchaseQty
                            If iBalanceQty > 0 Then
                                RowNewGrid = oSystemLogic.PInsertRows(GridMainDS)
                                oSystemLogic.PClearRows(RowNewGrid, 0)
                                RowNewGrid!JGoodsID = arrGridMain(i)!JGoodsID
                                RowNewGrid!JGridQty = iBalanceQty
                                PGetInOutPriceByBill(RowNewMain, RowNewGrid, RowNewGrid!JGoodsID, True, 0D, False)
                                RowNewGrid!JGridAmt = Format(RowNewGrid!JGridQty * RowNewGrid!JGridPrice, sPriceBit)
                            End If
                        End If

                    Next
                    GridDS.Tables(0).Rows(0).Item("JBillAmt") = oSystemLogic.PSum(GridMainDS.Tables(0).DefaultView, "JGridAmt")
                    ' A group whose grid stayed empty is not saved and not counted.
                    If GridMainDS.Tables(0).Rows.Count > 0 Then
                        PAutoUpdateAddBill(GridDS, GridMainDS, Nothing, EnumBillOP.ADD)
                        iReturn += 1
                    End If
                    '''清除主分录，继续循环生单
                    oSystemLogic.PClearRows(RowNewMain, 0)
                    GridMainDS.Tables(0).Clear() ''清空分表，
                    GridMainDS.Tables(0).TableName = "VOrderGrid"
                    oGridDS.Tables(0).Clear()
                    ' Keeps only rows that differ from the saved group in any of the three keys,
                    ' so the loop ends once every group has been processed.
                    oGridDS.Merge(oGridDS2.Tables(0).Select("JSupClientID <>" & oGridDS2.Tables(0).Rows(0).Item("JSupClientID") & " or JSecondDeptID <>" & oGridDS2.Tables(0).Rows(0).Item("JSecondDeptID") & " or JSupplyType <>" & oGridDS2.Tables(0).Rows(0).Item("JSupplyType")))
                    oGridDS2.Clear()
                    oGridDS2 = oGridDS.Copy()
                Loop While oGridDS.Tables(0).Rows.Count > 0
            End If
            objTrans.Commit()
        Catch ex As Exception
            objTrans.Rollback()
            iDBID = -25025
            iReturn = iDBID
            PSqlExceptionHandle(ex.ToString)
        Finally
            objConnection.Close()
        End Try
        Return iReturn
    End Function
    Public Function PSaleToOrderBill(ByVal iInputrID As Integer, ByVal iJDeptID As Integer, ByVal iJStockID As Integer, ByVal dBuildDate As Date, ByVal oBuildDS As DataSet, ByVal iDALPara() As Integer) As Integer Implements SystemShare.ITransBill.PSaleToOrderBill
        ' Saves one order bill of type 1301 per supplier among the current rows of oBuildDS,
        ' merging rows of the same goods, adding aux rows when SystemPara.iVerID is 60, and
        ' passing each saved supplier's source rows to PSetArrayRowToDel. Returns the number of
        ' bills or -25025.
        Dim iOrderID, iGridOrderID As Integer
        Dim iReturn As Integer = 0
        Dim iResult As Integer
        Dim RowNewGrid, RowNewAuxGrid As DataRow
        Dim tempArray() As DataRow
        Dim RowNewGrid1 As DataRow
        Dim sGoods As String
        Dim oTOrderDS, oTVOGrdDS As DataSet
        Dim oTOGridAxsuDS As DataSet = Nothing
        sGoods = ""
        iResult = PBuildString(iDALPara)
        If iResult < 0 Then Return iResult
        objConnection.Open()
        objTrans = objConnection.BeginTransaction()
        Try

            ''创建表结构
            oTOrderDS = PSelectWithTrans("SELECT TOP 0 * FROM TOrderBill")
            oTOrderDS.Tables(0).TableName = "TOrderBill"
            oTVOGrdDS = PSelectWithTrans(" SELECT TOP 0 * FROM VOrderGrid")
            oTVOGrdDS.Tables(0).TableName = "VOrderGrid"
            If SystemPara.iVerID = 60 Then
                oTOGridAxsuDS = PSelectWithTrans(" SELECT TOP 0 * FROM TOrderGridAux ")
                oTOGridAxsuDS.Tables(0).TableName = "TOrderGridAux"
            End If
            ' The current rows are captured once, so the array keeps rows whose state changes
            ' later, and the check below skips those now in Deleted state.
            Dim oCloneBuildDS() As DataRow = oBuildDS.Tables(0).Select("", "", DataViewRowState.CurrentRows)
            For Each rowCloneBuild As DataRow In oCloneBuildDS
                ''按客户  ID 循环
                If rowCloneBuild.RowState = DataRowState.Deleted Then Continue For
                tempArray = oTOrderDS.Tables(0).Select("JSupClientID=" & rowCloneBuild.Item("JSupClientID"))
                If tempArray.Length = 0 Then
                    RowNewGrid1 = oSystemLogic.PInsertRows(oTOrderDS)
                    ' A new header row is created per supplier; the header table is cleared after
                    ' each supplier, so Rows(0) below is this supplier's header.
                    oSystemLogic.PClearRows(RowNewGrid1, 0)
                    ''表头字段
                    RowNewGrid1.Item("JInputrID") = iInputrID
                    RowNewGrid1.Item("JDeptID") = iJDeptID
                    RowNewGrid1.Item("JBillDate") = dBuildDate
                    RowNewGrid1.Item("JBillCode") = PGetBillCode(1301, RowNewGrid1.Item("JDeptID"), dBuildDate.Year, dBuildDate.Month)
                    RowNewGrid1.Item("JBillAmt") = 0
                    RowNewGrid1.Item("JBillType") = 1301
                    RowNewGrid1.Item("JStockID") = iJStockID
                    RowNewGrid1.Item("JSupClientID") = rowCloneBuild.Item("JSupClientID")
                    iOrderID = 0
                    ' iOrderID counts source rows, not grid rows: source rows for goods A, B, A
                    ' give A order 1 and B order 2, the third merges into A, and its aux row links
                    ' to order 1 through iGridOrderID.
                    For Each rowCurBuildGrid As DataRow In oBuildDS.Tables(0).Select("JSupClientID=" & rowCloneBuild.Item("JSupClientID"), "", DataViewRowState.CurrentRows)
                        iOrderID = iOrderID + 1
                        Dim tempArr() As DataRow = oTVOGrdDS.Tables(0).Select("JGoodsID= " & rowCurBuildGrid.Item("JGoodsID"))
                        If tempArr.Length > 0 Then
                            tempArr(0).Item("JGridQty") = tempArr(0).Item("JGridQty") + rowCurBuildGrid.Item("JStockQty")
                            tempArr(0).Item("JGridAmt") = Format(tempArr(0).Item("JGridQty") * tempArr(0).Item("JGridPrice"), sPriceBit)
                            iGridOrderID = tempArr(0).Item("JOrderID")
                            ' PMultiUnit is run again after the merged quantity changes.
                            PMultiUnit(tempArr(0), True)
                        Else
                            RowNewGrid = oSystemLogic.PInsertRows(oTVOGrdDS)
                            oSystemLogic.PClearRows(RowNewGrid, 0)
                            RowNewGrid.Item("JGoodsID") = rowCurBuildGrid.Item("JGoodsID")
                            RowNewGrid.Item("JGridQty") = rowCurBuildGrid.Item("JStockQty")
                            RowNewGrid.Item("JOrderID") = iOrderID
                            PGetInOutPriceByBill(RowNewGrid1, RowNewGrid, RowNewGrid.Item("JGoodsID"), True, 0D, False)
                            RowNewGrid.Item("JGridAmt") = Format(RowNewGrid.Item("JGridQty") * RowNewGrid.Item("JGridPrice"), sPriceBit)
                            iGridOrderID = iOrderID
                            PMultiUnit(RowNewGrid, True)
                        End If

                        If SystemPara.iVerID = 60 Then
                            ''增加Aux表
                            If rowCurBuildGrid.Table.Columns.Contains("JAuxAttID1") And rowCurBuildGrid.Table.Columns.Contains("JAuxAttID2") Then
                                ' Rows whose two attribute IDs are both 0 get no aux row; their
                                ' quantity is already in the grid.
                                If rowCurBuildGrid.Item("JAuxAttID1") = 0 And rowCurBuildGrid.Item("JAuxAttID2") = 0 Then Continue For
                                RowNewAuxGrid = oSystemLogic.PInsertRows(oTOGridAxsuDS)
                                oSystemLogic.PClearRows(RowNewAuxGrid, 0)
                                RowNewAuxGrid.Item("JGridOrderID") = iGridOrderID
                                RowNewAuxGrid.Item("JGoodsID") = rowCurBuildGrid.Item("JGoodsID")
                                RowNewAuxGrid.Item("JAuxQty") = rowCurBuildGrid.Item("JStockQty")
                                RowNewAuxGrid.Item("JAuxAttID1") = rowCurBuildGrid.Item("JAuxAttID1")
                                RowNewAuxGrid.Item("JAuxAttID2") = rowCurBuildGrid.Item("JAuxAttID2")

                            End If
                        End If
                    Next
                    oTOrderDS.Tables(0).Rows(0).Item("JBillAmt") = oSystemLogic.PSum(oTVOGrdDS.Tables(0).DefaultView, "JGridAmt")
                    If oTVOGrdDS.Tables(0).Rows.Count > 0 Then
                        PAutoUpdateAddBill(oTOrderDS, oTVOGrdDS, oTOGridAxsuDS, EnumBillOP.ADD)
                        iReturn += 1
                        ' The saved supplier's current source rows in the caller's dataset go to
                        ' PSetArrayRowToDel, and the check at the top of the loop skips rows whose
                        ' state is Deleted.
                        oSystemLogic.PSetArrayRowToDel(oBuildDS.Tables(0).Select("JSupClientID=" & rowCloneBuild.Item("JSupClientID"), "", DataViewRowState.CurrentRows))
                    End If
                    ' Header, grid and aux tables are emptied for the next supplier, and their
                    ' table names set again to the ones used when they were built.
                    oTOrderDS.Tables(0).Clear()
                    oTOrderDS.Tables(0).TableName = "TOrderBill"
                    oTVOGrdDS.Tables(0).Clear()
                    oTVOGrdDS.Tables(0).TableName = "VOrderGrid"

                    If SystemPara.iVerID = 60 Then oTOGridAxsuDS.Tables(0).Clear() : oTOGridAxsuDS.Tables(0).TableName = "TOrderGridAux"
                End If
            Next

            objTrans.Commit()
        Catch ex As Exception
            objTrans.Rollback()
            iDBID = -25025
            iReturn = iDBID
            PSqlExceptionHandle(ex.ToString)
        Finally
            objConnection.Close()
        End Try
        Return iReturn

    End Function
    ''' <summary>
    ''' 取部门库存中不足的数量。
    ''' </summary>
    ''' <param name="iDeptID">次级部门,出库部门</param>
    ''' <param name="iGoodsID">商品</param>
    ''' <returns>返回查询部门库存中不足的数量。</returns>
    ''' <remarks></remarks>
    Private Function PGetAllotDeptRepairQty(ByVal iDeptID As Integer, ByVal iGoodsID As Integer) As Decimal
        ' Returns the quantity needed to refill a department: when stock is at or below
        ' JMinStockQty, JMaxStockQty minus stock, else 0. Min 5, max 20, stock 3 gives 17; with no
        ' stock rows stock counts as 0, giving 20. Goods without an analysis row return 0. Runs
        ' inside the caller's transaction.
        Dim oStockAnalyseDS As DataSet = PSelectWithTrans("Select * From TStockQtyAnalyse Where JDeptID = " & iDeptID & " and JGoodsID =" & iGoodsID)
        If oStockAnalyseDS.Tables(0).Rows.Count > 0 Then
            Dim iNowQty As Decimal
            Dim oDS As DataSet = PSelectWithTrans("Select JGoodsID,JNowQty=sum(JNowQty) from VGoodsStock  where JDeptID=" & iDeptID & " and JGoodsID = " & iGoodsID & " Group By JGoodsID")
            If oDS.Tables(0).Rows.Count > 0 Then
                iNowQty = oDS.Tables(0).Rows(0).Item("JNowQty")
            End If
            If iNowQty <= oStockAnalyseDS.Tables(0).Rows(0).Item("JMinStockQty") Then
                Return oStockAnalyseDS.Tables(0).Rows(0).Item("JMaxStockQty") - iNowQty


            End If
        End If
        Return 0
    End Function
    Public Function PAutobuildRepairBill(ByVal iInputrID As Integer, ByVal iDALPara() As Integer, ByVal bChkrID As Boolean) As Integer Implements SystemShare.ITransBill.PAutobuildRepairBill
        ' For each department with stock-analysis rows, except the one named by parameter 42004,
        ' saves a bill of type 1303 with ask type 12001 for goods at or below minimum stock, with
        ' JSecondDeptID set to that department. Returns the count, -25233 when no department
        ' qualifies, -25237 when one has no stock, or -25025.
        Dim iBalanceQty As Decimal
        Dim iReturn As Integer = 0
        Dim iResult As Integer = PBuildString(iDALPara)
        Dim RowNewGrid1, RowNewGrid As DataRow
        Dim oTDeptStockAnalyseGJSecondDeptDS As DataSet
        Dim oVRepairAllotGoodsDS As DataSet
        Dim oTOrderBillDS, oVOrderGridDS As DataSet
        If iResult < 0 Then Return iResult
        ' The connection is opened inside the Try, so a failure to open also reaches the catch and
        ' Finally.
        Try
            objConnection.Open()
            objTrans = objConnection.BeginTransaction()
            Dim iRepCounterDeptID As Integer = PSelectWithTrans("Select * From TAutoAllotPara Where JID =42004 ").Tables(0).Rows(0).Item("JPara")
            oTDeptStockAnalyseGJSecondDeptDS = PSelectWithTrans("Select JDeptID From TStockQtyAnalyse Where JDeptID <> " & iRepCounterDeptID & " Group By JDeptID ")
            ' Before anything is built, every listed department must own at least one TStock row,
            ' because each bill takes its department's smallest stock ID.
            If oTDeptStockAnalyseGJSecondDeptDS.Tables(0).Rows.Count = 0 Then
                iReturn = -25233 '没有进行库存预警设置
            ElseIf Not PChkExistStockByTrans(oTDeptStockAnalyseGJSecondDeptDS.Tables(0)) Then
                iReturn = -25237
            Else
                ''创建表结构
                oTOrderBillDS = PSelectWithTrans("SELECT TOP 0 * FROM TOrderBill")
                oTOrderBillDS.Tables(0).TableName = "TOrderBill"
                RowNewGrid1 = oSystemLogic.PInsertRows(oTOrderBillDS)
                oSystemLogic.PClearRows(RowNewGrid1, 0)
                oVOrderGridDS = PSelectWithTrans(" SELECT TOP 0 * FROM VOrderGrid")
                oVOrderGridDS.Tables(0).TableName = "VOrderGrid"
                '计算 当前所要补货的数量预测
                For Each RowForStockSet As DataRow In oTDeptStockAnalyseGJSecondDeptDS.Tables(0).Rows '指定次级部门
                    oVRepairAllotGoodsDS = PSelectWithTrans("Select * From TStockQtyAnalyse Where JDeptID = " & RowForStockSet.Item("JDeptID"))
                    If oVRepairAllotGoodsDS.Tables(0).Rows.Count > 0 Then
                        ' The department's goods IDs are joined into an in-list; an empty list
                        ' skips the department.
                        Dim strGoodsIn As String = oSystemLogic.PConDataColValToArray(oVRepairAllotGoodsDS.Tables(0), "JGoodsID")
                        If strGoodsIn = "" Then Continue For
                        RowNewGrid1("JInputrID") = iInputrID
                        RowNewGrid1("JBillDate") = Now
                        RowNewGrid1("JBillCode") = PGetBillCode(1303, RowForStockSet.Item("JDeptID"), Now.Year, Now.Month)
                        RowNewGrid1("JDeptID") = RowForStockSet.Item("JDeptID")
                        RowNewGrid1("JBillType") = 1303
                        RowNewGrid1("JAskType") = 12001
                        RowNewGrid1("JSecondDeptID") = iRepCounterDeptID
                        RowNewGrid1("JStockID") = PSelectWithTrans("Select Min(JID) as JID from TStock Where JDeptID =" & RowForStockSet.Item("JDeptID")).Tables(0).Rows(0).Item("JID")
                        Dim oTGoodsStockDS As DataSet = PSelectWithTrans("Select JGoodsID,JNowQty=sum(JNowQty) from VGoodsStock  where JDeptID=" & RowForStockSet.Item("JDeptID") & " and JGoodsID in " & strGoodsIn & " group by JGoodsID")
                        RowNewGrid1("JFillInID") = 3
                        If bChkrID = True Then RowNewGrid1("JChkrID") = iInputrID
                        For Each CurDeptGood As DataRow In oVRepairAllotGoodsDS.Tables(0).Rows
                            Dim Array() As DataRow = oTGoodsStockDS.Tables(0).Select("JGoodsID =" & CurDeptGood.Item("JGoodsID"))
                            Dim iNowQty As Decimal = 0
                            ' Goods with no stock row count as 0 on hand.
                            If Array.Length > 0 Then iNowQty = Array(0).Item("JNowQty")
                            If iNowQty <= CurDeptGood.Item("JMinStockQty") Then
                                ' This query returns one row holding two added sums, each taken as
                                ' 0 when there are no open rows, so iBalanceQty is set for every
                                ' goods checked.
                                Dim sCmdTxt As String = "select JBalanceQty =isnull((select sum(JBalanceQty) from VRepairMoveInCarryOutStatus where jdeptid=" & RowForStockSet.Item("JDeptID") & " and jgoodsid=" & CurDeptGood.Item("JGoodsID") & " and JCarryOutStatus=0),0.0) " & _
                                        "+ " & _
                                         "isnull((select sum(JBalanceQty) from VRepairInPurchCarryOutStatus where jdeptid=" & RowForStockSet.Item("JDeptID") & " and jgoodsid=" & CurDeptGood.Item("JGoodsID") & " and JCarryOutStatus=0),0.0)"
                                Dim oDS As DataSet = PSelectWithTrans(sCmdTxt)
                                If oDS.Tables(0).Rows.Count > 0 Then iBalanceQty = oDS.Tables(0).Rows(0).Item("JBalanceQty")
                                ' The request is the maximum minus stock on hand minus what is
                                ' already on its way: max 50, on hand 4, open 10 gives 36; 0 or
                                ' less adds no row.
                                Dim iQty As Decimal = CurDeptGood.Item("JMaxStockQty") - iNowQty - iBalanceQty
                                If iQty > 0 Then
                                    RowNewGrid = oSystemLogic.PInsertRows(oVOrderGridDS)
                                    oSystemLogic.PClearRows(RowNewGrid, 0)
                                    RowNewGrid.Item("JGoodsID") = CurDeptGood.Item("JGoodsID")
                                    RowNewGrid.Item("JGridQty") = iQty
                                    RowNewGrid.Item("JChkrQty") = RowNewGrid.Item("JGridQty")
                                End If
                            End If
                        Next

                        ' A department whose goods all sit above minimum, or are already covered,
                        ' gets no bill.
                        If oVOrderGridDS.Tables(0).Rows.Count > 0 Then
                            PAutoUpdateAddBill(oTOrderBillDS, oVOrderGridDS, Nothing, EnumBillOP.ADD)
                            iReturn += 1
                        End If
                        ' Header and grid are reset so the next department starts from an empty
                        ' bill.
                        oSystemLogic.PClearRows(RowNewGrid1, 0)
                        oVOrderGridDS.Tables(0).Clear()
                        oVOrderGridDS.Tables(0).TableName = "VOrderGrid"
                    End If
                Next
            End If
            objTrans.Commit()
        Catch ex As Exception
            PRollbackTrans()
            iDBID = -25025
            iReturn = iDBID
            PSqlExceptionHandle(ex.ToString)
        Finally
            objConnection.Close()
        End Try
        Return iReturn
    End Function

    ''' <summary>
    ''' 自动将销售订单生成维修单
    ''' </summary>
    ''' <param name="oGridDS">销售订单分录数据集</param>
    ''' <param name="iInputrID"></param>
    ''' <param name="dBillDate">单据日期</param>
    ''' <param name="iDALPara"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function PAutoSaleOrderBillToRepairBill(ByVal oGridDS As DataSet, ByVal iInputrID As Integer, ByVal dBillDate As Date, ByVal iDALPara() As Integer) As Integer Implements SystemShare.ITransBill.PAutoSaleOrderBillToRepairBill
        ' Saves one bill of type 1303 with ask type 12001 per distinct JID among the given order
        ' rows, linked back through JUseBillType 1302 and JUseID, copying grid rows with looked-up
        ' prices and the order's aux rows from TOrderGridAux. Returns the count or -25025 after
        ' rollback.
        Dim iX As Integer
        Dim iReturn As Integer = 0
        Dim iPurchSaleMethodPara, iResult As Integer
        Dim RowNewAuxGrid As DataRow
        Dim RowNewMain, RowNewGrid As DataRow
        Dim oTVOGrdRows() As DataRow
        Dim sOrderBillJID As String = ""
        Dim oTOrderDS, oTVOGrdDS, oTOGridAxsuDS As DataSet
        iResult = PBuildString(iDALPara)
        If iResult < 0 Then Return iResult
        Try
            objConnection.Open()
            objTrans = objConnection.BeginTransaction()
            ''创建表结构
            oTOrderDS = PSelectWithTrans("SELECT TOP 0 * FROM TOrderBill")
            oTOrderDS.Tables(0).TableName = "TOrderBill"
            RowNewMain = oSystemLogic.PInsertRows(oTOrderDS)
            oSystemLogic.PClearRows(RowNewMain, 0)
            oTVOGrdDS = PSelectWithTrans(" SELECT TOP 0 * FROM VOrderGrid")
            oTVOGrdDS.Tables(0).TableName = "VOrderGrid"
            oTOGridAxsuDS = PSelectWithTrans(" SELECT TOP 0 * FROM VOrderGridAux")
            oTOGridAxsuDS.Tables(0).TableName = "VOrderGridAux"
            For Each oTOGrdRow As DataRow In oGridDS.Tables(0).Rows
                ' Processed order JIDs are kept as a comma list: once 12,15, is stored, a later
                ' row of order 15 is skipped.
                If Array.IndexOf(sOrderBillJID.Split(","c), CStr(oTOGrdRow.Item("JID"))) >= 0 Then Continue For
                oTVOGrdRows = oGridDS.Tables(0).Select("JID =" & oTOGrdRow.Item("JID"))
                Dim oAuxGrid As DataSet = PSelectDS("TOrderGridAux", " Where JBillID = " & oTOGrdRow.Item("JID"))
                If oTVOGrdRows.Length > 0 Then
                    sOrderBillJID &= oTOGrdRow.Item("JID") & ","
                    RowNewMain("JInputrID") = iInputrID
                    RowNewMain("JBillDate") = dBillDate
                    RowNewMain("JDeptID") = oTVOGrdRows(0).Item("JDeptID")
                    RowNewMain("JBillCode") = PGetBillCode(1303, CInt(RowNewMain("JDeptID")), dBillDate.Year, dBillDate.Month)
                    RowNewMain("JBillType") = 1303
                    RowNewMain("JAskType") = 12001 '采购申请单
                    RowNewMain("JUseBillType") = 1302
                    RowNewMain("JUseID") = oTOGrdRow.Item("JID")
                    Dim oTVOGrdDeptDS As DataSet = PSelectWithTrans("Select JParentID from TDepartment where JID =" & oTVOGrdRows(0).Item("JDeptID"))
                    ' A JParentID of 0 is replaced by the department itself, so a top-level
                    ' department becomes its own JSecondDeptID.
                    If oTVOGrdDeptDS.Tables(0).Rows(0).Item("JParentID") = 0 Then
                        oTVOGrdDeptDS.Tables(0).Rows(0).Item("JParentID") = oTVOGrdRows(0).Item("JDeptID")
                    End If
                    RowNewMain("JSecondDeptID") = oTVOGrdDeptDS.Tables(0).Rows(0).Item("JParentID")
                    RowNewMain("JStockID") = oTVOGrdRows(0).Item("JStockID")
                    ''取部门采购方法参数
                    Dim oTDeptParaDept As DataSet = PSelectWithTrans("Select JPara from TDeptPara where JDeptID =" & oTVOGrdRows(0).Item("JDeptID") & " and JParaID =7023")
                    iPurchSaleMethodPara = oTDeptParaDept.Tables(0).Rows(0).Item("JPara")
                    For iX = 0 To oTVOGrdRows.Length - 1
                        RowNewGrid = oSystemLogic.PInsertRows(oTVOGrdDS)
                        oSystemLogic.PClearRows(RowNewGrid, 0)
                        RowNewGrid.Item("JGoodsID") = oTVOGrdRows(iX).Item("JGoodsID")
                        RowNewGrid.Item("JMultiunitID") = oTVOGrdRows(iX).Item("JMultiunitID")
                        RowNewGrid.Item("JMultiunitText") = oTVOGrdRows(iX).Item("JMultiunitText")
                        RowNewGrid.Item("JTransRate") = oTVOGrdRows(iX).Item("JTransRate")
                        RowNewGrid.Item("JGridQty") = oTVOGrdRows(iX).Item("JGridQty")
                        RowNewGrid.Item("JChkrQty") = oTVOGrdRows(iX).Item("JGridQty")
                        PGetInOutPriceByBill(RowNewMain, RowNewGrid, RowNewGrid.Item("JGoodsID"), True, 0D, False)
                        ' Amounts here are rounded to iAmtBit decimals, whereas the other builders
                        ' format them with sPriceBit.
                        RowNewGrid.Item("JGridAmt") = Math.Round(RowNewGrid.Item("JGridQty") * RowNewGrid.Item("JGridPrice"), iAmtBit)
                        ' Grid rows are numbered 1, 2, 3 in source order so the aux rows below can
                        ' refer to them.
                        RowNewGrid.Item("JOrderID") = iX + 1
                    Next
                    ''更新Aux字段
                    For Each oTOGridAxsuRow As DataRow In oAuxGrid.Tables(0).Rows
                        RowNewAuxGrid = oSystemLogic.PInsertRows(oTOGridAxsuDS)
                        oSystemLogic.PClearRows(RowNewAuxGrid, 0)
                        Dim arrOrderGrid() As DataRow = oTVOGrdDS.Tables(0).Select("JGoodsID=" & oTOGridAxsuRow.Item("JGoodsID"))
                        RowNewAuxGrid.Item("JGoodsID") = oTOGridAxsuRow.Item("JGoodsID")
                        RowNewAuxGrid.Item("JAuxAttID1") = oTOGridAxsuRow.Item("JAuxAttID1")
                        RowNewAuxGrid.Item("JAuxAttID2") = oTOGridAxsuRow.Item("JAuxAttID2")
                        RowNewAuxGrid.Item("JAuxQty") = oTOGridAxsuRow.Item("JAuxQty")
                        RowNewAuxGrid.Item("JAuxChkrQty") = oTOGridAxsuRow.Item("JAuxQty")
                        ' Each aux row links to the first grid row with its goods; aux goods
                        ' absent from the grid leave the array empty, the index throws, and all
                        ' bills roll back.
                        RowNewAuxGrid.Item("JGridOrderID") = arrOrderGrid(0).Item("JOrderID")
                    Next
                End If
                ' Skipped rows leave the grid empty, so nothing is saved for them.
                If oTVOGrdDS.Tables(0).Rows.Count > 0 Then
                    RowNewMain.Item("JBillAmt") = oSystemLogic.PGetGridSum(oTVOGrdDS.Tables(0), "Sum(JGridAmt)")
                    PAutoUpdateAddBill(oTOrderDS, oTVOGrdDS, oTOGridAxsuDS, EnumBillOP.ADD)
                    iReturn += 1
                End If
                oSystemLogic.PClearRows(RowNewMain, 0)
                oTVOGrdDS.Tables(0).Clear()
                oTVOGrdDS.Tables(0).TableName = "VOrderGrid"
                oTOGridAxsuDS.Tables(0).Clear()
                oTOGridAxsuDS.Tables(0).TableName = "VOrderGridAux"
            Next
            objTrans.Commit()
        Catch ex As Exception
            PRollbackTrans()
            iDBID = -25025
            iReturn = iDBID
            PSqlExceptionHandle(ex.ToString)
        Finally
            objConnection.Close()
        End Try
        Return iReturn

    End Function
    ''' <summary>
    ''' 将调整之后的维修单按部门分组并生成上级部门的需求单。
    ''' </summary>
    ''' <param name="oGridDS"></param>
    ''' <param name="iInputrID"></param>
    ''' <param name="dBillDate"></param>
    ''' <param name="iDeptID"></param>
    ''' <param name="iSecondDeptID"></param>
    ''' <param name="sBillCode">返回新单的单号</param>
    ''' <param name="iDALPara"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function PGroupRepairBillToParentRepairBill(ByVal oGridDS As DataSet, ByVal iInputrID As Integer, ByVal dBillDate As Date, ByVal iDeptID As Integer, ByVal iSecondDeptID As Integer, ByRef sBillCode As String, ByVal iFunctionID As Integer, ByVal iDALPara() As Integer) As Integer Implements SystemShare.ITransBill.PGroupRepairBillToParentRepairBill
        ' Saves one bill of type 1303 for iDeptID with the given JSecondDeptID, returns its code
        ' in sBillCode and links the source TOrderGrid rows to it. Function 20043 sums
        ' JDifferenceQty per goods; 20045 sums quantities and amounts per goods and unit. Any
        ' other function ID builds no grid and returns 0.
        Dim iGoodsCount As Integer
        Dim iReturn As Integer = 0
        Dim iResult As Integer
        Dim RowNewMain, RowNewGrid As DataRow
        Dim arrGrid() As DataRow
        Dim oTDepartmentDS As DataSet
        Dim strBillJID As String
        ' Each of the three variables gets its own new DataSet; the aux one never gets a table, so
        ' PAutoUpdateAddBill skips it.
        Dim oTOrderDS, oTVOGrdDS, oTOGridAxsuDS As New DataSet
        oTDepartmentDS = New DataSet
        strBillJID = ""
        iResult = PBuildString(iDALPara)
        If iResult < 0 Then Return iResult
        Try
            objConnection.Open()
            objTrans = objConnection.BeginTransaction()
            ''创建表结构
            oTOrderDS = PSelectWithTrans("SELECT TOP 0 * FROM TOrderBill")
            oTOrderDS.Tables(0).TableName = "TOrderBill"
            RowNewMain = oSystemLogic.PInsertRows(oTOrderDS)
            oSystemLogic.PClearRows(RowNewMain, 0)
            oTVOGrdDS = PSelectWithTrans(" SELECT TOP 0 * FROM VOrderGrid")
            oTVOGrdDS.Tables(0).TableName = "VOrderGrid"
            oTDepartmentDS = PSelectWithTrans(" SELECT top 1 * FROM TStock Where JDeptID =" & iDeptID)
            RowNewMain("JInputrID") = iInputrID
            RowNewMain("JBillDate") = dBillDate
            RowNewMain("JDeptID") = iDeptID
            RowNewMain("JBillCode") = PGetBillCode(1303, iDeptID, dBillDate.Year, dBillDate.Month)
            RowNewMain("JBillType") = 1303
            RowNewMain("JAskType") = 12001 '采购申请单
            RowNewMain("JSecondDeptID") = iSecondDeptID
            ' The first TStock row of the department supplies JStockID; a department without stock
            ' throws here and the call returns -25025.
            RowNewMain("JStockID") = oTDepartmentDS.Tables(0).Rows(0).Item("JID")
            RowNewMain("JClientDisc") = 1
            Select Case iFunctionID
                Case 20043
                    For Each oTOGrdRow As DataRow In oGridDS.Tables(0).Rows
                        ' Goods already handled are listed in strBillJID, so each goods produces
                        ' one grid row.
                        If Array.IndexOf(strBillJID.Split(","c), CStr(oTOGrdRow.Item("JGoodsID"))) >= 0 Then Continue For
                        arrGrid = oGridDS.Tables(0).Select("JGoodsID =" & oTOGrdRow.Item("JGoodsID"))
                        If arrGrid.Length > 0 Then
                            strBillJID &= oTOGrdRow.Item("JGoodsID") & ","
                            iGoodsCount = iGoodsCount + 1
                            RowNewGrid = oSystemLogic.PInsertRows(oTVOGrdDS)
                            oSystemLogic.PClearRows(RowNewGrid, 0)
                            RowNewGrid.Item("JGoodsID") = arrGrid(0).Item("JGoodsID")
                            RowNewGrid.Item("JMultiunitID") = arrGrid(0).Item("JMultiunitID")
                            ' The ordered quantity is the goods' summed JDifferenceQty:
                            ' differences 2 and 3 give 5.
                            RowNewGrid.Item("JGridQty") = oSystemLogic.PGetGridSum(oGridDS.Tables(0), "sum(JDifferenceQty)", "JGoodsID =" & oTOGrdRow.Item("JGoodsID"))
                            RowNewGrid.Item("JTransRate") = arrGrid(0).Item("JTransRate")
                            RowNewGrid.Item("JChkrQty") = RowNewGrid.Item("JGridQty")
                            PMultiUnit(RowNewGrid, True)
                            RowNewGrid.Item("JGridAmt") = Math.Round(RowNewGrid.Item("JGridQty") * RowNewGrid.Item("JGridPrice"), iAmtBit)
                            RowNewGrid.Item("JOrderID") = iGoodsCount

                        End If
                    Next
                Case 20045
                    RowNewMain("JChkrID") = 1
                    RowNewMain("JFillInID") = 2

                    For Each oTOGrdRow As DataRow In oGridDS.Tables(0).Rows
                        '跳过已处理的商品及单位
                        If oTVOGrdDS.Tables(0).Select("JGoodsID =" & oTOGrdRow.Item("JGoodsID") & " and JMultiUnitID =" & oTOGrdRow.Item("JMultiUnitID")).Length > 0 Then Continue For
                        arrGrid = oGridDS.Tables(0).Select("JGoodsID =" & oTOGrdRow.Item("JGoodsID") & " and JMultiUnitID =" & oTOGrdRow.Item("JMultiUnitID"))
                        If arrGrid.Length > 0 Then
                            iGoodsCount = iGoodsCount + 1
                            RowNewGrid = oSystemLogic.PInsertRows(oTVOGrdDS)
                            oSystemLogic.PClearRows(RowNewGrid, 0)
                            RowNewGrid.Item("JGoodsID") = arrGrid(0).Item("JGoodsID")
                            RowNewGrid.Item("JMultiunitID") = arrGrid(0).Item("JMultiunitID")
                            RowNewGrid.Item("JGridQty") = oSystemLogic.PGetGridSumForArray(arrGrid, "JGridQty", "+")
                            RowNewGrid.Item("JTransRate") = arrGrid(0).Item("JTransRate")
                            RowNewGrid.Item("JChkrQty") = oSystemLogic.PGetGridSumForArray(arrGrid, "JChkrQty", "+")
                            PMultiUnit(RowNewGrid, True)
                            ' The difference is ordered minus checked quantity, taken after
                            ' PMultiUnit has run.
                            RowNewGrid.Item("JDifferenceQty") = RowNewGrid.Item("JGridQty") - RowNewGrid.Item("JChkrQty")
                            RowNewGrid.Item("JGridAmt") = Math.Round(oSystemLogic.PGetGridSumForArray(arrGrid, "JGridAmt", "+"), iAmtBit)
                            ' The price is derived from totals: amount 90 over quantity 6 gives
                            ' 15; a zero quantity sets price 0 instead of dividing by zero.
                            If RowNewGrid.Item("JGridQty") = 0 Then
                                RowNewGrid.Item("JGridPrice") = 0
                            Else
                                RowNewGrid.Item("JGridPrice") = Format(RowNewGrid.Item("JGridAmt") / RowNewGrid.Item("JGridQty"), sPriceBit)
                            End If
                            RowNewGrid.Item("JOrderID") = iGoodsCount
                        End If
                    Next
            End Select

            If oTVOGrdDS.Tables(0).Rows.Count > 0 Then
                RowNewMain.Item("JBillAmt") = oSystemLogic.PGetGridSum(oTVOGrdDS.Tables(0), "Sum(JGridAmt)")
                ' Both function IDs pass 20045 as the notice operation.
                PAutoUpdateAddBill(oTOrderDS, oTVOGrdDS, oTOGridAxsuDS, 20045)
                iReturn += 1
                ' The code is read after PAutoUpdateAddBill has written the sequence into it.
                sBillCode = oTOrderDS.Tables(0).Rows(0).Item("JBillCode") '返回新单的单号
                Dim sOrderGridCon As String = oSystemLogic.PConDataColValToArray(oGridDS.Tables(0), "JGridJID")
                If iFunctionID = 20043 Then
                    ' Source grid rows are linked through the second use fields for 20043 and the
                    ' third for other IDs, using iVID as left by the save.
                    sCmdText = "update TOrderGrid set JUseID2=" & iVID & ",JUseBillType2=1303 Where JID in " & sOrderGridCon
                Else
                    sCmdText = "update TOrderGrid set JUseID3=" & iVID & ",JUseBillType3=1303 Where JID in " & sOrderGridCon
                End If
                Me.PUpdateByCmd()
            End If
            objTrans.Commit()
        Catch ex As Exception
            PRollbackTrans()
            iDBID = -25025
            iReturn = iDBID
            PSqlExceptionHandle(ex.ToString)
        Finally
            objConnection.Close()
        End Try
        Return iReturn
    End Function
    Private Function PChkExistStockByTrans(ByVal myDeptDT As DataTable) As Boolean
        ' Returns False at the first department with no TStock row, else True; an empty department
        ' table returns True.
        Dim flag As Boolean = True
        Dim myRowArray() As DataRow
        Dim oTStockDS As DataSet = PSelectWithTrans("SELECT * FROM TStock")
        For Each curDeptRow As DataRow In myDeptDT.Rows
            myRowArray = oTStockDS.Tables(0).Select("JDeptID =" & curDeptRow.Item("JDeptID"))
            If myRowArray.Length = 0 Then Return False
        Next
        Return flag
    End Function
    Public Function PAutobuildAllotBill(ByVal iInputrID As Integer, ByVal iDALPara() As Integer) As Integer Implements SystemShare.ITransBill.PAutobuildAllotBill
        ' For each department in TDeptAllotGoods order, takes its open allot rows one source JID
        ' at a time and saves a bill of type 1304 moving goods from the source row's JSecondDeptID
        ' to its JDeptID. Returns the count, -25234 when no order is set, or -25025.
        Dim iBalanceQty As Decimal
        Dim iReturn As Integer = 0
        Dim iResult As Integer
        Dim RowNewGrid As DataRow
        Dim oStockAnalyseDS As DataSet = Nothing
        Dim oDeptAllotGoodsDS As DataSet
        Dim oTGoodsStockDS As DataSet
        Dim arrMainOrder() As DataRow
        Dim arrVGoodsStockDS() As DataRow
        Dim RowNewGrid1 As DataRow
        Dim oVRepairAllotGoodsDS As DataSet
        Dim oVInAllotQtyDS2 As New DataSet
        iResult = PBuildString(iDALPara)
        Dim sGoodsCon As String = ""
        Dim oTOrderBillDS, oVOrderGridDS As DataSet
        If iResult < 0 Then Return iResult
        Try
            objConnection.Open()
            objTrans = objConnection.BeginTransaction()
            oDeptAllotGoodsDS = PSelectDS("TDeptAllotGoods", " Where JOrderID >= 0 Order By JOrderID ")
            If oDeptAllotGoodsDS.Tables(0).Rows.Count = 0 Then
                iReturn = -25234 '没有设置调拨顺序
            Else
                ''创建表结构
                oTOrderBillDS = PSelectWithTrans("SELECT TOP 0 * FROM TOrderBill")
                oTOrderBillDS.Tables(0).TableName = "TOrderBill"
                RowNewGrid1 = oSystemLogic.PInsertRows(oTOrderBillDS)
                oSystemLogic.PClearRows(RowNewGrid1, 0)
                oVOrderGridDS = PSelectWithTrans(" SELECT TOP 0 * FROM VOrderGrid")
                oVOrderGridDS.Tables(0).TableName = "VOrderGrid"
                ' Parameter 42003 decides how much stock the supplying department keeps: 0 keeps
                ' none, 1 keeps its JMinStockQty.
                Dim iAllotCounterDeptID As Integer = PSelectWithTrans("Select JPara from TAutoAllotPara Where JID = 42003").Tables(0).Rows(0).Item("JPara")
                For Each RowForStockSet As DataRow In oDeptAllotGoodsDS.Tables(0).Rows '指定次级部门
                    oVRepairAllotGoodsDS = PSelectDS("VRepairAllotCarryOutStatus", " Where JCarryoutStatus=0 and JDeptID = " & RowForStockSet.Item("JDeptID"))
                    oVInAllotQtyDS2 = oVRepairAllotGoodsDS.Copy()
                    If oVRepairAllotGoodsDS.Tables(0).Rows.Count = 0 Then
                        Continue For
                    End If
' Target of the GoTo below; each jump processes the next remaining source JID of the same
' department.
LoopFirstDeptTable:

                    ' Each pass works on the source JID of the first remaining row.
                    sGoodsCon = "JID =" & oVRepairAllotGoodsDS.Tables(0).Rows(0).Item("JID")
                    arrMainOrder = oVRepairAllotGoodsDS.Tables(0).Select(sGoodsCon)
                    ''创建内部调拨单
                    RowNewGrid1("JInputrID") = iInputrID
                    RowNewGrid1("JBillDate") = Now
                    RowNewGrid1("JBillCode") = PGetBillCode(1304, arrMainOrder(0).Item("JSecondDeptID"), Now.Year, Now.Month)
                    RowNewGrid1("JBillAmt") = 0
                    RowNewGrid1("JDeptID") = arrMainOrder(0).Item("JSecondDeptID") ''取得所属部门
                    RowNewGrid1("JBillType") = 1304
                    ' Header departments are swapped relative to the source: the source's
                    ' JSecondDeptID becomes the header's JDeptID and the source's JDeptID its
                    ' JSecondDeptID.
                    RowNewGrid1("JSecondDeptID") = arrMainOrder(0).Item("JDeptID")
                    RowNewGrid1("JUseID") = oVRepairAllotGoodsDS.Tables(0).Rows(0).Item("JID")
                    If arrMainOrder.Length > 0 Then
                        sGoodsCon = oSystemLogic.PConnectDataColToSeleCon("JGoodsID", arrMainOrder) ''获取所有商品
                        ' Stock is summed per goods in the supplying department for the goods of
                        ' this source bill.
                        oTGoodsStockDS = PSelectWithTrans("Select JGoodsID,JNowQty=sum(JNowQty) from VGoodsStock  where JDeptID=" & arrMainOrder(0).Item("JSecondDeptID") & " and JGoodsID in " & sGoodsCon & " group by JGoodsID")
                        If iAllotCounterDeptID = 1 Then oStockAnalyseDS = PSelectWithTrans("Select JGoodsID,JMinStockQty From TStockQtyAnalyse Where JDeptID = " & arrMainOrder(0).Item("JSecondDeptID") & " and JGoodsID in " & sGoodsCon)
                        For j As Integer = 0 To arrMainOrder.Length - 1
                            arrVGoodsStockDS = oTGoodsStockDS.Tables(0).Select("JGoodsID =" & arrMainOrder(j).Item("JGoodsID"))
                            ' Goods the supplying department has no stock row for are skipped.
                            If arrVGoodsStockDS.Length > 0 Then
                                Dim bNeedBuild As Boolean = False
                                Dim iStockRepQty As Decimal = 0
                                ' Open quantities are summed over all rows for the goods, with no
                                ' department filter.
                                Dim sCmdTxt As String = "select JBalanceQty =isnull((select sum(JBalanceQty) from VAllotMoveOutCarryOutStatus where jgoodsid= " & arrMainOrder(j).Item("JGoodsID") & " and JCarryOutStatus=0),0.0)  " & _
                                            "+   " & _
                                             "isnull((select sum(JBalanceQty) from VAllotInSaleCarryOutStatus where jgoodsid= " & arrMainOrder(j).Item("JGoodsID") & " and JCarryOutStatus=0),0.0)"
                                Dim oDS As DataSet = PSelectWithTrans(sCmdTxt)
                                If oDS.Tables(0).Rows.Count > 0 Then iBalanceQty = oDS.Tables(0).Rows(0).Item("JBalanceQty")
                                If iAllotCounterDeptID = 0 Then
                                    If arrVGoodsStockDS(0).Item("JNowQty") <= 0 Then
                                        iStockRepQty = 0
                                    Else
                                        ' Keeping no minimum: on hand 30 and open 12 give 18
                                        ' available; stock at or below 0 gives 0.
                                        iStockRepQty = arrVGoodsStockDS(0).Item("JNowQty") - 0 - iBalanceQty '当前库存数量不足时。
                                    End If
                                Else
                                    ''和最低库存量相当。不需要再计算所剩余的最大库存量。
                                    Dim arrAnaly As DataRow() = oStockAnalyseDS.Tables(0).Select("JGoodsID =" & arrMainOrder(j).Item("JGoodsID"))
                                    If arrAnaly.Length > 0 Then
                                        If arrVGoodsStockDS(0).Item("JNowQty") <= arrAnaly(0).Item("JMinStockQty") Then
                                            iStockRepQty = 0
                                        Else
                                            ' Keeping the minimum: on hand 30, minimum 10 and open
                                            ' 12 give 8; stock at or below the minimum gives 0,
                                            ' and goods without an analysis row stay at 0.
                                            iStockRepQty = arrVGoodsStockDS(0).Item("JNowQty") - arrAnaly(0).Item("JMinStockQty") - iBalanceQty '当前库存数量不足时。
                                        End If
                                    End If
                                End If
                                If iStockRepQty > 0 Then
                                    ' The quantity is capped at the source row's open balance: 18
                                    ' available against a balance of 10 moves 10.
                                    iStockRepQty = Math.Min(iStockRepQty, arrMainOrder(j).Item("JBalanceQty")) '未完成调拨订单数量
                                    RowNewGrid = oSystemLogic.PInsertRows(oVOrderGridDS)
                                    oSystemLogic.PClearRows(RowNewGrid, 0)
                                    RowNewGrid.Item("JGoodsID") = arrMainOrder(j).Item("JGoodsID")
                                    RowNewGrid.Item("JGridQty") = iStockRepQty
                                    RowNewGrid.Item("JUseID") = arrMainOrder(j).Item("JID")
                                End If
                            End If
                        Next

                    End If

                    If oVOrderGridDS.Tables(0).Rows.Count > 0 Then
                        PAutoUpdateAddBill(oTOrderBillDS, oVOrderGridDS, Nothing, EnumBillOP.ADD)
                        iReturn = iReturn + 1
                    End If
                    oSystemLogic.PClearRows(RowNewGrid1, 0)
                    oVOrderGridDS.Tables(0).Clear()
                    oVOrderGridDS.Tables(0).TableName = "VOrderGrid"
                    oVRepairAllotGoodsDS.Tables(0).Clear()
                    ' The processed source JID is removed from the working table, rebuilt from the
                    ' copy.
                    oVRepairAllotGoodsDS.Merge(oVInAllotQtyDS2.Tables(0).Select("JID <>" & oVInAllotQtyDS2.Tables(0).Rows(0).Item("JID")))
                    oVInAllotQtyDS2.Clear()
                    oVInAllotQtyDS2 = oVRepairAllotGoodsDS.Copy()
                    If oVRepairAllotGoodsDS.Tables(0).Rows.Count > 0 Then
                        ' Jumps back while the department still has unprocessed source bills;
                        ' otherwise the For moves to the next department.
                        GoTo LoopFirstDeptTable
                    End If

                Next
            End If
            objTrans.Commit()
        Catch ex As Exception
            PRollbackTrans()
            iDBID = -25025
            iReturn = iDBID
            PSqlExceptionHandle(ex.ToString)
        Finally
            objConnection.Close()
        End Try
        Return iReturn
    End Function
    Public Function PToInnerSaleBill(ByVal iInputrID As Integer, ByVal sCon As String, ByVal iDALPara() As Integer) As Integer Implements ITransBill.PToInnerSaleBill
        ' Groups the source rows whose JID is in sCon by JID and JJoinSaleID and saves one bill of
        ' type 1206 with grid type 3001 per group, taking quantities and prices from the source
        ' and recording the source bill on header and grid. Returns 0 or -25025 after rollback.
        Dim i As Integer
        Dim iReturn As Integer = 0
        Dim iResult As Integer
        Dim RowNewGrid As DataRow
        Dim CurDS As DataSet
        Dim arrGridMain() As DataRow
        Dim RowNewMain As DataRow
        Dim GridDS As DataSet
        Dim oRefGridDS As New DataSet
        iResult = PBuildString(iDALPara)
        Dim sGroupMain As String
        Dim MyTempDS, GridMainDS As DataSet
        If iResult < 0 Then Return iResult
        objConnection.Open()
        objTrans = objConnection.BeginTransaction()
        Try

            GridDS = PSelectDS("VAutoBuildInSalebill2", " Where JID in " & sCon)
            oRefGridDS = GridDS.Copy
            If GridDS.Tables(0).Rows.Count > 0 Then
                '''按照进货部门分组，依次生成单据，用主单据来分组

                MyTempDS = PSelectWithTrans("SELECT TOP 0 * FROM TStockIOBill")
                MyTempDS.Tables(0).TableName = "TStockIOBill"
                RowNewMain = oSystemLogic.PInsertRows(MyTempDS)
                oSystemLogic.PClearRows(RowNewMain, 0)
                GridMainDS = PSelectWithTrans(" SELECT TOP 0 * FROM VStockIOGrid")
                GridMainDS.Tables(0).TableName = "VStockIOGrid"
                Do
                    sGroupMain = "JID =" & GridDS.Tables(0).Rows(0)("JID") & " and JJoinSaleID =" & GridDS.Tables(0).Rows(0)("JJoinSaleID")
                    arrGridMain = GridDS.Tables(0).Select(sGroupMain)
                    ' Department parameters are ordered by JParaID and the row at index 8 is read
                    ' below, so the department needs at least nine parameter rows.
                    CurDS = PSelectWithTrans(" SELECT * FROM TDeptPara Where JDeptID =" & arrGridMain(0).Item("JDeptID") & " Order By JParaID")
                    RowNewMain("JInputrID") = iInputrID
                    RowNewMain("JBillDate") = Now()
                    RowNewMain("JBillCode") = PGetBillCode(1206, arrGridMain(0)("JDeptID"), Now.Year, Now.Month)
                    RowNewMain("JBillAmt") = 0
                    RowNewMain("JDeptID") = arrGridMain(0)("JDeptID") ''取得所属部门
                    RowNewMain("JBillType") = 1206
                    RowNewMain("JGridType") = 3001
                    RowNewMain("JSecondDeptID") = arrGridMain(0).Item("JJoinSaleID") '存了联营分公司
                    RowNewMain("JUseID") = arrGridMain(0).Item("JID")
                    RowNewMain("JUseBillType") = arrGridMain(0).Item("JBillType")

                    ' A JPara of 2 sets JStockID to 0 and method 5002 and fills each grid row's
                    ' cost price; any other value sets 5001 and the department's smallest stock
                    ' ID.
                    If CurDS.Tables(0).Rows(8).Item("JPara") = 2 Then
                        RowNewMain("JStockID") = 0
                        RowNewMain("JPurchSaleMethod") = 5002
                    Else
                        RowNewMain("JPurchSaleMethod") = 5001
                        RowNewMain("JStockID") = PSelectWithTrans("Select Min(JID) as JID from TStock Where JDeptID =" & arrGridMain(0)!JDeptID).Tables(0).Rows(0).Item("JID")
                    End If

                    For i = 0 To arrGridMain.Length - 1
                        RowNewGrid = oSystemLogic.PInsertRows(GridMainDS)
                        oSystemLogic.PClearRows(RowNewGrid, 0)
                        RowNewGrid("JGoodsID") = arrGridMain(i)!JGoodsID
                        RowNewGrid("JGridQty") = arrGridMain(i)!JGridQty
                        RowNewGrid("JGridPrice") = arrGridMain(i)!JGridPrice
                        RowNewGrid("JGridAmt") = Format(RowNewGrid!JGridQty * RowNewGrid!JGridPrice, Me.sPriceBit)
                        RowNewGrid.Item("JUseID") = arrGridMain(i).Item("JID")
                        RowNewGrid.Item("JUseBillType") = arrGridMain(i).Item("JBillType")
                        If CurDS.Tables(0).Rows(8).Item("JPara") = 2 Then

                            ' The cost price comes from the department's TGoodsPrice row, or the
                            ' TGoods row when there is none; with neither, the cost price stays as
                            ' cleared.
                            Dim rowGoods As DataRow = PGetPriceFromTGoodsPriceOrTGoods(RowNewGrid("JGoodsID"), RowNewMain.Item("JDeptID"))
                            If Not rowGoods Is Nothing Then
                                RowNewGrid("JCostPrice") = rowGoods.Item("JRefCostPrice")
                            End If
                        End If


                    Next
                    MyTempDS.Tables(0).Rows(0).Item("JBillAmt") = oSystemLogic.PSum(GridMainDS.Tables(0).DefaultView, "JGridAmt")
                    PAutoUpdateAddBill(MyTempDS, GridMainDS, Nothing, EnumBillOP.ADD)
                    '''清除单据分录，继续循环生单
                    oSystemLogic.PClearRows(RowNewMain, 0)
                    GridMainDS.Tables(0).Clear()
                    GridDS.Tables(0).Clear()
                    ' Keeps rows that differ from the saved group in JID or JJoinSaleID, so each
                    ' pass saves exactly one group.
                    GridDS.Merge(oRefGridDS.Tables(0).Select("JID <>" & oRefGridDS.Tables(0).Rows(0).Item("JID") & " or JJoinSaleID <>" & oRefGridDS.Tables(0).Rows(0).Item("JJoinSaleID")))
                    '每次只生一张单。
                    oRefGridDS.Clear()
                    oRefGridDS = GridDS.Copy()
                Loop While GridDS.Tables(0).Rows.Count > 0
            End If
            objTrans.Commit()
        Catch ex As Exception
            objTrans.Rollback()
            iDBID = -25025
            iReturn = iDBID
            PSqlExceptionHandle(ex.ToString)
        Finally
            objConnection.Close()
        End Try
        Return iReturn
    End Function
    Private Function PGetPriceFromTGoodsPriceOrTGoods(ByVal iGoodsID As Integer, ByVal iDeptID As Integer) As DataRow
        ' Returns the first TGoodsPrice row for this department and goods, else the TGoods row for
        ' the goods, else Nothing.
        Dim bIsTGoods As Boolean
        Dim myDS As DataSet
        Dim MyRow As DataRow = Nothing
        bIsTGoods = False
        myDS = PSelectWithTrans(" Select * from TGoodsPrice Where JDeptID =" & iDeptID & " and JGoodsID =" & iGoodsID)
        If myDS.Tables(0).Rows.Count = 0 Then
            bIsTGoods = True
        End If
        If bIsTGoods Then
            myDS = PSelectWithTrans(" Select * from TGoods Where JID =" & iGoodsID)
        End If
        If Not myDS Is Nothing Then
            If myDS.Tables(0).Rows.Count > 0 Then
                MyRow = myDS.Tables(0).Rows(0)
            End If
        End If
        Return MyRow
    End Function
    ''' <summary>
    ''' 根据源单生成单据编号
    ''' </summary>
    ''' <param name="iFuncID">对应的功能号</param>
    ''' <param name="iDeptID">对应的部门</param>
    ''' <param name="iY">对应的年</param>
    ''' <param name="iM">对应的月</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function PGetBillCode(ByVal iFuncID As Integer, ByVal iDeptID As Integer, ByVal iY As Integer, ByVal iM As Integer) As String
        ' Builds a code from TBillInfo's JCode for iFuncID, then the department, the last two
        ' characters of the year, the month, a dash and the sequence part, each number passed
        ' through ToLenStr with widths 3, 2 and 6 and the character 0; the sequence part is built
        ' from 0 and later replaced by PAutoUpdateAddBill.
        Dim oMyDS As DataSet
        Dim strVZNum, sCon As String
        Dim result As String = Nothing
        sCon = " Where JID =" & iFuncID
        oMyDS = Me.PSelectDS("TBillInfo", sCon)
        If oMyDS.Tables(0).Rows.Count > 0 Then
            result = oMyDS.Tables(0).Rows(0).Item("JCode")
        End If
        Dim strDeptID As String = oSystemLogic.ToLenStr(iDeptID, 3, "0"c)
        Dim strVIDNum As String = oSystemLogic.ToLenStr(0, 6, "0"c)
        Dim strMon As String = oSystemLogic.ToLenStr(iM, 2, "0"c)
        strVZNum = result + strDeptID + Right(CStr(iY), 2) + strMon + "-" + strVIDNum
        Return strVZNum
    End Function
    ''' <summary>
    ''' 取消单据，不删除子表中的记录
    ''' </summary>
    ''' <param name="sVTN">表名</param>
    ''' <param name="iJid">条件</param>
    ''' <param name="iDALPara"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function PCancelBill(ByVal sVTN As String, ByVal iJid As Integer, ByVal iDALPara() As Integer) As Integer Implements SystemShare.ITransBill.PCancelBill
        ' Cancels an unchecked bill: header and grid JUseID become -1, related codes or auxiliary
        ' rows are deleted, accounting and order-grid links are cleared, and member cards move
        ' back. Returns 0, -25004 when the bill is missing or the writes fail, or -25235 when
        ' JChkrID is above 0.
        Dim iReturn As Integer = 0
        Dim iResult As Integer
        Dim sGridVTN As String
        Dim CurDS, CurGridDS As DataSet
        Dim OldDs As DataSet = Nothing
        iResult = PBuildString(iDALPara)
        Dim curGridRow, curRow As DataRow
        If iResult < 0 Then
            Return iResult
        End If
        sCondition = " Where JID = " & iJid
        ' The bill and its related rows are read before the transaction starts; only the writes
        ' run inside it.
        CurDS = PSelectIntoDataset(sVTN, sCondition)
        If CurDS.Tables(0).Rows.Count = 0 Then Return -25004
        If CurDS.Tables(0).Rows(0).Item("JChkrID") > 0 Then '已审核的单据不允许取消，提示
            Return -25235
        End If
        iBillType = CurDS.Tables(0).Rows(0).Item("JBillType")
        CurDS.Tables(0).Rows(0).Item("JUseID") = -1


        Select Case iBillType
            Case 1513, 1514
                sGridVTN = "TSettleRelationGrid"
            Case 1515
                sGridVTN = "TSettleJointSaleGrid"
            Case 1903
                sGridVTN = "TMemberCardReplace"
            Case Else
                ' Other types derive the grid table by replacing the trailing Bill: TStockIOBill
                ' gives TStockIOGrid.
                sGridVTN = Left(sVTN, Len(sVTN) - 4)
                sGridVTN = sGridVTN & "Grid"
        End Select
        ' Type 1903 rows in TMemberCardReplace are matched by JID, all others by JBillID.
        If iBillType = 1903 Then
            sCondition = " Where JID = " & iJid
        Else
            sCondition = " Where JBillID = " & iJid
        End If


        CurGridDS = Me.PSelectIntoDataset(sGridVTN, sCondition)
        ' Grids without a JUseID column are written back unchanged.
        If CurGridDS.Tables(0).Columns.Contains("JUseID") Then
            For Each curGridRow In CurGridDS.Tables(0).Rows
                curGridRow.Item("JUseID") = -1
            Next
        End If

        sCondition = " Where JBillID = " & iJid
        Select Case sVTN
            Case "TPayCollectBill"
                OldDs = PSelectIntoDataset("TPayCollectGoodsGrid", sCondition)
            Case "TAccBill", "TShiftClrBill"
                OldDs = Nothing
            Case "TSettleBill" ''对于结算单删除空的分录
                OldDs = PSelectIntoDataset("TSettleConReturnGrid", sCondition)
            Case Else
                ' For other tables the related rows depend on the version's tens digit: 3 or 9
                ' means product codes, 6 stock aux rows, anything else none.
                Select Case Int(iVerID / 10)
                    Case 3, 9
                        OldDs = PSelectIntoDataset("TProductCode", sCondition)
                    Case 6
                        OldDs = PSelectIntoDataset("TStockIOGridAux", sCondition)
                End Select
        End Select
        ''''打开连接开始事物处理
        objConnection.Open()
        objTrans = objConnection.BeginTransaction()
        Try
            PUpdateByBuildCommand(CurDS)
            PUpdateByBuildCommand(CurGridDS)
            If Not OldDs Is Nothing Then
                If OldDs.Tables(0).Rows.Count > 0 Then
                    ' Every related row is marked deleted before the dataset is written.
                    For Each curRow In OldDs.Tables(0).Rows
                        curRow.Delete()
                    Next
                    Select Case sVTN
                        Case "TPayCollectBill", "TSettleBill"
                            PUpdateByBuildCommand(OldDs)
                        Case Else
                            Select Case Int(iVerID / 10)
                                Case 3, 9
                                    ' Every row here is deleted, so PUpdateProdCode stamps no
                                    ' JBillID and only passes the deletions to the write.
                                    PUpdateProdCode(OldDs)
                                Case 6
                                    '删除主表时，必须要将串码恢复可用
                                    PUpdateByBuildCommand(OldDs)
                            End Select

                    End Select
                End If
            End If
            If sVTN = "TAccBill" Then
                PClearIDByAutoBuildAccBill(iJid)
            End If
            If iBillType = 1303 Then
                ' Both update statements go into one command text so a single PUpdateByCmd call
                ' releases order-grid rows linked through either use field.
                Me.sCmdText = " Update TOrderGrid set JUseID2 =0,JUseBillType2=0 where JUseID2=" & iJid
                Me.sCmdText = Me.sCmdText & " Update TOrderGrid set JUseID3 =0,JUseBillType3=0 where JUseID3=" & iJid
                Me.PUpdateByCmd()
            End If

            Dim sVTN_bak As String = CurDS.Tables(0).TableName
            ' Operation 2 moves the bill's member cards to the department
            ' PUpdateTMemberCardUseDeptID picks for cancelling.
            If sVTN_bak = "TMemberCardIssueBill" Then PUpdateTMemberCardUseDeptID(2, CurDS.Tables(0).Rows(0), CurGridDS.Tables(0))

            objTrans.Commit()
        Catch ex As Exception
            objTrans.Rollback()
            iDBID = -25004
            iReturn = iDBID
            PSqlExceptionHandle(ex.ToString)
        Finally
            objConnection.Close()
        End Try
        Return iReturn
    End Function
    ''' <summary>
    ''' 删除结转或期初状态的票据
    ''' </summary>
    ''' <param name="sVTN">表名</param>
    ''' <param name="iJid">单据号</param>
    ''' <param name="iDALPara">操作类型数组</param>
    ''' <returns>0-直接成功  负-错误编号</returns>
    ''' <remarks></remarks>
    Public Function PDeleteBill(ByVal sVTN As String, ByVal iJid As Integer, ByVal iDALPara() As Integer) As Integer Implements SystemShare.ITransBill.PDeleteBill
        ' Deletes the header row and its grid rows in one transaction, the grid table named by
        ' replacing the trailing Bill with Grid. Returns 0 or -25004; unlike the other methods the
        ' exception is not passed to PSqlExceptionHandle.
        Dim iReturn As Integer = 0
        Dim iResult As Integer = PBuildString(iDALPara)
        Dim sDTN As String
        If iResult < 0 Then Return iResult
        Try
            objConnection.Open()
            objTrans = objConnection.BeginTransaction()
            ''删除由于红冲导致的临时单据引起的单据通知功能号的错误。
            If sVTN = "TAccBill" Then
                ' For TAccBill, links from other bills are cleared before the row is deleted,
                ' inside the same transaction.
                PClearIDByAutoBuildAccBill(iJid)
            End If
            Me.sCmdText = "Delete " & sVTN & " Where JID = " & iJid
            Me.PUpdateByCmd()
            sDTN = Left(sVTN, Len(sVTN) - 4)
            sDTN = sDTN & "Grid"
            Me.sCmdText = "Delete " & sDTN & " Where JBillID = " & iJid
            Me.PUpdateByCmd()
            objTrans.Commit()
        Catch ex As Exception
            PRollbackTrans()
            iReturn = -25004
        Finally
            objConnection.Close()
        End Try
        Return iReturn
    End Function
    ''' <summary>
    ''' 清除自动生成的主单的流程调拨单号
    ''' </summary>
    ''' <param name="iJID">主单流程单号</param>
    ''' <remarks></remarks>
    Private Sub PClearIDByAutoBuildAccBill(ByVal iJID As Integer)
        ' Clears other bills' links to an automatically built TAccBill, only when its JAutoBillID
        ' is above 0. All updates are joined into one command text run once, inside the caller's
        ' transaction.
        Dim oMainDS As DataSet = PSelectWithTrans("Select * from TAccBill Where JID =" & iJID)
        If oMainDS.Tables(0).Rows.Count > 0 Then
            If oMainDS.Tables(0).Rows(0).Item("JAutoBillID") > 0 Then
                Dim sVTN As String
                Dim arrVTN() As String = {"TStockIOBill", "TConstructionBill", "TAdjBill", "TPayCollectBill", "TIncomeExpensesBill", "TBankTransBill", "TInOneAccBill", _
                                          "TPosBillHist", "TInvoiceBill", "TSettleBill", "TFixAsset", "TFixAssetChangeBill", "TFixAssetDecrease", "TDepreciation"}
                Me.sCmdText = ""
                For Each sVTN In arrVTN
                    '不同的字段。
                    Select Case sVTN
                        Case "TFixAsset", "TFixAssetChangeBill", "TFixAssetDecrease", "TDepreciation"
                            Me.sCmdText = Me.sCmdText & " update " & sVTN & " set JAccJID=0 where JAccJID = " & iJID.ToString
                        Case Else
                            ' JAccBillID % 1000 keeps the last three digits, so 123456 becomes
                            ' 456, and JAccJID is set to 0.
                            Me.sCmdText = Me.sCmdText & " update " & sVTN & " set JAccBillID =JAccBillID%1000,JAccJID=0 where JAccJID = " & iJID.ToString
                            If sVTN = "TStockIOBill" OrElse sVTN = "TPosBillHist" Then
                                ' For cost links, with integer arithmetic the thousands-and-up
                                ' part is kept and the hundreds digit dropped: 123456 becomes
                                ' 123000 + 56 = 123056. A row also linked through JAccJID was
                                ' already cut to 456 by the earlier statement and becomes 56.
                                Me.sCmdText = Me.sCmdText & " update " & sVTN & " set JAccBillID =(JAccBillID/1000)*1000 + JAccBillID%100 ,JACCCostJID=0 where JACCCostJID = " & iJID.ToString
                            End If
                    End Select

                Next
                Me.PUpdateByCmd()
            End If
        End If

    End Sub
    ''' <summary>
    ''' 完成单据
    ''' </summary>
    ''' <param name="sVTN">表名</param>
    ''' <param name="iJid">单据号</param>
    ''' <param name="iDALPara">传入的参数数组</param>
    ''' <returns>0-直接成功  负-错误编号</returns>
    ''' <remarks></remarks>
    Public Function PCompleteBill(ByVal sVTN As String, ByVal iJid As Integer, ByVal iDALPara() As Integer) As Integer Implements SystemShare.ITransBill.PCompleteBill
        ' Marks a bill complete by setting its JUseID to -2 in a transaction. Returns 0 or -25004;
        ' a JID with no row throws at Rows(0) before the connection opens, outside the Try.
        Dim iReturn As Integer = 0
        Dim CurDs As DataSet
        Dim iResult As Integer = PBuildString(iDALPara)
        If iResult < 0 Then Return iResult
        sCondition = " Where JID = " & iJid
        CurDs = PSelectIntoDataset(sVTN, sCondition)
        CurDs.Tables(0).Rows(0).Item("JUseID") = -2
        objConnection.Open()
        objTrans = objConnection.BeginTransaction()
        Try
            PUpdateByBuildCommand(CurDs)
            objTrans.Commit()
        Catch ex As Exception
            objTrans.Rollback()
            iDBID = -25004
            iReturn = iDBID
            PSqlExceptionHandle(ex.ToString)
        Finally
            objConnection.Close()
        End Try
        Return iReturn
    End Function
#End Region
    ''' <summary>
    ''' Copies uploaded data into MyDataSet according to iUpdateType; values without a case,
    ''' including the 0 set by PAutoUpdateAddBill, change nothing.
    ''' </summary>
    Protected Overrides Sub PPassDataSet(ByVal myUpDataSet As DataSet, Optional ByVal sColName As String = "")
        ''将传递过来的DataSet的值传回MyDataSet
        Dim oNewRow As DataRow
        Select Case iUpdateType
            Case 1, 11
                ' Cases 1 and 11 append a new row carrying the first uploaded row of the
                ' sVTableName table; 11 also sets its JID to iVID.
                objRow = MyDataSet.Tables(0).NewRow
                UpRow = myUpDataSet.Tables(sVTableName).Rows(0)
                objRow.ItemArray = UpRow.ItemArray
                MyDataSet.Tables(0).Rows.Add(objRow)
                If iUpdateType = 11 Then objRow.Item("JID") = iVID
            Case 2
                ' Case 2 overwrites the first row's values with the uploaded row's.
                objRow = MyDataSet.Tables(sVTableName).Rows(0)
                UpRow = myUpDataSet.Tables(sVTableName).Rows(0)
                objRow.ItemArray = UpRow.ItemArray
            Case 3 '删除要清空数据集，
                ' Cases 3 and 5 first let PRemoveDelRow handle deleted rows, then replace the
                ' contents with the uploaded dataset.
                PRemoveDelRow(MyDataSet, myUpDataSet)
                MyDataSet.Clear()
                MyDataSet.Merge(myUpDataSet)
            Case 5
                PRemoveDelRow(MyDataSet, myUpDataSet)
                MyDataSet.Clear()
                MyDataSet.Merge(myUpDataSet)
            Case 8
                MyDataSet.Clear()
                ' Case 8 replaces the contents; uploaded columns absent from MyDataSet are
                ' ignored.
                MyDataSet.Merge(myUpDataSet, False, MissingSchemaAction.Ignore)
            Case 12
                ' Case 12 merges and stamps JBillID with iVID on every row.
                MyDataSet.Merge(myUpDataSet, False, MissingSchemaAction.Ignore)
                For Each DRowMast As DataRow In MyDataSet.Tables(0).Rows
                    DRowMast.Item("JBillID") = iVID
                Next
            Case 13 '删除要清空数据集，
                PRemoveDelRow(MyDataSet, myUpDataSet)
                MyDataSet.Clear()
                MyDataSet.Merge(myUpDataSet, False, MissingSchemaAction.Ignore)
                For Each DRow1 As DataRow In MyDataSet.Tables(0).Rows
                    If Not DRow1.RowState = DataRowState.Deleted Then
                        ' Null is replaced before the zero test, so the comparison with 0 never
                        ' sees DBNull; rows whose JBillID is null or 0 get iVID, others keep
                        ' theirs.
                        If DRow1.Item("JBillID") Is DBNull.Value Then
                            DRow1.Item("JBillID") = iVID
                        End If
                        If DRow1.Item("JBillID") = 0 Then
                            DRow1.Item("JBillID") = iVID
                        End If
                    End If
                Next
            Case 14 ''检查单号时，增加单号的计数。
                oNewRow = MyDataSet.Tables(0).Rows(0)
                ' Case 14 increments the counter: a JBillLastNO of 41 becomes 42.
                oNewRow("JBillLastNO") += 1
            Case 15 ''自动生单 增加
                MyDataSet.Clear()
                MyDataSet.Merge(myUpDataSet, False, MissingSchemaAction.Ignore)
            Case 16, 18 ''自动生单 修改（删除）
                PRemoveDelRow(MyDataSet, myUpDataSet)
                MyDataSet.Clear()
                MyDataSet.Merge(myUpDataSet, False, MissingSchemaAction.Ignore)
                For Each DRow2 As DataRow In MyDataSet.Tables(0).Rows
                    If Not DRow2.RowState = DataRowState.Deleted Then
                        ' Cases 16 and 18 replace the contents like case 13 but fill
                        ' JShiftClrBillID, null first and then 0, on non-deleted rows.
                        If DRow2.Item("JShiftClrBillID") Is DBNull.Value Then
                            DRow2.Item("JShiftClrBillID") = iVID
                        End If
                        If DRow2.Item("JShiftClrBillID") = 0 Then
                            DRow2.Item("JShiftClrBillID") = iVID
                        End If
                    End If
                Next
            Case 17 ''生单修改单号
                MyDataSet.Merge(myUpDataSet, False, MissingSchemaAction.Ignore)
                For Each DRow3 As DataRow In MyDataSet.Tables(0).Rows
                    ' Case 17 merges and stamps JShiftClrBillID with iVID on every row.
                    DRow3.Item("JShiftClrBillID") = iVID
                Next
            Case 35
                MyDataSet.Merge(myUpDataSet, False, MissingSchemaAction.Ignore)
                For Each DRow4 As DataRow In MyDataSet.Tables(0).Rows
                    ' Case 35 merges and stamps JBillID on every non-deleted row.
                    If Not DRow4.RowState = DataRowState.Deleted Then DRow4.Item("JBillID") = iVID
                Next
        End Select
    End Sub
    ''' <summary>
    ''' 求一个DataTable的某一列的和
    ''' </summary>
    ''' <param name="SumTable">数据表</param>
    ''' <param name="sCol">求和的列的字段名</param>
    ''' <returns>返回一个decimal的和，未求和时返回0 </returns>
    ''' <remarks></remarks>
    Private Function PSumTable(ByVal SumTable As DataTable, ByVal sCol As String) As Decimal
        ' Sums a column over rows that are neither deleted nor null: values 5, null and 7 give 12;
        ' an empty table gives 0.
        Dim idcmSum As Decimal = 0
        For Each tmprow As DataRow In SumTable.Rows
            If Not tmprow.RowState = DataRowState.Deleted Then
                If tmprow(sCol) IsNot DBNull.Value Then
                    idcmSum = idcmSum + tmprow(sCol)
                End If
            End If
        Next
        Return idcmSum
    End Function
    ''' <summary>
    ''' 更新会员卡的使用部门
    ''' </summary>
    ''' <param name="iOperationType">更新类型，新增为1，取消为2</param>
    ''' <param name="oBillRow">表头一行</param>
    ''' <param name="oGridTable">分录</param>
    ''' <remarks></remarks>
    Private Sub PUpdateTMemberCardUseDeptID(ByVal iOperationType As Integer, ByVal oBillRow As DataRow, ByVal oGridTable As DataTable)
        ' For JInOutType 1, issuing (operation 1) uses JSecondDeptID and cancelling (2) uses
        ' JDeptID; type 2 reverses this, and any other type leaves the department ID at 0. Cards
        ' are updated only when JOutMethod is 0, and their JStateID is set to 1 for both
        ' operations.
        Dim iUseDeptID As Integer
        Dim sCardCon As String
        Select Case Convert.ToInt32(oBillRow.Item("JInOutType"))
            Case 1
                If iOperationType = 1 Then
                    iUseDeptID = oBillRow.Item("JSecondDeptID")
                ElseIf iOperationType = 2 Then
                    iUseDeptID = oBillRow.Item("JDeptID")
                End If
            Case 2
                If iOperationType = 1 Then
                    iUseDeptID = oBillRow.Item("JDeptID")
                ElseIf iOperationType = 2 Then
                    iUseDeptID = oBillRow.Item("JSecondDeptID")
                End If
        End Select
        If oBillRow.Item("JOutMethod") = 0 Then
            ' The grid's JCardID values are joined into an in-list naming the cards to update.
            sCardCon = oSystemLogic.PConDataColValToArray(oGridTable, "JCardID")
            sCmdText = " Update TMemberCard set JDeptID = " & iUseDeptID & ",JStateID =1 Where JID in " & sCardCon
            PUpdateByCmd()
        End If

    End Sub
    Public Function PUpdatebyCmd2(ByVal sCmdText1 As String, ByVal sCmdText2 As String, ByVal iDALPara() As Integer) As Boolean Implements SystemShare.ITransBill.PUpdatebyCmd2
        ' Runs two commands in one transaction and returns True only when both succeed; a negative
        ' PBuildString result returns False at once, and any failure returns False after rollback.
        Dim bRet As Boolean = False
        Dim iResult As Integer = PBuildString(iDALPara)
        If iResult < 0 Then Return bRet
        objConnection.Open()
        objTrans = objConnection.BeginTransaction()
        Try
            sCmdText = sCmdText1
            PUpdateByCmd()
            sCmdText = sCmdText2
            PUpdateByCmd()
            objTrans.Commit()
            bRet = True
        Catch ex As Exception
            objTrans.Rollback()
            iDBID = -25004
            PSqlExceptionHandle(ex.ToString)
        Finally
            objConnection.Close()
        End Try
        Return bRet
    End Function
End Class
