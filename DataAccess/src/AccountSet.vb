Imports System.Data.SqlClient
Partial Public Class AccountSet
    Private objConnection As New System.Data.SqlClient.SqlConnection
    Private iDBID As Integer
    Private oTransXml As New TransXml
    Private osysFunction As SystemShare.sysFunction
    Private objDataAdapter As New System.Data.SqlClient.SqlDataAdapter
    Private objSystemLogic As New SystemShare.SystemLogic
#Region "Create A database file"
    Private oSystemPara As SystemShare.SystemPara
    Private sFixName As String = "MelvaRix999"
    Private sConString As String = PGetSQLUserAndPw("Master")
#End Region
    Private iArr1() As Integer
    Private iArr2() As Integer
    Private iArr3() As Integer
    Private iArr4() As Integer
    Private iArr5() As Integer
    Private iArr6() As Integer
    Private iArr7() As Integer
    Private iArr8() As Integer
    Private iArr9() As Integer
    Private sArr1() As String
    Private sArr2() As String
    Private sArr3() As String
    Private sArr4() As String
    Private sArr5() As String
    Private sArr6() As String
    Private iTmpID As Integer
    Private objTrans As System.Data.SqlClient.SqlTransaction
    Private iVarLen As Object
#Region "Test a database file if can server"
    Public Function PTestConnection(ByVal sDBName As String, Optional ByVal bIsSubscibeServer As Boolean = False) As Boolean
        Dim bTest As Boolean = False
        Dim sSQLCon As String
        If bIsSubscibeServer = False Then
            sSQLCon = PGetSQLUserAndPw(sDBName)
        Else
            sSQLCon = PGetSQLUserAndPw2(sDBName)
        End If
        Try
            objConnection.ConnectionString = sSQLCon
            objConnection.Open()
            bTest = True
        Catch ex As Exception
            bTest = False
        Finally
            objConnection.Close()
        End Try

        Return bTest
    End Function
#End Region

#Region "Check database count by try method"
    Public Function PChkDBCountByTry() As Integer
        Dim iDBCount As Integer = 0
        Dim dSser As DataSet
        Dim sSQLCon As String = PGetSQLUserAndPw("Master")
        Try
            objConnection.ConnectionString = sSQLCon
            objConnection.Open()
            dSser = PSelectDSNotByTrans("sysdatabases", " where name like 'melvarix%'")
            If dSser Is Nothing = False Then
                If dSser.Tables.Count > 0 Then
                    iDBCount = dSser.Tables(0).Rows.Count
                End If
            End If
        Catch ex As Exception
            PSqlExceptionHandle(ex.ToString)
        Finally
            objConnection.Close()
        End Try

        Return iDBCount
    End Function

#End Region
    Private Function PBuildStringFromFile(ByVal iAccID As Integer) As String
        Dim sSQLStr, sDBName As String
        If iAccID = 0 Then
            sDBName = "Master"
        Else
            sDBName = "MELVARIX" & iAccID
        End If
        sSQLStr = PGetSQLUserAndPw(sDBName)
        Return sSQLStr
    End Function
    Private Function PBuildStringFromFile(ByVal sLastName) As String
        Dim sSQLStr, sDBName As String
        sDBName = "MELVARIX" & sLastName
        sSQLStr = PGetSQLUserAndPw(sDBName)
        Return sSQLStr
    End Function
    Private Function PGetSQLUserAndPw(ByVal sDBName As String) As String
        Dim dsXMLCon As DataSet
        Dim sSQLCon As String
        dsXMLCon = oTransXml.PReadXml("SAdminCon.xml")
        If dsXMLCon.Tables(0).Rows(0).Item("JTallaZoPara2") = 0 Then
            sSQLCon = "data source=" & dsXMLCon.Tables(0).Rows(0).Item("JServer") _
            & ";initial Catalog=" & sDBName _
            & ";user id=" & dsXMLCon.Tables(0).Rows(0).Item("JLogUser") _
            & ";password=" & SystemShare.sysFunction.PGetPassNumber(dsXMLCon.Tables(0).Rows(0).Item("JLogPw"))
        Else
            sSQLCon = "data source=" & dsXMLCon.Tables(0).Rows(0).Item("JServer") _
            & ";integrated security=SSPI" _
            & ";Initial Catalog=" & sDBName
        End If
        Return sSQLCon
    End Function
    Private Function PGetSQLUserAndPw2(ByVal sDBName As String) As String
        Dim dsXMLCon As DataSet
        Dim sSQLCon As String
        dsXMLCon = oTransXml.PReadXml("SAdminCon.xml")
        sSQLCon = "data source=" & dsXMLCon.Tables(0).Rows(0).Item("JServer2") _
        & ";initial Catalog=" & sDBName _
        & ";user id=" & dsXMLCon.Tables(0).Rows(0).Item("JLogUser2") _
        & ";password=" & SystemShare.sysFunction.PGetPassNumber(dsXMLCon.Tables(0).Rows(0).Item("JLogPw2"))
        Return sSQLCon
    End Function
    Protected Sub PSqlExceptionHandle(ByVal ex As String)
        objSystemLogic.PWriteErrorString(ex.ToString)
        Exit Sub
    End Sub
