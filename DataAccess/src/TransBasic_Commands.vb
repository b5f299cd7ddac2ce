Imports SystemShare

Imports System
Imports System.Data
Imports System.Data.SqlClient

Partial Public Class TransBasic
    Inherits MarshalByRefObject
    Implements ITransBasic

#Region "变量"


#End Region

#Region "方法"

#Region "压缩"
    ''' <summary>
    ''' Compression is decided by a running total of rows across tables: if the limit
    ''' iCompressRecordNum were 100 and the tables held 60 and 50 rows, the total reaches 110 at the
    ''' second table. The whole set is then serialized and gzipped. The same instance comes back
    ''' with only a "Compress" table holding the bytes. Below the limit, or for Nothing, the
    ''' argument is returned as it came.
    ''' </summary>
    Public Function PCompressDataSet(ByVal objDataSet As System.Data.DataSet) As System.Data.DataSet

        If Not (objDataSet Is Nothing) Then
            Dim sum As Integer = 0
            Dim x As Integer
            For x = 0 To objDataSet.Tables.Count - 1
                sum = sum + objDataSet.Tables(x).Rows.Count
                If sum >= iCompressRecordNum Then
                    ' The copy is what gets serialized, because the original object's tables are
                    ' cleared below and reused as the container for the compressed result.
                    Dim objDataSetNew As System.Data.DataSet = objDataSet.Copy
                    Dim Input() As Byte
                    Dim Mylen As Integer
                    Dim zos As System.IO.Compression.GZipStream
                    Dim ms2 As System.IO.MemoryStream
                    Dim bf As System.Runtime.Serialization.Formatters.Binary.BinaryFormatter = New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
                    Dim btemp() As Byte
                    Dim ms1 As New System.IO.MemoryStream()
                    objDataSetNew.RemotingFormat = SerializationFormat.Binary
                    bf.Serialize(ms1, objDataSetNew)
                    Input = ms1.ToArray
                    Mylen = Input.Length
                    ms2 = New System.IO.MemoryStream()
                    ' The True argument leaves ms2 open when the GZipStream closes. Closing zos is
                    ' what flushes the final gzip block, so it must come before ms2.ToArray.
                    zos = New System.IO.Compression.GZipStream(ms2, System.IO.Compression.CompressionMode.Compress, True)
                    zos.Write(Input, 0, Mylen)
                    zos.Close()
                    ms2.Close()
                    ms1.Close()
                    btemp = ms2.ToArray
                    ' Callers still holding references to the old tables lose them from this
                    ' DataSet, since the same object is returned rather than a new one.
                    objDataSet.Tables.Clear()
                    objDataSet.Tables.Add("Compress")
                    objDataSet.Tables("Compress").Columns.Add("CompressDataSet", GetType(System.Byte()))
                    Dim dr As DataRow = objDataSet.Tables("Compress").NewRow
                    dr("CompressDataSet") = btemp
                    objDataSet.Tables("Compress").Rows.Add(dr)
                    Return objDataSet
                End If
            Next
        End If
        Return objDataSet
    End Function
#End Region


    '-------------------------------------------
    '函数功能：根据条件到单一的数据表中获取数据
    '参数：
    '       sVTName   ：需要查找的表名称
    '       sVSelectCondition：条件语句
    '返回值：查找到的数据集
    '--------------------------------------------
    Protected Function PSelectIntoDataset(ByVal sVTName As String, ByVal sVSelectCondition As String) As DataSet

        ' The shared fields are set before PSelect runs, and MyDataSet is read after it, so this
        ' call order must be kept.
        sVTableName = sVTName
        ' The condition is appended with no separator, so it must start with a space: " Where ID =
        ' 5" gives "Select * From T Where ID = 5".
        sCmdText = "Select * From " & sVTableName & sVSelectCondition

        PSelect()

        Return MyDataSet

    End Function

    '---------------------------------------
    '函数功能：根据条件查找符合的记录是否存在
    '参数：
    '       sVTName   ：需要查找的表名称
    '       sVCondition：条件语句
    '返回值：
    '---------------------------------------
    Protected Function PFindRecord(ByVal sVTName As String, ByVal sVCondition As String) As Integer
        ' The result is the first column of the first matching row, converted to Integer, or 0
        ' when no row matches. Any failure returns -25003 and also records it in iDBID. The
        ' connection is closed on both paths.
        PFindRecord = 0
        Try
            objConnection.Open()
            objDataAdapter.SelectCommand = New SqlCommand
            objDataAdapter.SelectCommand.Connection = objConnection
            objDataAdapter.SelectCommand.CommandText = "Select top 1 * From " & sVTName & sVCondition      'sVCondition为空发生错误
            objDataAdapter.SelectCommand.CommandType = CommandType.Text
            objDataAdapter.SelectCommand.CommandTimeout = iSeleTimeOut
            PFindRecord = objDataAdapter.SelectCommand.ExecuteScalar()
        Catch exp As Exception
            iDBID = -25003
            Return -25003 '数据库操作失败
        Finally
            objConnection.Close()
        End Try
    End Function

    '---------------------------------------------
    '函数功能：根据一组条件查找，并返回查找到的记录总数
    '参数：
    '       sVTName     ：要查找的表名数组
    '       sVCondition ：条件数组 
    '       iDALPara    ：数据层参数，包括用户ID，ACC，SERV，事物处理，是否记日志等 
    '返回值：
    '---------------------------------------------
    Public Function PFindRecord(ByVal sVTName() As String, ByVal sVCondition() As String, ByVal iDALPara() As Integer) As Integer Implements ITransBasic.PFindRecord
        ' A negative result from PBuildString returns 0 before any query runs. Each table is
        ' paired with the condition at the same index, so sVCondition must be at least as long as
        ' sVTName. The result is the last scalar read, not a count. For example, if table A has no
        ' row (0) and table B's first column holds 7, the result is 7.
        PFindRecord = 0
        If (PBuildString(iDALPara) < 0) Then
            '解析数据层参数，获得各层处理数据库的特点，目前为是否进行事物处理，是否记录日志 
            Exit Function
        End If
        Try
            objConnection.Open()
            objDataAdapter.SelectCommand = New SqlCommand
            objDataAdapter.SelectCommand.Connection = objConnection
            objDataAdapter.SelectCommand.CommandTimeout = iSeleTimeOut
            For I As Integer = 0 To sVTName.Length - 1
                objDataAdapter.SelectCommand.CommandText = "Select top 1 * From " & sVTName(I) & sVCondition(I)      'sVCondition为空发生错误
                objDataAdapter.SelectCommand.CommandType = CommandType.Text
                PFindRecord = objDataAdapter.SelectCommand.ExecuteScalar()
                ' The loop stops at the first positive value. A found row whose first column is 0
                ' or negative counts the same as no row, and the loop moves on to the next table.
                If PFindRecord > 0 Then Exit For
            Next
        Catch exp As Exception
            iDBID = -25003
            PFindRecord = -25003 '数据库操作失败
        Finally
            objConnection.Close()
        End Try
    End Function

    '------------------------------------
    '函数功能：执行指定的Sql语句
    '参数：
    '       sCreStr ：Sql语句 
    '返回值：
    '-----------------------------------
    Public Sub PSelectByCommand(ByVal sCreStr As String) Implements ITransBasic.PSelectByCommand
        ' This method neither opens the connection nor sets a transaction, so objConnection must
        ' already be open. It replaces the adapter's SelectCommand and discards any row count or
        ' result.
        objDataAdapter.SelectCommand = New SqlCommand
        objDataAdapter.SelectCommand.Connection = objConnection
        objDataAdapter.SelectCommand.CommandText = sCreStr
        objDataAdapter.SelectCommand.CommandType = CommandType.Text
        objDataAdapter.SelectCommand.CommandTimeout = iSeleTimeOut
        objDataAdapter.SelectCommand.ExecuteNonQuery()
    End Sub

    '-------------------------------------------
    '函数功能：删除某些符合特定条件的数据
    '参数：
    '       sVTableName              ：需要删除数据的表名称
    '       sVDeleteCondition        : sVDeleteCondition是删除的条件，如果将所有
    '                                  符合条件的都删除，那么sVDeleteCondition的
    '                                  形式为 . Where ... (相当于Sql语句了)
    '返回值：
    '--------------------------------------------
    Protected Sub PDeleteByCommand(ByVal sVTableName As String, ByVal sVDeleteCondition As String)
        ' The command joins objTrans, so the connection must be open and the transaction begun on
        ' it. Exceptions reach the caller, and an empty condition deletes every row in the table.
        objDataAdapter.DeleteCommand = New SqlCommand
        objDataAdapter.DeleteCommand.Connection = objConnection
        objDataAdapter.DeleteCommand.Transaction = objTrans                             '设置处理事务之处理
        objDataAdapter.DeleteCommand.CommandText = "Delete From " & sVTableName & sVDeleteCondition    '删除指定数据
        objDataAdapter.DeleteCommand.CommandType = CommandType.Text
        objDataAdapter.DeleteCommand.ExecuteNonQuery()
    End Sub

    '-----------------------------------------
    '函数功能：执行sCmdText中的更新语句
    '参数：
    '返回值：
    '-----------------------------------------
    Protected Sub PUpdateByCmd()
        ' The statement comes from the shared field sCmdText, so that field must be set before
        ' this call. It runs inside objTrans with the select timeout.
        objDataAdapter.UpdateCommand = New SqlCommand
        objDataAdapter.UpdateCommand.Connection = objConnection
        objDataAdapter.UpdateCommand.CommandText = sCmdText                             '更新数据的Sql语句
        objDataAdapter.UpdateCommand.CommandType = CommandType.Text
        objDataAdapter.UpdateCommand.Transaction = objTrans                             '设置处理事务之处理
        objDataAdapter.UpdateCommand.CommandTimeout = iSeleTimeOut
        objDataAdapter.UpdateCommand.ExecuteNonQuery()                                  '执行更新
        objDataAdapter.UpdateCommand = Nothing                                          '清除命令
    End Sub

#End Region

End Class
