' Runs SQL text against a SQL Server database and logs SQL errors to a text file next to the
' executable. PRunSelectCmd gets a connection string from PGetSQLUserAndPw, opens the shared
' connection, executes the text without reading any results, and closes the connection in Finally.
' A SqlException is passed to PWriteErrorString. The connection and adapter fields are reused by
' every call.
Imports System.Data.SqlClient
Imports System.IO
Imports Microsoft.VisualBasic

Public Class RunSql

    Private objConnection As New SqlConnection
    Private objDataAdapter As New SqlDataAdapter

    '----------------------------获取登陆SqlServer用户名和密码-------------------------------
    Private Function PGetSQLUserAndPw(ByVal sDBName As String) As String
        Dim objDs As New DataSet
        Dim strServer As String
        objDs.ReadXml(Application.StartupPath + "\SAdminCon.xml")
        ' Settings come from the first row of the first table in the XML file. A JTallaZoPara2
        ' value of 0 selects SQL login with JLogUser and JLogPw; any other value uses Windows
        ' integrated security.
        If objDs.Tables(0).Rows(0).Item("JTallaZoPara2") = 0 Then
            strServer = "data source=" & objDs.Tables(0).Rows(0).Item("JServer") & ";" & _
                "initial Catalog=" & sDBName & ";" & _
                "user id=" & objDs.Tables(0).Rows(0).Item("JLogUser") & ";" & _
                "password=" & objDs.Tables(0).Rows(0).Item("JLogPw")
        Else
            strServer = "data source=" & objDs.Tables(0).Rows(0).Item("JServer") & ";" & _
                "integrated security=SSPI" & ";" & _
                "Initial Catalog=" & sDBName
        End If
        Return strServer
    End Function
    '----------------------------获取登陆SqlServer用户名和密码-------------------------------

    '----------------------------执行SqlServer的SqlCommand-------------------------------
    Public Sub PRunSelectCmd(ByVal sDBName As String, ByVal sSQLWords As String)
        Try
            objConnection.ConnectionString = PGetSQLUserAndPw(sDBName)
            objConnection.Open()

            objDataAdapter.SelectCommand = New SqlCommand
            objDataAdapter.SelectCommand.Connection = objConnection
            objDataAdapter.SelectCommand.CommandText = sSQLWords
            objDataAdapter.SelectCommand.CommandType = CommandType.Text
            ' ExecuteNonQuery runs any statement, so the adapter only holds the command and no
            ' rows are filled.
            objDataAdapter.SelectCommand.ExecuteNonQuery()
        Catch ex As SqlException
            PWriteErrorString(ex.ToString)
        Finally
            objConnection.Close()
        End Try
    End Sub
    '----------------------------执行SqlServer的SqlCommand-------------------------------

    '----------------------------错误写T到Error文件-------------------------------
    Public Sub PWriteErrorString(ByVal sEX As String)
        ' Every exception while logging is swallowed, so logging never throws into the caller's
        ' Catch.
        Try
            Dim sFilePathAndName As String = Application.StartupPath + "\UpgradeError.txt"

            If File.Exists(sFilePathAndName) = False Then
                ' File.Create returns an open stream, which is closed at once so the writer below
                ' can open the file.
                File.Create(sFilePathAndName).Close()
            End If
            '如果error档案大于2M时，重新创建Error文件  
            Dim fileinf As New FileInfo(sFilePathAndName)
            Dim sw As StreamWriter
            ' A length of 2,200,000 bytes gives about 2148 KB, which is over 2048, so CreateText
            ' overwrites the log; smaller files are appended to.
            If fileinf.Length / 1024 > 2048 Then
                sw = fileinf.CreateText()
            Else
                sw = fileinf.AppendText()
            End If
            sw.WriteLine("---------------------------------------------------------")
            sw.WriteLine(Now.ToString)
            sw.WriteLine(sEX)
            sw.WriteLine("---------------------------------------------------------")
            sw.WriteLine(Environment.NewLine)
            '结束---
            sw.Close()
        Catch ex As Exception
        End Try
    End Sub
    '----------------------------错误写T到Error文件-------------------------------

End Class
