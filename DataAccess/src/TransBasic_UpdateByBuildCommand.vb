' Pushes uploaded DataSet changes to the database through a data adapter. PUpdateByBuildCommand
' first gets the update type, then fills the class-level MyDataSet with the target table's current
' rows. It then lets PPassDataSet move the uploaded rows into MyDataSet according to iUpdateType,
' and finally calls the adapter's Update. PPassDataSet relies on PRemoveDelRow to discard uploaded
' deletions and edits whose JID is not among the fetched rows, and it stamps keys, year and month
' from the fields iVID, iCurrYear and iCurrMonth. PUseInform builds notice rows for the users
' configured in TInformBasic and saves them through the same PUpdateByBuildCommand path, sharing
' MyDataSet and UpRow with it.
Option Strict Off
Option Explicit On
Imports SystemShare
Imports System.Data
Imports System.Data.SqlClient

Partial Public Class TransBasic
    Inherits MarshalByRefObject
    Implements ITransBasic

#Region " 私有函数 "
    ''' <summary>
    ''' 调用表 TTableID 中的字段，查找表的ID号
    ''' </summary>
    ''' <param name="sTableName">表名</param>
    ''' <returns>表的ID号</returns>
    Private Function PFindTableID(ByVal sTableName As String) As Integer
        Dim myRow() As DataRow
        myRow = MiddleLayerPara.oTableIDDS.Tables(0).Select("JTableName ='" _
            & sTableName & "'", "JTableName")
        ' When no cached row matches the name, the function value is never assigned, so the
        ' Integer default 0 is returned.
        If myRow.Length > 0 Then
            PFindTableID = myRow(0).Item("JTableID")
        End If
    End Function
    ''' <summary>
    ''' Trims myUpDataSet so the adapter only acts on rows that still exist in the fetched
    ''' MyDataSet. Deleted or modified uploaded rows whose JID is absent there are removed outright,
    ''' and all other rows keep their state.
    ''' </summary>
    Protected Sub PRemoveDelRow(ByVal MyDataSet As DataSet, ByRef myUpDataSet As DataSet)

        ''从上传的数据集中删掉那些无关的已删除记录
        '将上传数据集中已删除的记录标志进行改变，
        '以保证表中有此记录，以便能够写入数据库，删除表中记录。

        ''当数据集中没有主键时 删除没有必要 
        If MyDataSet.Tables(0).Columns(0).ColumnName <> "JID" Then Exit Sub
        Dim TempRowState As DataRowState
        ' iRow indexes the current row separately from i, because Delete followed by AcceptChanges
        ' removes a row and the next one slides into the same index. The loop still runs the
        ' original row count. For rows [Deleted JID 5 not fetched, Modified JID 7 fetched, Added],
        ' iRow is 0, 0, 1 across the passes, and two rows remain.
        Dim iRow As Integer = 0
        For i As Integer = 0 To myUpDataSet.Tables(0).Rows.Count - 1
            ' UpRow is a class-level field, also written by PPassDataSet and PUseInform.
            UpRow = myUpDataSet.Tables(0).Rows(iRow)
            TempRowState = UpRow.RowState
            If TempRowState = DataRowState.Deleted Then
                ' A Deleted row's current values cannot be read, so its changes are rejected first
                ' to get the JID back for the lookup.
                UpRow.RejectChanges()
                If MyDataSet.Tables(0).Select("JID = " & UpRow.Item("JID")).Length = 0 Then
                    ' Deleting and then accepting detaches the row, so the adapter sends no DELETE
                    ' for a record the fetch did not return, and iRow stays put.
                    UpRow.Delete()
                    UpRow.AcceptChanges()
                Else
                    ' Deleting again after RejectChanges restores the Deleted state, so the
                    ' adapter still issues the DELETE.
                    UpRow.Delete()
                    iRow += 1
                End If
            ElseIf TempRowState = DataRowState.Modified Then
                ' An edit to a record missing from the fetched rows is dropped the same way,
                ' instead of becoming an UPDATE that matches no row.
                If MyDataSet.Tables(0).Select("JID = " & UpRow.Item("JID")).Length = 0 Then
                    UpRow.Delete()
                    UpRow.AcceptChanges()
                Else
                    iRow += 1
                End If
            Else
                ' Added and Unchanged rows are kept as they are.
                iRow += 1
            End If
        Next

    End Sub
    ''' <summary>
    ''' 为存储上传数据做准备，放在MyDataSet中
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overridable Sub PPassDataSet(ByVal myUpDataSet As DataSet, Optional ByVal sColName As String = "")
        ' iUpdateType decides how uploaded rows reach MyDataSet; any value not listed leaves
        ' MyDataSet exactly as the adapter filled it.
        Select Case iUpdateType

            ' Single-record edit: copying the ItemArray onto the first fetched row marks it
            ' Modified, so Update sends an UPDATE. Only row 0 of each set is used.
            Case 2
                '只需要将上传数据传递过去
                objRow = MyDataSet.Tables(sVTableName).Rows(0)
                UpRow = myUpDataSet.Tables(sVTableName).Rows(0)
                objRow.ItemArray = UpRow.ItemArray
            ' Inserts only the first uploaded row as a new Added row. ItemArray assigns values by
            ' position, so the uploaded columns must line up with the fetched schema.
            Case 1, 11, 111, 112   '用dataset.add只使最新的被增加到dataset中
                objRow = MyDataSet.Tables(0).NewRow
                '只需要将上传数据传递过去
                UpRow = myUpDataSet.Tables(sVTableName).Rows(0)
                objRow.ItemArray = UpRow.ItemArray
                MyDataSet.Tables(0).Rows.Add(objRow)
                ' After the row is added, the subtypes overwrite key columns with iVID and stamp
                ' the current year and month. For 111 and 112 the closing amount starts equal to
                ' the opening one, so JOpenAmt 500 gives JEndAmt 500.
                Select Case iUpdateType
                    Case 11
                        objRow("JID") = iVID
                    Case 111
                        objRow("JBankID") = iVID
                        objRow("JYear") = iCurrYear
                        objRow("JMonth") = iCurrMonth
                        objRow("JEndAmt") = objRow("JOpenAmt")
                    Case 112
                        objRow("JAccID") = iVID
                        objRow("JYear") = iCurrYear
                        objRow("JMonth") = iCurrMonth
                        objRow("JEndAmt") = objRow("JOpenAmt")
                End Select
            Case 3
                ''删除表中的那些当前不需要更新的记录

                PRemoveDelRow(MyDataSet, myUpDataSet)
                ' The fetched rows are discarded and the pruned uploaded rows are merged in with
                ' their row states, so Update issues INSERT, UPDATE or DELETE per row. Here the
                ' fetch only served PRemoveDelRow's JID checks.
                MyDataSet.Clear()
                MyDataSet.Merge(myUpDataSet)

                If MyDataSet.Tables(0).TableName = "TFixAssetDept" Then

                    For Each dr As DataRow In MyDataSet.Tables(0).Rows
                        If dr.RowState <> DataRowState.Deleted Then
                            ' OrElse keeps the zero comparison from running on DBNull; rows with
                            ' no asset ID yet are linked to iVID.
                            If IsDBNull(dr("JFixAssetID")) OrElse dr("JFixAssetID") = 0 Then
                                dr("JFixAssetID") = iVID
                            End If
                        End If
                    Next
                End If
            Case 5
                PRemoveDelRow(MyDataSet, myUpDataSet)
                MyDataSet.Clear()
                ' MissingSchemaAction.Ignore drops uploaded columns that are not in the fetched
                ' schema instead of adding them to MyDataSet.
                MyDataSet.Merge(myUpDataSet, False, MissingSchemaAction.Ignore)
                If MyDataSet.Tables(0).TableName = "TStockAcc" Then
                    For Each dr As DataRow In MyDataSet.Tables(0).Rows
                        If dr.RowState <> DataRowState.Deleted Then
                            ' Current stock starts equal to the opening quantity and amount, dated
                            ' to the current year and month.
                            dr("JStockQty") = dr("JOpenQty")
                            dr("JStockAmt") = dr("JOpenAmt")
                            dr("JYear") = iCurrYear
                            dr("JMonth") = iCurrMonth
                        End If
                    Next
                End If
                If MyDataSet.Tables(0).TableName = "TFixAssetAcc" Then
                    For Each dr As DataRow In MyDataSet.Tables(0).Rows
                        If dr.RowState <> DataRowState.Deleted Then
                            If IsDBNull(dr("JFixAssetID")) OrElse dr("JFixAssetID") = 0 Then
                                dr("JFixAssetID") = iVID
                            End If
                        End If
                    Next
                End If
                If MyDataSet.Tables(0).TableName = "TPayCollectAcc" Then
                    For Each dr As DataRow In MyDataSet.Tables(0).Rows
                        If dr.RowState <> DataRowState.Deleted Then
                            ' The closing amount starts equal to the opening amount for the
                            ' current period.
                            dr("JEndAmt") = dr("JOpenAmt")
                            dr("JYear") = iCurrYear
                            dr("JMonth") = iCurrMonth
                        End If
                    Next
                End If
                If MyDataSet.Tables(0).TableName = "TLoanConsAcc" Then
                    For Each dr As DataRow In MyDataSet.Tables(0).Rows
                        If dr.RowState <> DataRowState.Deleted Then
                            dr("JStockQty") = dr("JOpenQty")
                            dr("JStockAmt") = dr("JOpenAmt")
                            dr("JYear") = iCurrYear
                            dr("JMonth") = iCurrMonth
                        End If
                    Next
                End If
            Case 6 '期初库存 只生成预算数据，形成内存表添加到数据库

                ' Each uploaded row yields 24 rows from oSystemLogic.PInsertRows: months 1 to 12
                ' for iCurrYear and again for the next year, each with JbillLastNO 0. Three
                ' uploaded rows give 72 rows, and the uploaded rows themselves are not copied into
                ' MyDataSet.
                For Each dr As DataRow In myUpDataSet.Tables(0).Rows
                    For i As Integer = 1 To 12
                        objRow = oSystemLogic.PInsertRows(MyDataSet)
                        objRow("JDeptID") = iVID
                        objRow("JBillInfoID") = dr("JID")
                        objRow("JbillLastNO") = 0
                        objRow("JMonthNO") = i
                        objRow("JYear") = iCurrYear

                        objRow = oSystemLogic.PInsertRows(MyDataSet)
                        objRow("JDeptID") = iVID
                        objRow("JBillInfoID") = dr("JID")
                        objRow("JbillLastNO") = 0
                        objRow("JMonthNO") = i
                        objRow("JYear") = iCurrYear + 1
                    Next
                Next
            Case 7
                Dim sFuncKey As String = ""
                PRemoveDelRow(MyDataSet, myUpDataSet)
                MyDataSet.Clear()
                MyDataSet.Merge(myUpDataSet)
                ' The key column is chosen by table name; rows whose key is still DBNull take
                ' iVID.
                If MyDataSet.Tables(0).TableName = "TUserFunc" Then
                    sFuncKey = "JUserID"
                ElseIf MyDataSet.Tables(0).TableName = "TUserGroupFunc" Then
                    sFuncKey = "JUserGroupID"
                End If
                For Each dr As DataRow In MyDataSet.Tables(0).Rows
                    If dr.RowState <> DataRowState.Deleted Then
                        If dr(sFuncKey) Is System.DBNull.Value Then '新增记录更新对应用户ID
                            dr(sFuncKey) = iVID
                        End If
                    End If
                Next
            Case 9
                ' Plain replacement: there is no pruning of missing JIDs, and the default Merge
                ' adds any uploaded columns missing from the fetched schema.
                MyDataSet.Clear()
                MyDataSet.Merge(myUpDataSet)
            Case 28, 29
                '删除表中的那些当前不需要更新的记录
                PRemoveDelRow(MyDataSet, myUpDataSet)
                MyDataSet.Clear()
                MyDataSet.Merge(myUpDataSet, False, MissingSchemaAction.Ignore)

            Case 12
                ' Merged without Clear, so the fetched rows stay alongside the uploaded ones.
                ' Every non-deleted row, fetched or uploaded, gets JBillID set to iVID.
                MyDataSet.Merge(myUpDataSet, False, MissingSchemaAction.Ignore)

                For Each dr As DataRow In MyDataSet.Tables(0).Rows
                    If dr.RowState <> DataRowState.Deleted Then
                        dr("JBillID") = iVID
                    End If
                Next
            Case 13
                ''删除表中的那些当前不需要更新的记录
                PRemoveDelRow(MyDataSet, myUpDataSet)
                MyDataSet.Clear()
                MyDataSet.Merge(myUpDataSet, False, MissingSchemaAction.Ignore)
                For Each dr As DataRow In MyDataSet.Tables(0).Rows
                    If dr.RowState <> DataRowState.Deleted Then
                        ' Only rows without a bill ID (DBNull or 0) take iVID. The second test
                        ' runs after the first may have assigned it, so it never compares DBNull
                        ' to 0.
                        If dr("JBillID") Is System.DBNull.Value Then
                            dr("JBillID") = iVID
                        End If
                        If dr("JBillID") = 0 Then
                            dr("JBillID") = iVID
                        End If
                    End If
                Next
            Case 31
                ' Same pattern as type 12; only the stamped key column differs in types 31 to 36.
                MyDataSet.Merge(myUpDataSet, False, MissingSchemaAction.Ignore)

                For Each dr As DataRow In MyDataSet.Tables(0).Rows
                    If dr.RowState <> DataRowState.Deleted Then
                        dr("JGoodsID") = iVID
                    End If
                Next
            Case 32
                MyDataSet.Merge(myUpDataSet, False, MissingSchemaAction.Ignore)

                For Each dr As DataRow In MyDataSet.Tables(0).Rows
                    If dr.RowState <> DataRowState.Deleted Then
                        dr("JSupplyID") = iVID
                    End If
                Next
            Case 33
                MyDataSet.Merge(myUpDataSet, False, MissingSchemaAction.Ignore)

                For Each dr As DataRow In MyDataSet.Tables(0).Rows
                    If dr.RowState <> DataRowState.Deleted Then
                        dr("JAccountID") = iVID
                    End If
                Next
            Case 34
                MyDataSet.Merge(myUpDataSet, False, MissingSchemaAction.Ignore)

                For Each dr As DataRow In MyDataSet.Tables(0).Rows
                    If dr.RowState <> DataRowState.Deleted Then
                        dr("JPromoSaleID") = iVID
                    End If
                Next
            Case 36
                MyDataSet.Merge(myUpDataSet, False, MissingSchemaAction.Ignore)

                For Each dr As DataRow In MyDataSet.Tables(0).Rows
                    If dr.RowState <> DataRowState.Deleted Then
                        dr("JSaveCardClassID") = iVID
                    End If
                Next
            Case 35
                ' Only a TPreCollect upload is merged; any other table leaves MyDataSet as
                ' fetched.
                If myUpDataSet.Tables(0).TableName = "TPreCollect" Then
                    MyDataSet.Merge(myUpDataSet, False, MissingSchemaAction.Ignore)

                    For Each dr As DataRow In MyDataSet.Tables(0).Rows
                        If dr.RowState <> DataRowState.Deleted Then
                            dr("JBillID") = iVID
                        End If
                    Next
                End If

        End Select

    End Sub



    ''' <summary>
    ''' 通过生成命令方法对数据库进行更新
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>不管是单行还是多行记录都用此方法，该方法为所有表共用</remarks>
    Protected Function PUpdateByBuildCommand(ByVal UpDataSet As DataSet) As Integer
        ' A missing set or an empty first table returns 0 before any database work is done.
        If UpDataSet Is Nothing Then
            Return 0
        End If
        If UpDataSet.Tables(0).Rows.Count = 0 Then
            Return 0
        End If

        ' Runs ahead of the fetch and of PPassDataSet, both of which depend on the type-specific
        ' fields.
        PGetUpdateType(UpDataSet)
        ' A fresh MyDataSet is built on each call, so a nested call such as the one from
        ' PUseInform replaces the previous contents.
        MyDataSet = New DataSet
        Try
            '初始化 Insert,Updat,Delete命令生成器
            PBuildCommand(True)

            ''首先检索与上传数据相同结构的数据集
            objDataAdapter.Fill(MyDataSet, sVTableName)

            '将上传数据传递到数据集中
            PPassDataSet(UpDataSet)
            '更新数据库
            If iUpdateType = 1 Or iUpdateType = 28 Or iUpdateType = 15 Then
                '加入事件用于打印出SQL语句
                AddHandler objDataAdapter.RowUpdated, AddressOf OnRowUpdated
            End If
            ' Update acts on each row's RowState in the named table, so the states prepared by
            ' PPassDataSet decide which commands run.
            objDataAdapter.Update(MyDataSet, sVTableName)
            ' The handler is attached only for types 1, 15 and 28 and removed after Update, so
            ' repeated calls do not stack handlers.
            If iUpdateType = 1 Or iUpdateType = 28 Or iUpdateType = 15 Then
                RemoveHandler objDataAdapter.RowUpdated, AddressOf OnRowUpdated
            End If

        Catch ex As Exception
            Throw ex
        Finally
        End Try

        '将新生成的ID传回客户端
        Select Case iUpdateType
            ' The insert and single-record types hand iVID back to the caller as the record's ID;
            ' all other types return 0.
            Case 1, 2, 15, 28, 29
                Return iVID
            Case Else
                Return 0
        End Select

    End Function
    ''' <summary>
    ''' 清空数据集中记录
    ''' </summary>
    ''' <param name="oDS"></param>
    ''' <remarks></remarks>
    Protected Sub PDelDSRecord(ByRef oDS As DataSet)
        Dim i As Integer
        For i = 0 To oDS.Tables(0).Rows.Count - 1
            ' Rows are only marked Deleted, not removed, so a later adapter Update can issue
            ' DELETEs for them.
            oDS.Tables(0).Rows(i).Delete()
        Next
    End Sub
    ''' <summary>
    ''' 通用方法，取信息通告信息
    ''' </summary>
    ''' <param name="oRow"></param>
    ''' <remarks></remarks>
    Protected Sub PUseInform(ByVal oRow As DataRow, ByVal iOperationID As Integer)
        ' iUseInform must be positive for any notice to be built.
        If iUseInform > 0 Then
            Dim ods, oNotifyDS As DataSet
            ods = New DataSet
            oNotifyDS = New DataSet
            ' Under Option Strict Off, this comparison is late-bound on the column value.
            If oRow("JBillType") = 1308 Or oRow("JBillType") = 1309 Then
                '客服中心的业务通知 即客服提醒 不通知业务人员 1308客户生日提醒 1309客户满意度  不需要通知
                Exit Sub
            End If

            ' For these bill types, only operations 35010, 20045, 20046, 35040 and 20018 query
            ' recipients. Other operations leave ods as an empty DataSet with no tables, so no
            ' notice is sent.
            Select Case CInt(oRow("JBillType"))
                Case 1205, 1216, 1303, 1103, 1203, 1106, 1206
                    Select Case iOperationID
                        Case 35010, 20045, 20046
                            ods = PSelectDS("TInformBasic", " Where JDeptID = " & CInt(oRow("JDeptID")) _
                              & " and JBillType = " & CInt(oRow("JBillType")) _
                              & " and JOperationID = " & iOperationID _
                              & " and (JSecondDeptID =" & CInt(oRow("JSecondDeptID")) _
                             & " or( JSecondDeptID=0 and JUserID>0))")
                        Case 35040, 20018   '20018 与 35040 合并处理
                            ' 20018 is folded into 35040 before the query. Recipients match the
                            ' bill's department or second department, or are set up with second
                            ' department 0 and a user.
                            If iOperationID = 20018 Then iOperationID = 35040
                            ods = PSelectDS("TInformBasic", " Where JDeptID = " & CInt(oRow("JDeptID")) _
                                & " and JBillType = " & CInt(oRow("JBillType")) _
                                & " and JOperationID = " & iOperationID _
                               & " and (JSecondDeptID =" & CInt(oRow("JDeptID")) _
                               & " or JSecondDeptID=" & CInt(oRow("JSecondDeptID")) _
                              & " or( JSecondDeptID=0 and JUserID>0))")
                    End Select

                Case Else
                    If iOperationID = 35040 And oRow("JBillType") = 1301 Then
                        ' For bill type 1301 under 35040, JSupplyType 1 limits recipients to users
                        ' linked to the second department in TUserDeptFunc. Contains guards tables
                        ' that lack that column.
                        If oRow.Table.Columns.Contains("JSupplyType") AndAlso oRow("JSupplyType") = 1 Then
                            ods = PSelectDS("TInformBasic", " Where JDeptID = " & CInt(oRow("JDeptID")) _
                           & " and JBillType = " & CInt(oRow("JBillType")) _
                           & " and JOperationID = " & iOperationID _
                           & " and JUserID in (select JUserID from TUserDeptFunc Where JDeptID = " _
                           & CInt(oRow("JSecondDeptID")) & " )")

                        Else
                            ods = PSelectDS("TInformBasic", " Where JDeptID = " & CInt(oRow("JDeptID")) _
                    & " and JBillType = " & CInt(oRow("JBillType")) _
                    & " and JOperationID = " & iOperationID)
                        End If
                    Else
                        ods = PSelectDS("TInformBasic", " Where JDeptID = " & CInt(oRow("JDeptID")) _
                    & " and JBillType = " & CInt(oRow("JBillType")) _
                    & " and JOperationID = " & iOperationID)
                    End If

            End Select
            ' Nothing is written unless the query returned at least one recipient row.
            If Not ods Is Nothing Then
                If ods.Tables.Count > 0 AndAlso ods.Tables(0).Rows.Count > 0 Then
                    oNotifyDS = oSystemLogic.PBiuldInformTextDS
                    For Each dr As DataRow In ods.Tables(0).Rows
                        ' Each recipient gets one notice row, sent as the bill's input user, with
                        ' the configured text prefixed by the bill code, and JReadID 0.
                        UpRow = oSystemLogic.PInsertRows(oNotifyDS)
                        UpRow("JUserID") = dr("JUserID")
                        UpRow("JSenderID") = oRow("JInputrID")
                        UpRow("JText") = " 业务通知： 单据编号：[" & oRow("JBillCode") & "]" & dr("JInformText")
                        UpRow("JSenderDate") = Now()
                        UpRow("JReadID") = 0
                    Next

                    ' Saves through the same generic path, which replaces MyDataSet, so the caller
                    ' must read anything it still needs from an earlier update before calling
                    ' PUseInform.
                    PUpdateByBuildCommand(oNotifyDS)
                End If
            End If
        End If
    End Sub
#End Region
End Class
