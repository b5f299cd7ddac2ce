Imports SystemShare
Imports System.Data.SqlClient
Imports System.data
Imports System.text

''' <summary>
''' Saves and cancels bills through inherited database helpers. Both public methods first call
''' PBuildString with the parameter array and return its result if negative, then set the shared
''' iBillType before writing. Writes run in a transaction on the inherited connection, which is
''' closed in Finally. Failures roll back, store an error code in iDBID, return it and pass the
''' exception text to PSqlExceptionHandle.
''' </summary>
Public Class TransOnlyBill
    Inherits TransBill
    Implements SystemShare.ITransOnlyBill


#Region "No Transaction"
    '盘点录入
    Public Function PUpdateOnlyBill(ByVal UpDataSet1 As DataSet, _
        ByVal iDALPara() As Integer) As Integer Implements ITransOnlyBill.PUpdateOnlyBill
        Dim iVal As Integer

        iVal = Me.PBuildString(iDALPara)
        If iVal < 0 Then
            Return iVal
        End If

        iBillType = UpDataSet1.Tables(0).Rows(0)("JBillType")
        ' A DBNull JID in the first row routes to the add path; any other JID routes to the modify
        ' path.
        If UpDataSet1.Tables(0).Rows(0)("JID") Is DBNull.Value Then
            PUpdateOnlyBill = PUpdateAddBill(UpDataSet1, iDALPara(0))
        Else
            PUpdateOnlyBill = Me.PUpdateModifyBill(UpDataSet1, iDALPara(0))
        End If
    End Function

    Private Function PUpdateAddBill(ByVal UpDataSet1 As DataSet, _
                        ByVal iAccSetID As Integer) As Integer
        Try
            ' Open is inside Try here, so a failed open is caught and returns -25021. The modify
            ' path opens outside Try, so an open failure there propagates to the caller.
            objConnection.Open()
            objTrans = objConnection.BeginTransaction()

            PUpdateAddBill = PUpdateByBuildCommand(UpDataSet1)
            objTrans.Commit()
        Catch ex As Exception
            PRollbackTrans()
            iDBID = -25021
            PUpdateAddBill = iDBID
            PSqlExceptionHandle(ex.ToString)
        Finally
            objConnection.Close()
        End Try
    End Function

    Private Function PUpdateModifyBill(ByVal UpDataSet1 As DataSet, _
                        ByVal iAccSetID As Integer) As Integer
        ' Success returns 0 whatever PUpdateByBuildCommand returns, unlike the add path, which
        ' returns that result.
        PUpdateModifyBill = 0
        objConnection.Open()
        objTrans = objConnection.BeginTransaction()
        Try

            Call PUpdateByBuildCommand(UpDataSet1)
            objTrans.Commit()
        Catch ex As Exception
            objTrans.Rollback()
            iDBID = -25021
            PUpdateModifyBill = iDBID
            PSqlExceptionHandle(ex.ToString)
        Finally
            objConnection.Close()
        End Try
    End Function

    Public Function PCancelOnlyBill(ByVal sVTN As String, ByVal iJid As Integer, _
        ByVal iDALPara() As Integer) As Integer Implements ITransOnlyBill.PCancelOnlyBill
        Dim ds As DataSet
        Dim iVal As Integer

        iVal = PBuildString(iDALPara)
        If iVal < 0 Then
            Return iVal
        End If

        sCondition = " Where JID = " & iJid
        ds = PSelectIntoDataset(sVTN, sCondition)
        ' If no row has that JID, -25004 is returned before the connection is opened.
        If ds.Tables(0).Rows.Count = 0 Then Return -25004
        Me.iBillType = ds.Tables(0).Rows(0)("JBillType")
        ' Cancelling sets JUseID to -1 and saves the row rather than deleting it.
        ds.Tables(0).Rows(0)("JUseID") = -1

        objConnection.Open()
        objTrans = objConnection.BeginTransaction()
        Try
            Call PUpdateByBuildCommand(ds)
            ' For bill type 1509, grid rows pointing at this bill get JShiftClrBillID reset to 0
            ' in the same transaction, so both changes commit or roll back together.
            If Me.iBillType = 1509 Then
                sCmdText = "update TShiftRecordGrid set JShiftClrBillID=0 " & _
                             " where JShiftClrBillID=" & iJid
                PUpdateByCmd()
            End If

            ' On success the function returns 0, because its return value is only assigned in
            ' Catch.
            objTrans.Commit()
        Catch ex As Exception
            objTrans.Rollback()
            iDBID = -25004
            PCancelOnlyBill = iDBID
            PSqlExceptionHandle(ex.ToString)
        Finally
            objConnection.Close()
        End Try
    End Function

#End Region


End Class
