Option Strict Off
Imports System.Data.SqlClient
Imports System
Imports System.Data
Public Class DataAccess
    Dim objConnection As New SqlConnection
    Dim objDataAdapter As New SqlDataAdapter
    Dim objTrans As SqlTransaction
    Dim objBuilder As SqlCommandBuilder
    Dim MyDataSet As New DataSet
    Dim sCondition As String
    Dim sVTableName As String
    Dim iUpdateType As Integer
    Dim iVID As Integer
    Dim objRow As DataRow
    Public Function PTestConnection(ByVal sDBName As String) As Boolean
        Dim bReturn As Boolean = False
        Dim sCon As String = PGetSQLUserAndPw(sDBName)
        Try
            objConnection.ConnectionString = sCon
            objConnection.Open()
            bReturn = True

        Catch ex As Exception
            bReturn = False
        Finally
            objConnection.Close()
        End Try
        Return bReturn
    End Function

    Public Function PUpdateImportBasicData(ByVal sDBName As String, ByVal MyUpDataSet As DataSet, ByVal iFunctionID As Integer) As Integer
        Dim iReturn As Integer = 1
        Dim DS_Supplier As DataSet  '供应链编码
        Dim DS_GoodsClass As DataSet  '商品分类编码/折扣率
        Dim DS_AuxiClass As DataSet  '辅助属性分类
        Dim rsDataset As DataSet
        Dim objInsertSupClient As DataRow
        Dim rsClientDataset As DataSet
        Dim rsSupplierDept As DataSet
        Dim objInsertSupplierDept As DataRow
        Dim DS_Group As DataSet
        Dim i As Integer
        DS_Supplier = New DataSet
        DS_GoodsClass = New DataSet
        DS_AuxiClass = New DataSet
        Try
            objTrans = Nothing
            objConnection.ConnectionString = PGetSQLUserAndPw(sDBName)
            objConnection.Open()
            objTrans = objConnection.BeginTransaction

            Select Case iFunctionID
                Case 30900 '商品档案
                    DS_Supplier = PSelectWithTrans("select JID,JSupClientCode from TSupClient where JFunctionID=30800")
                    DS_GoodsClass = PSelectWithTrans("select JID,JClassCode from TBasicSort where JFunctionID=30600")
                    DS_AuxiClass = PSelectWithTrans("select * from TAuxClass")
                    Dim rows As DataRow() = MyUpDataSet.Tables(0).Select("", "", DataViewRowState.Added)
                    Dim myRow As DataRow
                    For Each myRow In rows
                        Dim rowsSelect As DataRow() = DS_Supplier.Tables(0).Select("JSupClientCode ='" & myRow("JSupClientCode1").ToString().Replace("'", "''") & "'")
                        If rowsSelect.Length > 0 Then
                            myRow("JSupClientID") = rowsSelect(0)("JID")
                        End If
                        rowsSelect = DS_GoodsClass.Tables(0).Select("JClassCode ='" & myRow("JClassCode1").ToString().Replace("'", "''") & "'")
                        If rowsSelect.Length > 0 Then
                            myRow("JClassID") = rowsSelect(0)("JID")
                        End If


                        rowsSelect = DS_AuxiClass.Tables(0).Select("JClassCode ='" & myRow("JAuxClassCode1").ToString().Replace("'", "''") & "' and JFunctionID =30010")
                        If rowsSelect.Length > 0 Then
                            myRow("JAuxClassID1") = rowsSelect(0)("JID")
                        End If

                        rowsSelect = DS_AuxiClass.Tables(0).Select("JClassCode ='" & myRow("JAuxClassCode2").ToString().Replace("'", "''") & "' and JFunctionID =30030")
                        If rowsSelect.Length > 0 Then
                            myRow("JAuxClassID2") = rowsSelect(0)("JID")
                        End If
                    Next
                    MyUpDataSet.Tables(0).Columns.Remove("JSupClientCode1")
                    MyUpDataSet.Tables(0).Columns.Remove("JClassCode1")
                    MyUpDataSet.Tables(0).Columns.Remove("JAuxClassCode1")
                    MyUpDataSet.Tables(0).Columns.Remove("JAuxClassCode2")
                    rsDataset = MyUpDataSet.Clone
                    rsDataset.Tables(0).TableName = "TGoods"

                Case 30700 '供应链客户
                    rsDataset = MyUpDataSet.Clone
                    rsDataset.Tables(0).TableName = "TSupClient"
                    rsClientDataset = PSelectWithTrans("Select top 0 * from TClient")
                    rsClientDataset.Tables(0).TableName = "TClient"
                    objInsertSupClient = PInsertRows(rsClientDataset)
                    rsSupplierDept = PSelectWithTrans("Select top 0 * from TSupplyDept")
                    rsSupplierDept.Tables(0).TableName = "TSupplyDept"
                    objInsertSupplierDept = PInsertRows(rsSupplierDept)
                Case 30800 '供应商

                    rsDataset = MyUpDataSet.Clone
                    rsDataset.Tables(0).TableName = "TSupClient"
                    rsClientDataset = PSelectWithTrans("Select top 0 * from TSupplyDept")
                    rsClientDataset.Tables(0).TableName = "TSupplyDept"
                    objInsertSupClient = PInsertRows(rsClientDataset)
                Case 31201 '会员卡卡类
                    Dim rsTMemberCardClass As DataSet = PSelectWithTrans("select JID,JClassCode from TMemberCardClass where JDiscRate=1")
                    Dim dsSystemPara As DataSet
                    dsSystemPara = PSelectWithTrans("select JID,JPara from TSystemPara where JID in (41006,41007) Order by JID")
                    Dim dtEnd As DateTime
                    dtEnd = CDate(dsSystemPara.Tables(0).Rows(0)("JPara") & "-" & dsSystemPara.Tables(0).Rows(1)("JPara") & "-01 12:00:00")
                    Dim rows As DataRow() = MyUpDataSet.Tables(0).Select("", "", DataViewRowState.Added)
                    Dim myRow As DataRow
                    For Each myRow In rows
                        If rsTMemberCardClass.Tables(0).Select("JClassCode ='" & myRow("JClassCode2").ToString().Replace("'", "''") & "'").Length > 0 Then
                            Dim rowsSelect As DataRow() = rsTMemberCardClass.Tables(0).Select("JClassCode ='" & myRow("JClassCode2").ToString().Replace("'", "''") & "'")
                            myRow("JCardClassID") = rowsSelect(0)("JID")
                        End If
                        If myRow.Table.Columns.Contains("JSendOutDate") Then
                            myRow("JSendOutDate") = dtEnd
                        End If
                    Next
                    MyUpDataSet.Tables(0).Columns.Remove("JClassCode2")
                    rsDataset = MyUpDataSet.Clone
                    rsDataset.Tables(0).TableName = "TMemberCard"
                Case 30670 '多卡类
                    rsDataset = MyUpDataSet.Clone
                    rsDataset.Tables(0).TableName = "TSaveCard"
                Case 30600
                    rsDataset = MyUpDataSet.Clone
                    rsDataset.Tables(0).TableName = "TBasicSort"
                Case 30620
                    rsDataset = MyUpDataSet.Clone
                    rsDataset.Tables(0).TableName = "TMemberCardClass"
                Case 30010, 30030
                    rsDataset = MyUpDataSet.Clone
                    rsDataset.Tables(0).TableName = "TAuxClass"
                Case 30020, 30040
                    DS_AuxiClass = PSelectWithTrans("select * from TAuxClass")
                    DS_Group = MyUpDataSet.Copy
                    MyUpDataSet.Tables(0).Columns.Remove("JGroupCode")
                    rsDataset = MyUpDataSet.Clone
                    rsDataset.Tables(0).TableName = "TGoodsAuxAtt"
                    rsClientDataset = PSelectWithTrans("Select top 0 * from TClassRelation")
                    rsClientDataset.Tables(0).TableName = "TClassRelation"
                    objInsertSupClient = PInsertRows(rsClientDataset)
                Case 1 '"TAuxRelationManual"
                    rsDataset = MyUpDataSet.Clone
                    rsDataset.Tables(0).TableName = "TAuxRelationManual"
                Case 2
                    rsDataset = MyUpDataSet.Clone
                    rsDataset.Tables(0).TableName = "tclassrelation"
                Case 3
                    rsDataset = MyUpDataSet.Clone
                    rsDataset.Tables(0).TableName = "tbrand"
            End Select
            Dim rows1 As DataRow() = MyUpDataSet.Tables(0).Select("", "", DataViewRowState.Added)
            Dim myRow1 As DataRow
            For Each myRow1 In rows1
                rsDataset.Tables(0).Clear()
                objRow = PInsertRows(rsDataset)
                PClearRows(objRow, 0)
                objRow.ItemArray = myRow1.ItemArray
                iReturn = PUpdateByBuildCommand(rsDataset)
                Select Case iFunctionID
                    Case 30700
                        PClearRows(objInsertSupClient, 0)
                        objInsertSupClient("JCredDaten") = Now
                        PUpdateByBuildCommand(rsClientDataset)
                        PClearRows(objInsertSupplierDept, 0)
                        objInsertSupplierDept("JDeptID") = 1
                        PUpdateByBuildCommand(rsSupplierDept)
                    Case 30800
                        PClearRows(objInsertSupClient, 0)
                        objInsertSupClient("JDeptID") = 1
                        PUpdateByBuildCommand(rsClientDataset)

                    Case 30020, 30040
                        Dim zRowsClassCode As DataRow()
                        zRowsClassCode = DS_Group.Tables(0).Select("JClassCode = '" & myRow1("JClassCode").ToString().Replace("'", "''") & "'")
                        If zRowsClassCode.Length > 0 Then
                            Dim sGroupCode As String = zRowsClassCode(0)("JGroupCode")
                            Dim sGroupList() As String = sGroupCode.Split(";"c)
                            Dim zRowsSelect As DataRow()
                            For i = 0 To sGroupList.Length - 1
                                If sGroupList(i) <> "" Then
                                    zRowsSelect = DS_AuxiClass.Tables(0).Select("JClassCode = '" & sGroupList(i).Replace("'", "''") & "' and JFunctionID =" & iFunctionID - 10)
                                    If zRowsSelect.Length > 0 Then
                                        Dim ds_ClassRelation As DataSet = PSelectWithTrans("Select * from TClassRelation")
                                        Dim zClassRelation As DataRow()
                                        zClassRelation = ds_ClassRelation.Tables(0).Select("JClassID =" & zRowsSelect(0)("JID") & " and JBasicID =" & iReturn)
                                        If zClassRelation.Length = 0 Then
                                            PClearRows(objInsertSupClient, 0)
                                            objInsertSupClient("JClassID") = zRowsSelect(0)("JID")
                                            objInsertSupClient("JBasicID") = iReturn
                                            PUpdateByBuildCommand(rsClientDataset)
                                        End If
                                    End If
                                End If
                            Next
                        End If
                End Select
            Next
            If iFunctionID = 30900 Then
                PRunTransCmd("Exec CExecGoodsAndMultiUnit")
            End If
            objTrans.Commit()

        Catch ex As Exception
            If Not objTrans Is Nothing Then objTrans.Rollback()
            MessageBox.Show(ex.ToString)
            iReturn = -25037
        Finally
            objConnection.Close()
        End Try
        Return iReturn
    End Function
    Private Function PGetSQLUserAndPw(ByVal sDBName As String) As String
        Dim dsSQLUserInfo As New DataSet
        Dim sReturn As String
        Dim xmlPath As String
        xmlPath = "SAdminCon.xml"
        dsSQLUserInfo.ReadXml(Application.StartupPath & "\" & xmlPath)
        If dsSQLUserInfo.Tables(0).Rows(0)("JTallaZoPara2") = 0 Then
            sReturn = "data source=" & dsSQLUserInfo.Tables(0).Rows(0)("JServer") & ";initial Catalog=" & sDBName & ";user id=" & dsSQLUserInfo.Tables(0).Rows(0)("JLogUser") & ";password=" & SystemShare.sysFunction.PGetPassNumber(dsSQLUserInfo.Tables(0).Rows(0)("JLogPw"))
        Else
            sReturn = "data source=" & dsSQLUserInfo.Tables(0).Rows(0)("JServer") & ";integrated security=SSPI" & ";Initial Catalog=" & sDBName
        End If
        Return sReturn
    End Function
    Public Function PSelectIntoDS(ByVal sDBName As String, ByVal sVTName As String, ByVal sFields As String, ByVal sVCondition As String) As DataSet
        '从 sVTName表中中取出字段 sFields 中的数据， 对应条件是 sVCondition
        '返回一个 DataSet 
        Try
            objConnection.ConnectionString = PGetSQLUserAndPw(sDBName)
            objConnection.Open()
            Return PSelectDSNotByTrans(sVTName, sFields, sVCondition)
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
            Return Nothing
        Finally
            objConnection.Close()
        End Try

    End Function
    Private Function PSelectDSNotByTrans(ByVal sVTName As String, ByVal sFields As String, ByVal sVCondition As String) As DataSet
        Dim MyDataSet As New DataSet
        objDataAdapter.SelectCommand = New SqlCommand
        objDataAdapter.SelectCommand.Connection = objConnection
        objDataAdapter.SelectCommand.CommandText = "Select " & sFields & " From " & sVTName & sVCondition
        objDataAdapter.SelectCommand.CommandType = CommandType.Text
        objDataAdapter.SelectCommand.ExecuteNonQuery()
        objDataAdapter.Fill(MyDataSet, sVTName)
        Return MyDataSet
    End Function
    Private Function PSelectWithTrans(ByVal sCreStr As String) As DataSet
        Dim rsReturn As New DataSet
        objDataAdapter.SelectCommand = New SqlCommand
        objDataAdapter.SelectCommand.Connection = objConnection
        objDataAdapter.SelectCommand.CommandText = sCreStr
        objDataAdapter.SelectCommand.CommandType = CommandType.Text
        objDataAdapter.SelectCommand.Transaction = objTrans
        objDataAdapter.SelectCommand.ExecuteNonQuery()
        objDataAdapter.Fill(rsReturn)
        Return rsReturn
    End Function
    Public Function PRunSelectCmd(ByVal sDBName As String, ByVal sSQLWords As String) As DataSet
        Dim ds_Return As New DataSet
        Try
            objConnection.ConnectionString = PGetSQLUserAndPw(sDBName)
            objConnection.Open()

            objDataAdapter.SelectCommand = New SqlCommand
            objDataAdapter.SelectCommand.Connection = objConnection
            objDataAdapter.SelectCommand.CommandText = sSQLWords
            objDataAdapter.SelectCommand.CommandType = CommandType.Text
            objDataAdapter.SelectCommand.ExecuteNonQuery()
            objDataAdapter.Fill(ds_Return)
        Catch ex As SqlException
            MessageBox.Show(ex.ToString)
            ds_Return = Nothing
        Finally
            objConnection.Close()
        End Try
        Return ds_Return
    End Function
    Public Function PUpdate(ByVal sDBName As String, ByVal UpDataSet As DataSet, ByVal sDateCon As String) As Integer
        If UpDataSet Is Nothing Then Exit Function
        Dim dr As DataRow
        Dim sSql As String
        Try
            objTrans = Nothing
            objConnection.ConnectionString = PGetSQLUserAndPw(sDBName)
            objConnection.Open()
            objTrans = objConnection.BeginTransaction
            For Each dr In UpDataSet.Tables(0).Rows

                If dr("JBillAmt") > dr("JAdjAmt") Then
                    sSql = ""
                    sSql += "update tposgrid set jgridamt=jgridamt *" & CDec(Format(dr("JAdjAmt") / dr("JBillAmt"), "0.0000")) & " where jbillid in (select jid from tposbill " & sDateCon & " and jmachineid=" & dr("JMachineID") & ") "
                    sSql += "update tposgridhist set jgridamt=jgridamt *" & CDec(Format(dr("JAdjAmt") / dr("JBillAmt"), "0.0000")) & " where jbillid in (select jbillid from tposbillhist " & sDateCon & " and jmachineid=" & dr("JMachineID") & ") "
                    sSql += " update tposbill set jbillamt= (select sum(jgridamt) from tposgrid where tposbill.jid =tposgrid.jbillid ) from tposbill"
                    sSql += " update tposbillhist set jbillamt= (select sum(jgridamt) from tposgridhist where tposbillhist.jbillid =tposgridhist.jbillid ) from tposbillhist"
                    PRunTransCmd(sSql)
                End If

            Next

            PUpdate = 1
            objTrans.Commit()
        Catch ex As Exception
            If Not objTrans Is Nothing Then objTrans.Rollback()
            MessageBox.Show(ex.ToString)
            PUpdate = -1
            Throw ex
        Finally
            objConnection.Close()
        End Try
    End Function
    Private Sub PRunTransCmd(ByVal sCreStr As String)
        Dim objInsertCmd As New SqlCommand
        objInsertCmd.Connection = objConnection
        objInsertCmd.CommandText = sCreStr
        objInsertCmd.Transaction = objTrans
        objInsertCmd.CommandType = CommandType.Text
        objInsertCmd.ExecuteNonQuery()
    End Sub
    Public Function PInsertRows(ByRef myDataSet As DataSet) As DataRow
        Dim myRow As DataRow
        myRow = myDataSet.Tables(0).NewRow
        myDataSet.Tables(0).Rows.Add(myRow)
        Return myRow
    End Function
    Public Sub PClearRows(ByRef myRow As DataRow, ByVal iFunctionID As Integer)
        Dim myCol As DataColumn
        For Each myCol In myRow.Table.Columns
            If myCol.ColumnName <> "JID" Then
                If myCol.DataType Is GetType(Boolean) Then myRow.Item(myCol.ColumnName) = 0
                If myCol.DataType Is GetType(String) Then myRow.Item(myCol.ColumnName) = ""
                If myCol.DataType Is GetType(Int32) Then myRow.Item(myCol.ColumnName) = 0
                If myCol.DataType Is GetType(Decimal) Then
                    If myCol.ColumnName = "JDiscRate" Then
                        myRow.Item(myCol.ColumnName) = 1
                    Else
                        myRow.Item(myCol.ColumnName) = 0
                    End If
                End If
            Else
                myRow.Item(myCol.ColumnName) = DBNull.Value
            End If
            If myCol.ColumnName = "JFunctionID" Then
                myRow.Item(myCol.ColumnName) = iFunctionID
            End If
            If Right(myCol.ColumnName, 4) = "Date" Then
                myRow.Item(myCol.ColumnName) = Now
            End If
        Next
    End Sub
    Protected Sub PBuildCommand(ByVal bIsTrans As Boolean)
        objDataAdapter.SelectCommand = New SqlCommand
        objDataAdapter.SelectCommand.Connection = objConnection
        If sCondition = "" Then
            objDataAdapter.SelectCommand.CommandText = "SELECT * FROM " & sVTableName
        Else
            objDataAdapter.SelectCommand.CommandText = "SELECT * FROM " & sVTableName & sCondition
        End If
        objDataAdapter.SelectCommand.CommandType = CommandType.Text
        If bIsTrans Then objDataAdapter.SelectCommand.Transaction = objTrans
        objBuilder = New SqlCommandBuilder(objDataAdapter)
        objDataAdapter.SelectCommand.ExecuteNonQuery()

    End Sub
    Protected Sub OnRowUpdated(ByVal sender As Object, ByVal args As SqlRowUpdatedEventArgs)
        ' Reinitialise the counter value.
        iVID = 0
        'Retrieve the new SQL Server identity value for the new row inserted into the table.
        Dim idCmd As New SqlCommand("SELECT @@IDENTITY", objConnection)
        idCmd.Transaction = objTrans
        If args.StatementType = StatementType.Insert Then iVID = idCmd.ExecuteScalar


    End Sub
    Protected Function PUpdateByBuildCommand(ByVal UpDataSet As DataSet) As Integer
        If UpDataSet Is Nothing Then Return 0
        If UpDataSet.Tables(0).Rows.Count = 0 Then Return 0
        '以上一些判断
        '接下来定位更新类型
        PGetUpdateType(UpDataSet)
        MyDataSet = New DataSet
        Try
            PBuildCommand(True)
            objDataAdapter.Fill(MyDataSet, sVTableName)
            '第二步：从外面传进一个DataSet，把最后一个传到 MyDataSet，注意：MyDataSet只能有一个表
            PPassDataSet(UpDataSet)
            If iUpdateType = 1 Or iUpdateType = 28 Or iUpdateType = 15 Then
                AddHandler objDataAdapter.RowUpdated, AddressOf OnRowUpdated
            End If
            objDataAdapter.Update(MyDataSet, sVTableName)
            If iUpdateType = 1 Or iUpdateType = 28 Or iUpdateType = 15 Then
                RemoveHandler objDataAdapter.RowUpdated, AddressOf OnRowUpdated
            End If
        Catch ex As Exception
            Throw ex
        Finally
        End Try

        '7  刷新数据
        Select Case iUpdateType
            Case 1, 2, 15, 29, 28
                Return iVID
            Case Else
                Return 0
        End Select

    End Function
    Protected Sub PGetUpdateType(ByRef UpDataSet As DataSet)
        '2.5 包括所有单头单身的 iUpdateType
        '   找出要更新的 TableName 和 ID，
        '   如果没有 ID， 就为 INSERT, 就定义一个TempTable，供流水号函数使用
        '   有 ID， 就是Update
        sVTableName = UpDataSet.Tables(0).TableName
        Select Case sVTableName
            Case "TSupplyDept"
                sCondition = " where JSupplyID = " & iVID
                iUpdateType = 32
            Case Else
                objRow = UpDataSet.Tables(0).Rows(0)
                If objRow("JID") Is DBNull.Value Then
                    iUpdateType = 1
                    sCondition = " Where JID = -66"
                    Select Case sVTableName
                        Case "TClient"
                            iUpdateType = 11
                    End Select
                Else
                    iUpdateType = 2
                    iVID = objRow("JID")
                    sCondition = " Where JID = " & iVID
                End If
        End Select


    End Sub
    Protected Overridable Sub PPassDataSet(ByVal myUpDataSet As DataSet)
        Select Case iUpdateType
            Case 1, 11, 111, 112
                '把传进来的 DataSet 的第一个表加入 MyDataSet 的一行
                objRow = MyDataSet.Tables(0).NewRow()
                objRow.ItemArray = myUpDataSet.Tables(sVTableName).Rows(0).ItemArray
                MyDataSet.Tables(0).Rows.Add(objRow)
                If Me.iUpdateType = 11 Then
                    objRow.Item("JID") = iVID
                End If
            Case 2
                '把传进来的 DataSet 的第一个表行的东西，加入 MyDataSet 的一行
                objRow = MyDataSet.Tables(sVTableName).Rows(0)
                objRow.ItemArray = myUpDataSet.Tables(sVTableName).Rows(0).ItemArray
            Case 32
                MyDataSet.Merge(myUpDataSet, False, MissingSchemaAction.Ignore)
                For Each objRow In MyDataSet.Tables(0).Rows
                    If objRow.RowState <> DataRowState.Deleted Then
                        objRow("JSupplyID") = iVID
                    End If
                Next
            Case 14


            Case Else

        End Select

    End Sub

End Class
