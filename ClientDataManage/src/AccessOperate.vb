Imports System.Data
Imports System.Data.OleDb
Imports System.Windows.Forms
Imports SystemShare.CSystem.CSysInfo
''' <summary>
''' Wraps one OleDb connection, one data adapter and one transaction that every method reuses and
''' reassigns. Two calls on the same instance must not overlap, because each call replaces the
''' adapter's SelectCommand and the name, condition and id fields.
''' </summary>
Public Class AccessOperate
    Dim objConnection As New OleDbConnection
    Dim objDataAdapter As New OleDbDataAdapter
    ''' <summary>
    ''' Transaction begun by the update methods. PBuildCommand(True), PSelectCmdDS and
    ''' PRunSqlCmdWithTrans attach it to their commands, so those helpers are only usable after a
    ''' caller has opened the connection and called BeginTransaction.
    ''' </summary>
    Dim objTrans As OleDbTransaction
    ''' <summary>
    ''' Rebuilt in every PBuildCommand from the current SELECT, so the adapter's Update derives its
    ''' INSERT and UPDATE commands from that table and column list.
    ''' </summary>
    Dim objBuilder As OleDbCommandBuilder

    ''' <summary>
    ''' Query text set by PSelectIntoDS and run by PSelect.
    ''' </summary>
    Dim sCmdText As String
    ''' <summary>
    ''' Table that PBuildCommand selects from, and the name under which Fill and Update work.
    ''' </summary>
    Dim sVTableName As String
    ''' <summary>
    ''' WHERE suffix appended by PBuildCommand, with its leading space; PGetUpdateType sets it from
    ''' the table name.
    ''' </summary>
    Dim sCondition As String
    ''' <summary>
    ''' Bill id last allocated as max(JID)+1; PPassDataset writes it into JBillID of detail rows.
    ''' </summary>
    Dim iVID As Integer

    ''' <summary>
    ''' Result of the select methods, with Nothing meaning the query failed. In
    ''' PUpdateByBuildCommand it is the scratch set that is filled from the database, merged with
    ''' the caller's rows and then written back.
    ''' </summary>
    Dim MyDataSet As DataSet


    ''' <summary>
    ''' Jet 4.0 OLE DB connection to PosDB.mdb in the application's startup folder.
    ''' </summary>
    Dim objConnectionStr As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\PosDB.mdb" & ";Jet OLEDB:Database Password=YOUR_DB_PASSWORD"
    ''' <summary>
    ''' Shared by all instances. It is set while PUpdatePOSDataSet5 allocates a bill number and
    ''' saves the bill. PSelectByArrayQueryText and PRunSqlCmdByTrans poll it every 100 ms and wait
    ''' until it clears.
    ''' </summary>
    Private Shared bBillNumInUse As Boolean = False
    ''' <summary>
    ''' Makes the test-and-set of bBillNumInUse in PUpdatePOSDataSet5 atomic across threads.
    ''' </summary>
    Private Shared ReadOnly oBillNumLock As New Object


    ''' <summary>
    ''' Only assigns the connection string; callers must still call Open. Setting it on an already
    ''' open connection throws, which returns False here.
    ''' </summary>
    Function POpenCon() As Boolean
        Try
            objConnection.ConnectionString = objConnectionStr
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Sub PCloseCon()
        objConnection.Close()
    End Sub

    ''' <summary>
    ''' Runs sCmdText and fills MyDataSet under sTbName. Any exception leaves MyDataSet as Nothing,
    ''' and the connection is closed in every case.
    ''' </summary>
    Private Sub PSelect(ByVal sTbName As String)
        MyDataSet = New DataSet
        Try
            objConnection.Open()
            objDataAdapter.SelectCommand = New OleDbCommand
            objDataAdapter.SelectCommand.Connection = objConnection
            objDataAdapter.SelectCommand.CommandText = sCmdText
            objDataAdapter.SelectCommand.CommandType = CommandType.Text

            objDataAdapter.SelectCommand.ExecuteNonQuery()
            objDataAdapter.Fill(MyDataSet, sTbName)
        Catch
            MyDataSet = Nothing
        Finally
            PCloseCon()
        End Try

    End Sub

    ''' <summary>
    ''' Builds "SELECT * FROM table" plus sCondition. For example, TPosGrid with " where JID = -1"
    ''' gives "SELECT * FROM TPosGrid where JID = -1", which unless a row has JID -1 returns only
    ''' the column layout. The connection must already be open because the command is executed here.
    ''' </summary>
    Protected Sub PBuildCommand(ByVal bIsTrans As Boolean)
        objDataAdapter.SelectCommand = New OleDbCommand
        objDataAdapter.SelectCommand.Connection = objConnection
        If sCondition = "" Then
            objDataAdapter.SelectCommand.CommandText = "SELECT * FROM " & sVTableName
        Else
            objDataAdapter.SelectCommand.CommandText = "SELECT * FROM " & sVTableName & sCondition
        End If


        objDataAdapter.SelectCommand.CommandType = CommandType.Text
        ' A command on a connection with a pending local transaction must carry that transaction,
        ' or OleDb rejects it.
        If bIsTrans Then objDataAdapter.SelectCommand.Transaction = objTrans

        ' Must follow the SELECT setup, since the builder generates its write commands from
        ' SelectCommand.
        objBuilder = New OleDbCommandBuilder(objDataAdapter)

        objDataAdapter.SelectCommand.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Runs one statement inside objTrans. Exceptions propagate so the caller's Catch can roll
    ''' everything back.
    ''' </summary>
    Private Sub PRunSqlCmdWithTrans(ByVal sSqlCmd As String)
        objDataAdapter.SelectCommand = New OleDbCommand
        objDataAdapter.SelectCommand.Connection = objConnection
        objDataAdapter.SelectCommand.Transaction = objTrans
        objDataAdapter.SelectCommand.CommandText = sSqlCmd
        objDataAdapter.SelectCommand.CommandType = CommandType.Text

        objDataAdapter.SelectCommand.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Returns a fresh DataSet whose result sits in the default-named first table. bTrans defaults
    ''' to True because callers use it inside an open transaction.
    ''' </summary>
    Private Function PSelectCmdDS(ByVal sCreStr As String, Optional ByVal bTrans As Boolean = True) As DataSet
        Dim objDS As New DataSet
        objDataAdapter.SelectCommand = New OleDbCommand
        objDataAdapter.SelectCommand.Connection = objConnection
        objDataAdapter.SelectCommand.CommandText = sCreStr
        objDataAdapter.SelectCommand.CommandType = CommandType.Text
        If bTrans Then
            objDataAdapter.SelectCommand.Transaction = objTrans
        End If

        objDataAdapter.SelectCommand.ExecuteNonQuery()
        objDataAdapter.Fill(objDS)
        Return objDS
    End Function

    ''' <summary>
    ''' Saves the first table of UpDataSet to the database table of the same name. It loads the
    ''' matching rows, prepares them, merges in the caller's rows and lets the builder's commands
    ''' write them. A Nothing or empty set is skipped, and the connection and objTrans must already
    ''' be open.
    ''' </summary>
    Private Sub PUpdateByBuildCommand(ByVal UpDataSet As DataSet)
        If UpDataSet Is Nothing Then Return
        If UpDataSet.Tables(0).Rows.Count = 0 Then Return

        ' The table name chooses the target, the condition and the stamping, so callers rename the
        ' table to redirect a save.
        sVTableName = UpDataSet.Tables(0).TableName
        Call PGetUpdateType(UpDataSet.Tables(0))

        MyDataSet = New DataSet
        Try
            PBuildCommand(True)
            objDataAdapter.Fill(MyDataSet, sVTableName)
            ' Must follow Fill. For TShiftRecordGrid, Clear drops the loaded rows locally only,
            ' without marking them deleted, so just the caller's rows are written. For detail
            ' tables it stamps JBillID before the merge.
            PPassDataset(UpDataSet.Tables(0))

            ' With preserveChanges False the incoming rows bring their RowState, so Added rows
            ' become INSERTs, and columns the database table lacks are ignored.
            MyDataSet.Merge(UpDataSet, False, MissingSchemaAction.Ignore)

            objDataAdapter.Update(MyDataSet, sVTableName)
        Catch ex As Exception
            ' Rethrown so the enclosing transaction is rolled back by the public caller.
            Throw ex
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' TShiftRecordGrid loads the whole table; every other table loads only rows with JID -1.
    ''' </summary>
    Private Sub PGetUpdateType(ByVal UpDT As DataTable)
        Select Case UpDT.TableName
            Case "TShiftRecordGrid"
                sCondition = ""
            Case Else
                sCondition = " where JID = -1"
        End Select
    End Sub

    Private Sub PPassDataset(ByVal UpDT As DataTable)
        Select Case UpDT.TableName
            Case "TShiftRecordGrid"
                MyDataSet.Clear()
            Case "TPosGrid", "TPosCollectGrid", "TSaveCollectGrid"
                Dim UpDR As DataRow
                For Each UpDR In UpDT.Rows
                    ' For example, after PUpdatePOSDataSet5 allocates 42, every TPosGrid row gets
                    ' JBillID 42, tying it to that bill.
                    UpDR("JBillID") = iVID
                Next
            Case Else
        End Select


    End Sub

    '显示DataSet
    Function PSelectIntoDS(ByVal sTableName As String, Optional ByVal sFields As String = " * ", Optional ByVal sCondition As String = "") As DataSet
        ' The sCondition parameter shadows the field and must carry its own leading space and
        ' WHERE. For example, TPosBill with " where JID = 5" runs "select  *  from TPosBill where
        ' JID = 5". The result is Nothing on failure.
        If POpenCon() Then
            sCmdText = "select " & sFields & " from " & sTableName & sCondition
            Call PSelect(sTableName)
        Else
            MyDataSet = Nothing
        End If

        Return MyDataSet
    End Function

    '显示DataSet
    Function PSelectByArrayQueryText(ByVal sTbName() As String, ByVal sText() As String) As DataSet
        ' Fills one table per query, named by the matching sTbName entry, and skips a name whose
        ' query is empty; sText needs at least as many entries as sTbName. Any failure returns
        ' Nothing and discards the tables already loaded.
        MyDataSet = New DataSet
        Try
            ' Waits in 100 ms steps while a bill save holds the shared flag on any instance.
            Do While bBillNumInUse
                Threading.Thread.Sleep(100)
            Loop
            If POpenCon() Then
                objConnection.Open()
                objDataAdapter.SelectCommand = New OleDbCommand
                objDataAdapter.SelectCommand.Connection = objConnection
                objDataAdapter.SelectCommand.CommandType = CommandType.Text

                Dim iNum As Integer
                For iNum = 0 To sTbName.Length - 1
                    If sText(iNum) <> "" Then

                        objDataAdapter.SelectCommand.CommandText = sText(iNum)

                        objDataAdapter.SelectCommand.ExecuteNonQuery()
                        objDataAdapter.Fill(MyDataSet, sTbName(iNum))
                    End If
                Next
            End If
        Catch ex As Exception
            MyDataSet = Nothing
        Finally
            Call PCloseCon()
        End Try
        Return MyDataSet
    End Function

    '提交更新，更新一个表
    Function PUpdate(ByVal oUpdateDS As DataSet, Optional ByVal sTableName As String = "") As Boolean
        ' Saves one table in its own transaction, with sTableName overriding the target table. Any
        ' failure rolls back and returns False.
        Dim bReturnBool As Boolean = True
        Dim sOldName As String = Nothing
        If POpenCon() = False Then
            bReturnBool = False
        Else
            Try
                objConnection.Open()
                objTrans = objConnection.BeginTransaction

                If sTableName = "" Then sTableName = oUpdateDS.Tables(0).TableName
                sVTableName = sTableName
                If Not oUpdateDS Is Nothing Then
                    sOldName = oUpdateDS.Tables(0).TableName
                    oUpdateDS.Tables(0).TableName = sTableName
                End If

                Call PUpdateByBuildCommand(oUpdateDS)

                objTrans.Commit()
            Catch ex As Exception
                ' Rolls back only while the transaction still has a connection.
                If Not objTrans Is Nothing AndAlso Not objTrans.Connection Is Nothing Then objTrans.Rollback()
                bReturnBool = False
            Finally
                ' Restores the caller's table name even when the save failed.
                If Not sOldName Is Nothing Then oUpdateDS.Tables(0).TableName = sOldName
                PCloseCon()
            End Try
        End If
        Return bReturnBool
    End Function

    ''' <summary>
    ''' Saves a bill in one transaction while holding the shared flag. It numbers the header in
    ''' oUpdateDS1, inserts all four sets, updates TeamCode when a team code is present, and
    ''' replaces the TLast shadow tables with this bill. On failure it returns False with the
    ''' exception text in sEX.
    ''' </summary>
    Function PUpdatePOSDataSet5(ByVal oUpdateDS1 As DataSet, ByVal oUpdateDS2 As DataSet, ByVal oUpdateDS3 As DataSet, ByVal oUpdateDS4 As DataSet, ByRef sEX As String) As Boolean
        Dim bReturnBool As Boolean = True
        Dim odsCmd As DataSet, odsCmd2 As DataSet
        If POpenCon() = False Then
            bReturnBool = False
        Else
            Try
                Do
                    ' Only one thread across all instances can win the flag; the others retry
                    ' every 100 ms.
                    SyncLock oBillNumLock
                        If Not bBillNumInUse Then
                            bBillNumInUse = True
                            Exit Do
                        End If
                    End SyncLock
                    Threading.Thread.Sleep(100)
                Loop
                objConnection.Open()
                objTrans = objConnection.BeginTransaction
                ' If TPosBill's largest JID is 41, JMaxID is 42 and becomes the header's JID. On
                ' an empty table max is NULL, so the id becomes 1.
                odsCmd = PSelectCmdDS("Select max(JID)+1 as JMaxID from TPosBill", True)
                If odsCmd.Tables(0).Rows.Count > 0 Then
                    If IsDBNull(odsCmd.Tables(0).Rows(0)("JMaxID")) Then
                        odsCmd.Tables(0).Rows(0)("JMaxID") = 1
                    End If
                    iVID = odsCmd.Tables(0).Rows(0)("JMaxID")
                    oUpdateDS1.Tables(0).Rows(0)("JID") = iVID
                End If
                ' iVID is set before the detail sets are saved, so PPassDataset stamps their
                ' JBillID.
                PUpdateByBuildCommand(oUpdateDS1) '插入
                PUpdateByBuildCommand(oUpdateDS2)
                PUpdateByBuildCommand(oUpdateDS3)
                PUpdateByBuildCommand(oUpdateDS4)

                If oUpdateDS1.Tables(0).Rows(0)("JTeamCode") <> "" Then '修改队长已产生客数
                    ' Loads the TeamCode layout and briefly renames it TPosBill so Merge matches
                    ' the header table by name. The header's matching columns are copied in, and
                    ' the name is restored so the save targets TeamCode.
                    odsCmd2 = PSelectCmdDS("Select * from TeamCode where JID=-66 ") '解决异常错误
                    odsCmd2.Tables(0).TableName = "TPosBill"
                    odsCmd2.Merge(oUpdateDS1, False, MissingSchemaAction.Ignore)
                    odsCmd2.Tables(0).TableName = "TeamCode"
                    PUpdateByBuildCommand(odsCmd2)
                End If

                ' The shadow tables are emptied and refilled with only this bill. The caller's
                ' rows are still Added, because Update ran on the merged copy, so they insert
                ' again. The caller's tables keep the TLast names afterwards.
                PRunSqlCmdWithTrans("delete from TLastBill") '添加影子表
                PRunSqlCmdWithTrans("delete from TLastGrid")
                PRunSqlCmdWithTrans("delete from TLastCollectGrid")
                oUpdateDS1.Tables(0).TableName = "TLastBill"
                oUpdateDS2.Tables(0).TableName = "TLastGrid"
                oUpdateDS3.Tables(0).TableName = "TLastCollectGrid"
                PUpdateByBuildCommand(oUpdateDS1) '插入
                PUpdateByBuildCommand(oUpdateDS2)
                PUpdateByBuildCommand(oUpdateDS3)


                objTrans.Commit()
            Catch ex As Exception
                bReturnBool = False
                If Not objTrans Is Nothing AndAlso Not objTrans.Connection Is Nothing Then objTrans.Rollback()
                sEX = ex.ToString
            Finally
                PCloseCon()
                ' Cleared in Finally so waiting callers resume even after a failure.
                bBillNumInUse = False
            End Try
        End If
        Return bReturnBool
    End Function

    ''' <summary>
    ''' Numbers a TSaveBill header as max(JID)+1 and saves it with an optional second set in one
    ''' transaction, without taking the shared flag. It returns False after a rollback on any error.
    ''' </summary>
    Function PUpdate2(ByVal oUpdateDS As DataSet, ByVal oUpdateDS2 As DataSet) As Boolean
        Dim bReturnBool As Boolean = True
        Dim odsCmd As DataSet
        Dim odsCmd2 As New DataSet
        Dim odsCmd3 As New DataSet
        Dim odsCmd4 As New DataSet
        odsCmd = New DataSet
        If POpenCon() = False Then
            bReturnBool = False
        Else
            Try
                objConnection.Open()
                objTrans = objConnection.BeginTransaction
                odsCmd = PSelectCmdDS("Select max(JID)+1 as JMaxID from TSaveBill", True)
                If odsCmd.Tables(0).Rows.Count > 0 Then
                    If IsDBNull(odsCmd.Tables(0).Rows(0)("JMaxID")) Then
                        odsCmd.Tables(0).Rows(0)("JMaxID") = 1
                    End If
                    iVID = odsCmd.Tables(0).Rows(0)("JMaxID")
                    oUpdateDS.Tables(0).Rows(0)("JID") = iVID
                End If
                sCondition = " where JID = -1"

                sVTableName = oUpdateDS.Tables(0).TableName
                PUpdateByBuildCommand(oUpdateDS)

                If Not oUpdateDS2 Is Nothing Then
                    sVTableName = oUpdateDS2.Tables(0).TableName
                    PUpdateByBuildCommand(oUpdateDS2)
                End If


                objTrans.Commit()
            Catch ex As Exception
                bReturnBool = False
                If Not objTrans Is Nothing AndAlso Not objTrans.Connection Is Nothing Then objTrans.Rollback()
            Finally
                PCloseCon()
            End Try
        End If
        Return bReturnBool
    End Function

    ''' <summary>
    ''' Same pattern as PUpdate2, but the numbering comes from TPosBill and up to two further sets
    ''' are saved; the shared flag is not taken.
    ''' </summary>
    Function PUpdate3(ByVal oUpdateDS As DataSet, ByVal oUpdateDS2 As DataSet, ByVal oUpdateDS3 As DataSet) As Boolean
        Dim bReturnBool As Boolean = True
        Dim odsCmd As DataSet
        Dim odsCmd2 As New DataSet
        Dim odsCmd3 As New DataSet
        Dim odsCmd4 As New DataSet
        odsCmd = New DataSet
        If POpenCon() = False Then
            bReturnBool = False
        Else
            Try
                objConnection.Open()
                objTrans = objConnection.BeginTransaction
                odsCmd = PSelectCmdDS("Select max(JID)+1 as JMaxID from TPosBill", True)

                If odsCmd.Tables(0).Rows.Count > 0 Then
                    If IsDBNull(odsCmd.Tables(0).Rows(0)("JMaxID")) Then
                        odsCmd.Tables(0).Rows(0)("JMaxID") = 1
                    End If
                    iVID = odsCmd.Tables(0).Rows(0)("JMaxID")
                    oUpdateDS.Tables(0).Rows(0)("JID") = iVID
                End If
                sCondition = " where JID = -1"

                sVTableName = oUpdateDS.Tables(0).TableName
                PUpdateByBuildCommand(oUpdateDS)

                If Not oUpdateDS2 Is Nothing Then
                    sVTableName = oUpdateDS2.Tables(0).TableName
                    PUpdateByBuildCommand(oUpdateDS2)
                End If

                If Not oUpdateDS3 Is Nothing Then
                    sVTableName = oUpdateDS3.Tables(0).TableName
                    PUpdateByBuildCommand(oUpdateDS3)
                End If

                objTrans.Commit()
            Catch ex As Exception
                bReturnBool = False
                If Not objTrans Is Nothing AndAlso Not objTrans.Connection Is Nothing Then objTrans.Rollback()
            Finally
                PCloseCon()
            End Try
        End If
        Return bReturnBool
    End Function

    '普通的SQL语句的执行
    Function PRunSqlCmd(ByVal sSqlCmd As String) As Boolean
        ' Runs one statement without a transaction. Only an OleDbException becomes False; other
        ' exceptions reach the caller.
        Dim bReturnBool As Boolean = True
        If POpenCon() Then
            Try
                objConnection.Open()
                objDataAdapter.SelectCommand = New OleDbCommand
                objDataAdapter.SelectCommand.Connection = objConnection
                objDataAdapter.SelectCommand.CommandText = sSqlCmd
                objDataAdapter.SelectCommand.CommandType = CommandType.Text

                objDataAdapter.SelectCommand.ExecuteNonQuery()
            Catch ex As OleDbException
                bReturnBool = False
            Finally
                objConnection.Close()
            End Try
        End If
        Return bReturnBool
    End Function

    '使用事务执行多条SQL语句
    Function PRunSqlCmdByTrans(ByVal sRunText() As String) As Boolean
        ' Runs every non-empty statement in order in one transaction, after waiting for the shared
        ' flag. An OleDbException undoes them all and returns False.
        Dim bReturnBool As Boolean = True
        Do While bBillNumInUse
            Threading.Thread.Sleep(100)
        Loop
        If POpenCon() Then
            Try
                objConnection.Open()
                objTrans = objConnection.BeginTransaction
                objDataAdapter.SelectCommand = New OleDbCommand
                objDataAdapter.SelectCommand.Connection = objConnection
                objDataAdapter.SelectCommand.Transaction = objTrans
                objDataAdapter.SelectCommand.CommandType = CommandType.Text

                Dim iNum As Integer
                For iNum = 0 To sRunText.Length - 1
                    If sRunText(iNum) = "" Then Continue For

                    objDataAdapter.SelectCommand.CommandText = sRunText(iNum)

                    objDataAdapter.SelectCommand.ExecuteNonQuery()
                Next

                objTrans.Commit()
            Catch ex As OleDbException
                bReturnBool = False
                If Not objTrans Is Nothing AndAlso Not objTrans.Connection Is Nothing Then objTrans.Rollback()
            Finally
                objConnection.Close()
            End Try
        End If
        Return bReturnBool
    End Function


End Class
