Imports SystemShare
Imports System.IO
Imports System.Windows.Forms
Imports System.Data.OleDb

Public Class TransAccess
    Inherits MarshalByRefObject
    Implements SystemShare.ITransAccess

    Private objConnection As New OleDbConnection
    Private objDataAdapter As New OleDbDataAdapter
    Private objTrans As OleDbTransaction
    Private objBuilder As OleDbCommandBuilder

    Private sCmdText As String
    Private sVTableName As String
    Private sCondition As String
    Private MyDataSet As DataSet

    Private Function POpenCon(ByVal sDBName As String, ByVal sPw As String) As Boolean
        If File.Exists(Application.StartupPath + "\" & sDBName) = False Then
            Return False
        End If

        Try
            Dim sConnection As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\" & sDBName & ";Jet OLEDB:Database Password=" & sPw

            objConnection.ConnectionString = sConnection
            POpenCon = True
        Catch ex As Exception
            POpenCon = False
        End Try
    End Function

    Sub PCloseCon() Implements SystemShare.ITransAccess.PCloseCon
        objConnection.Close()
    End Sub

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
        Catch ex As Exception
            MyDataSet = Nothing
        Finally
            PCloseCon()
        End Try
    End Sub

    Private Sub PBuildCommand(ByVal bIsTrans As Boolean)
        objDataAdapter.SelectCommand = New OleDbCommand
        objDataAdapter.SelectCommand.Connection = objConnection

        If sCondition = "" Then
            objDataAdapter.SelectCommand.CommandText = "SELECT * FROM " & sVTableName
        Else
            objDataAdapter.SelectCommand.CommandText = "SELECT * FROM " & sVTableName & sCondition
        End If

        objDataAdapter.SelectCommand.CommandType = CommandType.Text
        If bIsTrans = True Then
            objDataAdapter.SelectCommand.Transaction = objTrans
        End If

        objBuilder = New OleDbCommandBuilder(objDataAdapter)

        '執行CommandBuilder
        objDataAdapter.SelectCommand.ExecuteNonQuery()
    End Sub

    Private Sub PUpdateByBuildCommand(ByVal UpDataSet As DataSet)
        If UpDataSet Is Nothing = True Then
            Exit Sub
        End If

        If UpDataSet.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If

        PGetUpdateType(UpDataSet.Tables(0))

        MyDataSet = New DataSet
        Try
            '建置CommandBuilder
            PBuildCommand(True)

            objDataAdapter.Fill(MyDataSet, UpDataSet.Tables(0).TableName)

            PPassDataset(UpDataSet.Tables(0))

            MyDataSet.Merge(UpDataSet, False, MissingSchemaAction.Ignore)

            objDataAdapter.Update(MyDataSet, UpDataSet.Tables(0).TableName)
        Catch ex As Exception
            Throw ex
        Finally
        End Try
    End Sub

    Private Sub PGetUpdateType(ByVal UpDT As DataTable)
        Select Case UpDT.TableName
            Case "TShiftRecordGrid"
                sCondition = ""
            Case Else
                sCondition = " where JID = -1" '使用JID欄位建立結構，where JID=-1可以僅取得Column格式而無須帶出資料
        End Select
    End Sub

    Private Sub PPassDataset(ByVal UpDT As DataTable)
        Select Case UpDT.TableName
            Case "TShiftRecordGrid"
                MyDataSet.Clear()
            Case Else
        End Select
    End Sub

#Region "Interface成員"

    Function PSelectIntoDS(sDBName As String, sTableName As String, _
                           Optional ByVal sFields As String = " * ", _
                           Optional ByVal sCondition As String = "", _
                           Optional ByVal sDBPassword As String = "" _
                          ) As DataSet Implements SystemShare.ITransAccess.PSelectIntoDS
        If POpenCon(sDBName, sDBPassword) = True Then
            sCmdText = "select " & sFields & " from " & sTableName & sCondition
            PSelect(sTableName)
        Else
            MyDataSet = Nothing
        End If

        Return MyDataSet
    End Function

    Function PSelectByArrayQueryText(ByVal sDBName As String, ByVal sTbName() As String, ByVal sText() As String, _
                                     Optional ByVal sDBPassword As String = "" _
                                    ) As DataSet Implements SystemShare.ITransAccess.PSelectByArrayQueryText
        Dim i As Integer

        If POpenCon(sDBName, sDBPassword) = True Then
            MyDataSet = New DataSet
            Try
                objConnection.Open()
                objDataAdapter.SelectCommand = New OleDbCommand
                objDataAdapter.SelectCommand.Connection = objConnection
                objDataAdapter.SelectCommand.CommandType = CommandType.Text
                For i = 0 To sTbName.Length - 1
                    If sText(i) <> "" Then
                        objDataAdapter.SelectCommand.CommandText = sText(i)
                        objDataAdapter.SelectCommand.ExecuteNonQuery()
                        objDataAdapter.Fill(MyDataSet, sTbName(i))
                    End If
                Next i
            Catch ex As Exception
                MyDataSet = Nothing
            Finally
                PCloseCon()
            End Try
        Else
            MyDataSet = Nothing
        End If

        Return MyDataSet
    End Function

    Function PUpdate(ByVal sDBName As String, ByVal oUpdateDS As System.Data.DataSet, _
                     Optional ByVal sTableName As String = "", _
                     Optional ByVal sDBPassword As String = "" _
                    ) As Boolean Implements SystemShare.ITransAccess.PUpdate
        PUpdate = True
        If (POpenCon(sDBName, sDBPassword) = False) Then
            PUpdate = False
            Exit Function
        End If

        Try
            objConnection.Open()
            '開啟BeginTransaction
            objTrans = objConnection.BeginTransaction()

            If sTableName = "" Then '判斷來源的指令資料表名稱是否為空值，因為要確定是用指定的名稱去更新資料表
                sTableName = oUpdateDS.Tables(0).TableName '空值則取預設的Index = 0則使用自己的資料表名稱
            End If

            sVTableName = sTableName

            PUpdateByBuildCommand(oUpdateDS)

            objTrans.Commit()
        Catch ex As Exception
            If objTrans IsNot Nothing AndAlso objTrans.Connection IsNot Nothing Then objTrans.Rollback()
            PUpdate = False
        Finally
            PCloseCon()
        End Try
    End Function

    Function PUpdate3(ByVal sDBName As String, ByVal oUpdateDS As DataSet, _
                       ByVal oUpdateDS2 As DataSet, ByVal oUpdateDS3 As DataSet, _
                       Optional ByVal sDBPassword As String = "" _
                     ) As Boolean Implements SystemShare.ITransAccess.PUpdate3
        Dim MyRealDS As New DataSet, MyRealDS2 As New DataSet, MyRealDS3 As New DataSet

        PUpdate3 = True
        If (POpenCon(sDBName, sDBPassword) = False) Then
            PUpdate3 = False
            Exit Function
        End If

        Try
            objConnection.Open()

            objTrans = objConnection.BeginTransaction() '開啟BeginTransaction

            sCondition = " where JID = -1"
            sVTableName = oUpdateDS.Tables(0).TableName '取資料表的名字
            PUpdateByBuildCommand(oUpdateDS)

            If (Not oUpdateDS2 Is Nothing) Then
                sVTableName = oUpdateDS2.Tables(0).TableName '取資料表的名字
                PUpdateByBuildCommand(oUpdateDS2)
            End If

            If (Not oUpdateDS3 Is Nothing) Then
                sVTableName = oUpdateDS3.Tables(0).TableName '取資料表的名字
                PUpdateByBuildCommand(oUpdateDS3)
            End If

            objTrans.Commit() '執行commit指令
        Catch ex As Exception
            PUpdate3 = False

            If objTrans IsNot Nothing AndAlso objTrans.Connection IsNot Nothing Then objTrans.Rollback()
        Finally
            PCloseCon()
        End Try

    End Function

    Function PRunSqlCmd(ByVal sDBName As String, ByVal sSqlCmd As String, _
                        Optional ByVal sDBPassword As String = "" _
                       ) As Boolean Implements SystemShare.ITransAccess.PRunSqlCmd
        PRunSqlCmd = POpenCon(sDBName, sDBPassword)
        If PRunSqlCmd = True Then
            Try
                objConnection.Open()

                objDataAdapter.SelectCommand = New OleDbCommand

                objDataAdapter.SelectCommand.Connection = objConnection
                objDataAdapter.SelectCommand.CommandText = sSqlCmd
                objDataAdapter.SelectCommand.CommandType = CommandType.Text

                objDataAdapter.SelectCommand.ExecuteNonQuery()
            Catch ex As OleDbException
                PRunSqlCmd = False
            Finally
                objConnection.Close()
            End Try
        End If

    End Function

    Function PRunSqlCmdByTrans(ByVal sDBName As String, ByVal sRunText() As String, _
                               Optional ByVal sDBPassword As String = "" _
                              ) As Boolean Implements SystemShare.ITransAccess.PRunSqlCmdByTrans
        Dim i As Integer

        PRunSqlCmdByTrans = POpenCon(sDBName, sDBPassword)
        If PRunSqlCmdByTrans = True Then
            Try
                objConnection.Open()
                objTrans = objConnection.BeginTransaction
                objDataAdapter.SelectCommand = New OleDbCommand
                objDataAdapter.SelectCommand.Connection = objConnection
                objDataAdapter.SelectCommand.Transaction = objTrans
                objDataAdapter.SelectCommand.CommandType = CommandType.Text

                For i = 0 To sRunText.Length - 1
                    If sRunText(i) <> "" Then
                        objDataAdapter.SelectCommand.CommandText = sRunText(i)
                        objDataAdapter.SelectCommand.ExecuteNonQuery()
                    End If
                Next i
                objTrans.Commit()
            Catch ex As OleDbException
                PRunSqlCmdByTrans = False
                If objTrans IsNot Nothing AndAlso objTrans.Connection IsNot Nothing Then objTrans.Rollback()
            Finally
                objConnection.Close()
            End Try
        End If
    End Function
#End Region
End Class
