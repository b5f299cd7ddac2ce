' Runs a query through objTransAccess against the named database and returns its DataSet, with a
' wait cursor during the call and Nothing on any exception.
Imports System.Windows.Forms
Imports SystemShare
Public Class AccessClientData
    Inherits BasicClientData
    ''' <summary>
    ''' 查询返回DS
    ''' </summary>
    Function PSelectIntoDS(ByVal sDBName As String, ByVal sVTableName As String, ByVal sVSelectCondition As String, Optional ByVal sFields As String = " * ", Optional ByVal sDBPassword As String = "") As DataSet
        Try
            Cursor.Current = Cursors.WaitCursor
            Return objTransAccess.PSelectIntoDS(sDBName, sVTableName, sFields, sVSelectCondition, sDBPassword)
        Catch ex As Exception
            Return Nothing
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Function
End Class
