' Reads a grid's data from an XML file into a DataSet, then deletes that file; any error is shown
' in a message box and the DataSet is still returned.
Imports System.IO
Public Class GridDataByFile
    Public Sub New()

    End Sub

    Public Function PGetGridData(ByVal sGridFilePath As String) As DataSet
        Dim m_dsGridData As New DataSet
        Try
            m_dsGridData.ReadXml(sGridFilePath)
            Dim UpLoadFile As FileInfo
            UpLoadFile = New FileInfo(sGridFilePath)
            If Not UpLoadFile Is Nothing Then
                ' The file is deleted only after ReadXml succeeds; if reading throws, the file
                ' stays on disk.
                UpLoadFile.Delete()
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
        Return m_dsGridData
    End Function
End Class