#Region "Create account"
#Region "create a new account set"
    Public Function CreAccSet(ByVal sDBName As String, ByVal sPath As String, ByRef sError As String) As Integer
        Dim iError As Integer = 1
        Dim sCreCmdTxt As String
        Try
            objConnection.ConnectionString = sConString
            objConnection.Open()
            sCreCmdTxt = "RESTORE DATABASE " & PQuoteName(sDBName) & " FROM DISK = " & PQuoteString(sPath & "\MELVARIXNew.TS") & " WITH MOVE " _
            & PQuoteString(sFixName) & " TO " & PQuoteString(sPath & "\Data\" & sDBName & ".mdf") & ", MOVE " _
            & PQuoteString(sFixName & "_log") & " TO " & PQuoteString(sPath & "\Data\" & sDBName & ".ldf") & ", REPLACE"
            Call PRunCreCmd(sCreCmdTxt)
        Catch ex As Exception
            iDBID = -25009
            iError = iDBID
            sError = ex.ToString
            PSqlExceptionHandle(ex.ToString)
        Finally
            objConnection.Close()
        End Try
        Return iError
    End Function

    Private Shared Function PQuoteName(ByVal sName As String) As String
        Return "[" & sName.Replace("]", "]]") & "]"
    End Function

    Private Shared Function PQuoteString(ByVal sText As String) As String
        Return "'" & sText.Replace("'", "''") & "'"
    End Function
#End Region

    Private Function PChkUserCount(ByVal iAccID As Integer) As Integer
        Dim dsUser As DataSet = PSelectDSNotByTrans("TUserLog", " Where JLogoutTime is Null")
        Dim iCount As Integer = 0
        If dsUser Is Nothing = True Then
            Return iCount
        End If
        Return dsUser.Tables(0).Rows.Count
    End Function
#End Region

    Private Function PSelectDSNotByTrans(ByVal sVTName As String, ByVal sVCondition As String) As DataSet

        Dim myDs As DataSet = New DataSet()
        objDataAdapter.SelectCommand = New SqlCommand
        objDataAdapter.SelectCommand.Connection = objConnection
        objDataAdapter.SelectCommand.CommandText = "Select * From " & sVTName & sVCondition
        objDataAdapter.SelectCommand.CommandType = CommandType.Text
        objDataAdapter.SelectCommand.ExecuteNonQuery()
        objDataAdapter.Fill(myDs, sVTName)
        Return myDs
    End Function
    Private Function PSelectDSWithTrans(ByVal sVTName As String, ByVal sVCondition As String) As DataSet

        Dim myDs As DataSet = New DataSet()
        objDataAdapter.SelectCommand = New SqlCommand
        objDataAdapter.SelectCommand.Connection = objConnection
        objDataAdapter.SelectCommand.CommandText = "Select * From " & sVTName & sVCondition
        objDataAdapter.SelectCommand.CommandType = CommandType.Text
        objDataAdapter.SelectCommand.Transaction = objTrans
        objDataAdapter.SelectCommand.ExecuteNonQuery()
        objDataAdapter.Fill(myDs, sVTName)
        Return myDs
    End Function
    Private Function PSelectDSWithTransByCmd(ByVal sCmdStr As String) As DataSet

        Dim myDs As DataSet = New DataSet()
        objDataAdapter.SelectCommand = New SqlCommand
        objDataAdapter.SelectCommand.Connection = objConnection
        objDataAdapter.SelectCommand.CommandText = sCmdStr
        objDataAdapter.SelectCommand.CommandType = CommandType.Text
        objDataAdapter.SelectCommand.Transaction = objTrans
        objDataAdapter.SelectCommand.ExecuteNonQuery()
        objDataAdapter.Fill(myDs)
        Return myDs
    End Function
    Private Function PSelectDSWithTrans(ByVal sVTName As String, ByVal sFields As String, ByVal sVCondition As String) As DataSet

        Dim myDs As DataSet = New DataSet()
        objDataAdapter.SelectCommand = New SqlCommand
        objDataAdapter.SelectCommand.Connection = objConnection
        objDataAdapter.SelectCommand.CommandText = "Select " & sFields & " From " & sVTName & sVCondition
        objDataAdapter.SelectCommand.CommandType = CommandType.Text
        objDataAdapter.SelectCommand.Transaction = objTrans
        objDataAdapter.SelectCommand.ExecuteNonQuery()
        objDataAdapter.Fill(myDs, sVTName)
        Return myDs
    End Function
    Function PSelectIntoDS(ByVal sVTName As String, ByVal sVCondition As String, ByVal iAccID As Integer) As DataSet

        Try
            objConnection.ConnectionString = Me.PBuildStringFromFile(iAccID)
            objConnection.Open()
            Return PSelectDSNotByTrans(sVTName, sVCondition)
        Catch oSQLExc As Exception
            PSqlExceptionHandle(oSQLExc.ToString)
            Return Nothing
        Finally
            objConnection.Close()
        End Try
    End Function

    Private Sub PUpDateTableByTrans(ByVal myDs As DataSet, ByVal sVTName As String, ByVal sFields As String, ByVal sVCondition As String)
        Dim objCmdBuilder As SqlCommandBuilder
        Dim dsEmptyData As New DataSet
        objDataAdapter.SelectCommand.CommandText = "SELECT " & sFields & " FROM " & sVTName & sVCondition
        objDataAdapter.SelectCommand.Transaction = objTrans
        objCmdBuilder = New SqlCommandBuilder(objDataAdapter)
        objDataAdapter.SelectCommand.ExecuteNonQuery()
        objDataAdapter.Fill(dsEmptyData, sVTName)
        dsEmptyData.Clear()
        dsEmptyData.Merge(myDs, False, MissingSchemaAction.Ignore)
        objDataAdapter.Update(dsEmptyData, sVTName)
    End Sub
    Public Function PUpDBByCmd(ByVal iAccID As Integer, ByVal sCmdTxt As String) As Boolean
        Try
            objConnection.ConnectionString = Me.PBuildStringFromFile(iAccID)
            objConnection.Open()
            PRunCreCmd(sCmdTxt)
            Return True
        Catch oSQLExc As Exception
            Return False
        Finally
            objConnection.Close()
        End Try
    End Function

#Region "admin add user if had the same user id, one user has deleted created user with the same user id "


#End Region

End Class
