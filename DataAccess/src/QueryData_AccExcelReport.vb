Imports SystemShare
Imports System.Data.SqlClient
Imports System.Data.OleDb
Partial Public Class QueryData
    Inherits TransBasic
    Implements SystemShare.IQueryData

#Region "获取Excel"
    Public Function PAccGetExcelReport(ByVal iJID As Integer, ByVal sVSelectCondition As String, ByVal iDALPara() As Integer, ByVal bExportServer As Boolean, Optional ByVal iBeginYear As Integer = 0, Optional ByVal iBeginMonth As Integer = 0, Optional ByVal iEndYear As Integer = 0, Optional ByVal iEndMonth As Integer = 0, Optional ByVal sDeptName As String = "", Optional ByVal iBeginDay As Integer = 0, Optional ByVal iEndDay As Integer = 0, Optional ByVal sGroupByFields As String = "") As Byte() Implements SystemShare.IQueryData.PAccGetExcelReport
        Dim bReturn() As Byte = Nothing
        Dim iJReportType As Integer
        Dim dsdatabill As DataSet = PSelectByFields("tuserreportbill", " JExcel,JCode,JReportType ", " where jid=" + iJID.ToString, iDALPara, False)

        Dim iCheckInt As Integer = If(dsdatabill Is Nothing OrElse dsdatabill.Tables.Count <= 0, 0, 1)
        If iCheckInt = 1 AndAlso dsdatabill.Tables(0).Rows.Count > 0 Then
            iJReportType = CInt(dsdatabill.Tables(0).Rows(0).Item("JReportType"))
            Dim dsBill As DataSet = Nothing
            Dim ds As DataSet
            Select Case iJReportType
                Case 1
                    If iBeginDay > 0 AndAlso iEndDay > 0 Then
                        Dim sbillCondition As String = sVSelectCondition.Replace("VGather.", "") + " and  year(jbilldate)*10000+month(jbilldate)*100+day(jbilldate) between " + (iBeginYear * 10000 + iBeginMonth * 100 + iBeginDay).ToString + " and " + (iEndYear * 10000 + iEndMonth * 100 + iEndDay).ToString
                        dsBill = PSelectByFields("VAccGridBrow", "*", sbillCondition + " order by jbilldate,jbillcode,jaccid", iDALPara, False)
                        If sVSelectCondition.Contains("JMakerID") Then
                            If sVSelectCondition.Contains("JAccID") Then
                                sVSelectCondition = sVSelectCondition.Substring(0, sVSelectCondition.IndexOf("and JAccID")) + sVSelectCondition.Substring(sVSelectCondition.IndexOf("and JMakerID"), Len(sVSelectCondition) - sVSelectCondition.IndexOf("and JMakerID"))
                            End If
                        Else
                            If sVSelectCondition.Contains("JAccID") Then
                                sVSelectCondition = sVSelectCondition.Substring(0, sVSelectCondition.IndexOf("and JAccID"))
                            End If
                        End If
                        If sVSelectCondition.Contains("JDCID") Then
                            sVSelectCondition = sVSelectCondition.Replace("and JDCID=1", "")
                            sVSelectCondition = sVSelectCondition.Replace("and JDCID=-1", "")
                        End If
                    End If
                Case 3
                    Dim sbillCondition As String = sVSelectCondition.Replace("VGather.", "") + " and JUseID >=0 and year(jbilldate)*100+month(jbilldate) between " + (iBeginYear * 100 + iBeginMonth).ToString + " and " + (iEndYear * 100 + iEndMonth).ToString
                    Dim sFields As String = sGroupByFields
                    If Right(sGroupByFields, 2) = "ID" Then
                        sFields = Mid(sGroupByFields, 1, Len(sGroupByFields) - 2)
                        sFields = sGroupByFields + "," + sFields + "Code," + sFields + "Name"
                    End If
                    dsBill = PSelectByFields("VAccBill", sFields, sbillCondition + " Group by " + sFields + " Order by " + sFields, iDALPara, False)
            End Select

            Dim sMakerCondition As String = String.Empty
            If sVSelectCondition.Contains("JMakerID") Then
                sMakerCondition = " and JMakerID > 0"
                sVSelectCondition = sVSelectCondition.Replace("and JMakerID > 0", "")
            End If
            Select Case iJReportType
                Case 2
                    ds = PRunSelectCmd("exec CAccAccountGather '" + sVSelectCondition.Replace("'", "''") + "','" + sMakerCondition + "',1", iDALPara, False)
                Case 3
                    ds = PRunSelectCmd("exec CAccAccountGather ", iDALPara, False)
                Case Else
                    ds = PRunSelectCmd("exec CAccAccountGather '" + sVSelectCondition.Replace("'", "''") + "','" + sMakerCondition + "'", iDALPara, False)
            End Select

            Try
                Dim excelReport As New ExcelOperate
                With excelReport
                    .sDate = iBeginYear.ToString + "年" + iBeginMonth.ToString + "月 至 " + iEndYear.ToString + "年" + iEndMonth.ToString + "月"
                    .sDept = sDeptName
                    bReturn = .PReplaceExcelCell(dsdatabill.Tables(0).Rows(0), ds, 1, Nothing, Nothing, Nothing, bExportServer, iBeginYear, iBeginMonth, iEndYear, iEndMonth, dsBill, sGroupByFields)
                End With
            Catch ex As Exception

            End Try
        End If
        Return bReturn
    End Function
#End Region
End Class
