' Saves, deletes, numbers, posts, closes and reopens accounting vouchers and periods, and
' generates vouchers from other bills, mostly by calling transaction and query objects with
' iDALPara. The usual flow is a confirmation prompt from objMsg, then a wait cursor or StatusForm
' around the service call, then an integer result whose negative values are handed to
' PMsgIDFromXml as message IDs. Several methods retry the call in a loop while the user agrees to
' reconnect; if the user declines, they kill the first process named ClientPara.sProcessName.
' Closing and reopening the books move the period held in ClientPara and copy the packed
' year-month into iDALPara(5), so the iDALPara passed to later calls carries the new period.
Imports System.Windows.Forms
Imports SystemShare
Public Class AccData
    Inherits ClientData
    '功能说明:生成或修改业务凭证
    Function PUpdateAccBill(ByVal UpDataSet1 As DataSet, _
                               ByVal UpDataSet2 As DataSet, ByVal bModify As Boolean) As Boolean


        ' Ret stays True unless the service returns a negative result.
        Dim Ret As Boolean = True
        Dim JBillCode As Integer
        Dim bTrans As Boolean
        Dim iResult As Integer = 0
        Dim iRetBillCode As Integer = 0


        ' The bill code entered by the user is read before saving so that it can be compared with
        ' the code the save produces; UpDataSet1 must hold at least one row in its first table.
        JBillCode = UpDataSet1.Tables(0).Rows(0)("JBillCode")


        ' The save is repeated until it returns without an exception; on an exception the user is
        ' asked to reconnect, and a declined reconnect ends the process instead of looping.
        While True
            Try
                bTrans = False
                Cursor.Current = Cursors.WaitCursor
                ' Afterwards iRetBillCode is read as the bill code the save produced, and iResult
                ' is read as either a message ID or a voucher ID.
                iResult = objTransAccBill.PUpdateAccBill(UpDataSet1, UpDataSet2, bModify, iRetBillCode, iDALPara)
            Catch ex As Exception
                bTrans = True
            Finally
                Cursor.Current = Cursors.Default
            End Try
            If bTrans = True Then
                ' The empty Then branch means the loop runs again and retries the save.
                If objMsg.PMsgReTryConnect = True Then
                Else
                    Dim oProcesses() As Process
                    oProcesses = Process.GetProcessesByName(ClientPara.sProcessName)
                    oProcesses(0).Kill()
                    Exit While
                End If
            Else
                Exit While
            End If
        End While

        ' A negative result is a message ID; it is shown and the save counts as failed.
        If iResult < 0 Then

            objMsg.PMsgIDFromXml(iResult)
            Ret = False
        Else
            ' A positive result is stored as the voucher ID in iVID and the produced code in
            ' sRetBillCode; a zero result changes neither and still returns True.
            If iResult > 0 Then
                iVID = iResult
                sRetBillCode = CStr(iRetBillCode)
                ' Only for a new voucher (JID is null) and only when not modifying: if the
                ' produced code differs from the entered one, for example 15 entered and 16
                ' produced, a message is shown but the save still counts as successful.
                If UpDataSet1.Tables(0).Rows(0)("JID") Is DBNull.Value Then
                    If iRetBillCode = JBillCode Or bModify = True Then
                    Else
                        objMsg.PMsgIDFromXml(60055)
                    End If


                End If
            End If
            Ret = True
        End If
        Return Ret
    End Function
    '功能说明:删除系统内的损益结转通过辅助进行的凭证
    Function PDeleteAccBill(ByVal iJID As Integer) As Boolean
        Const TableName As String = "TAccBill"
        Dim Ret As Boolean = True
        Dim DS As DataSet
        Dim Dr As DataRow
        Dim lCurYearMonth As Integer
        Dim dBillDate As Date

        ' Loads the voucher row by JID; if no row is found the method returns True without any
        ' prompt.
        DS = objQueryData.PSelectByFields(TableName, " * ", " WHERE JID = " & iJID, iDALPara, False)
        If Not DS Is Nothing AndAlso DS.Tables(0).Rows.Count > 0 Then
            Dr = DS.Tables(0).Rows(0)
            ' A positive JChkrID or JCashierID blocks deletion with its own message.
            If Dr("JChkrID") > 0 Then
                objMsg.PMsgIDFromXml(60476)
                Return False
            End If
            If Dr("JCashierID") > 0 Then
                objMsg.PMsgIDFromXml(60488)
                Return False
            Else
                dBillDate = Dr("JBillDate")
                ' Packing as year*100+month keeps periods in numeric order, for example year 1
                ' month 12 gives 112, which is below 201 for month 1 of year 2; a voucher dated
                ' before the current ClientPara period cannot be deleted.
                lCurYearMonth = dBillDate.Year * 100 + dBillDate.Month
                If lCurYearMonth < ClientPara.iCurYear * 100 + ClientPara.iCurMonth Then
                    objMsg.PMsgIDFromXml(60834)

                    Return False
                End If


            End If
            ' Declining the confirmation leaves Ret True and deletes nothing.
            If objMsg.PMsgAskForYesOrNo(60472) Then
                ' Any non-negative result from PDeleteBill counts as success.
                If objTransBill.PDeleteBill(TableName, iJID, iDALPara) >= 0 Then
                    Ret = True

                    objMsg.PMsgIDFromXml(60023)
                Else
                    Ret = False
                    objMsg.PMsgIDFromXml(60025)
                End If
            End If
        End If
        Return Ret
    End Function
    '功能说明:获取业务凭证的凭证号
    Function PGetAccBillCode(ByVal iDeptID As Integer, ByVal iMonth As Integer, ByVal iBillClassID As Integer, Optional ByVal iYear As Integer = Nothing) As Integer
        ' This local iVID hides the iVID that PUpdateAccBill assigns, so computing a number here
        ' leaves that value untouched.
        Dim iVID As Integer = 0
        Const TableName As String = "TAccBillNumber"
        Dim DSDept As DataSet
        Dim sSelectCondition As String
        Dim Rw As DataRow
        If ClientPara.iDeptID > 19277 Then
            objMsg.PMsgIDFromXml(60209)
            Dim oProcesses() As Process
            oProcesses = Process.GetProcessesByName(ClientPara.sProcessName)
            oProcesses(0).Kill()
        End If
        '手工凭证录入跨年
        If iYear <> 0 Then
            If iYear - ClientPara.iCurYear = 1 Then
            Else
                iYear = ClientPara.iCurYear
            End If
        Else
            iYear = ClientPara.iCurYear
        End If
        ' The next number is the stored JBillLastNO for this department, bill class, month and
        ' year plus one; it is only computed here and not recorded.
        sSelectCondition = " Where JDeptID =" & iDeptID & " and JBillInfoID =" & iBillClassID & " and JMonthNO = " & iMonth & " and JYear=" & iYear.ToString
        DSDept = PSelect(TableName, sSelectCondition)
        If Not DSDept Is Nothing Then
            If DSDept.Tables(0).Rows.Count > 0 Then
                Rw = DSDept.Tables(0).Rows(0)
                iVID = CInt(Rw("JBillLastNO"))
            End If
        End If
        ' With no matching row the result is 1; with JBillLastNO 41 it is 42.
        iVID += 1
        Return iVID

    End Function
    '功能说明:记账
    Sub PChargeAccount(ByVal bMark As Boolean)
        Dim iResult As Integer
        ' bMark selects the prompt for posting (True) or reversing a posting (False); the same
        ' flag chooses the status text and the success message.
        Dim iMsgID As Integer = IIf(bMark, 60407, 6083)
        If Not objMsg.PMsgAskIDFromXmlBybtn2(iMsgID) Then Exit Sub


        Try
            ' A new StatusForm is created on each call and closed in Finally, even when the call
            ' throws.
            oStatusForm = New StatusForm

            If bMark Then
                oStatusForm.Show("系统正在执行记账操作......", Nothing)
            Else
                oStatusForm.Show("系统正在执行反记账操作......", Nothing)
            End If
            Cursor.Current = Cursors.WaitCursor

            ' If this call throws, the exception text is shown and the result messages below are
            ' skipped.
            iResult = objTransAccBill.PChargeAccount(iDALPara, bMark, ClientPara.iUserID)


        Catch ex As Exception
            objMsg.PShowMsgFrom("提示", ex.ToString)
            Exit Sub

        Finally
            oStatusForm.Close()
            Cursor.Current = Cursors.Default
        End Try


        ' Only a positive result counts as success; zero or a negative value is passed straight to
        ' PMsgIDFromXml.
        If iResult > 0 Then
            If bMark Then

                objMsg.PMsgIDFromXml(60408)
            Else

                objMsg.PMsgIDFromXml(60415)
            End If
        Else
            objMsg.PMsgIDFromXml(iResult)
        End If
    End Sub
    '功能说明:结账
    Function PCloseBooks() As Boolean
        Dim iResult As Integer
        Dim bRet As Boolean = True

        Dim sErrString As String = ""
        ' Declining the confirmation returns True, the same value as a successful close.
        If Not objMsg.PMsgAskIDFromXmlBybtn2(60409) Then Return True
        ' Lists the departments that have vouchers in the current period but no voucher with
        ' JAutoBillID 2 and JUseID of at least 0 in that period; if there are any, the user must
        ' confirm again, and declining returns True.
        Dim oDs As DataSet = objTransBasic.PRunSelectCmd("SELECT JDeptName FROM VAccBill  WHERE year(jbilldate)*100+month(jbilldate)=" & ClientPara.iCurYear * 100 + ClientPara.iCurMonth & " and JDeptID " & _
                                           "NOT in (SELECT JDeptID FROM VAccBill WHERE JAutoBillID =2 AND JUseID >=0 AND year(jbilldate)*100+month(jbilldate)=" & ClientPara.iCurYear * 100 + ClientPara.iCurMonth & ") GROUP BY JDeptName ", iDALPara, False)
        If oDs.Tables(0).Rows.Count > 0 Then
            If Not objMsg.PMsgAskForYesOrNo(25257) Then Return bRet
        End If

        Try
            oStatusForm = New StatusForm
            oStatusForm.Show("系统正在执行结账操作......", Nothing)
            Cursor.Current = Cursors.WaitCursor

            ' sErrString receives detail text from the close, which is used only for one specific
            ' failure code.
            iResult = objTransAcc.PCarryOverFinanceAcc(sErrString, iDALPara)

        Catch ex As Exception
            bRet = False
            objMsg.PShowMsgFrom("提示", ex.ToString)
            Return bRet
        Finally
            oStatusForm.Close()
            Cursor.Current = Cursors.Default
        End Try

        ' A zero or positive result advances the period, for example month 12 of year Y becomes
        ' month 1 of Y+1 with iCurrYearMonth (Y+1)*100+1, and any other month just adds one.
        If iResult >= 0 Then
            If ClientPara.iCurMonth = 12 Then
                ClientPara.iCurMonth = 1
                ClientPara.iCurYear = ClientPara.iCurYear + 1
                ClientPara.iCurrYearMonth = ClientPara.iCurYear * 100 + ClientPara.iCurMonth
            Else
                ClientPara.iCurMonth = ClientPara.iCurMonth + 1
                ClientPara.iCurYear = ClientPara.iCurYear
                ClientPara.iCurrYearMonth = ClientPara.iCurYear * 100 + ClientPara.iCurMonth
            End If
            ' iDALPara(5) is kept equal to the new packed period so that later service calls work
            ' in the new period.
            iDALPara(5) = ClientPara.iCurrYearMonth
            objMsg.PMsgIDFromXml(60410)

        Else
            ' For this one code the message text read from the XML is shown together with the
            ' detail in sErrString; every other negative code is shown as a plain message ID.
            Dim iID As Integer = Math.Abs(iResult)
            If iID = 25240 Then
                Call objMsg.PShowMsgFrom(objMsg.PReadMsgXml(iResult), sErrString)
            Else
                objMsg.PMsgIDFromXml(iResult)
            End If
            bRet = False


        End If

        Return bRet
    End Function
    Function PBackCloseBooks() As Boolean
        Dim iResult As Integer
        Dim bRet As Boolean = True

        If Not objMsg.PMsgAskIDFromXmlBybtn2(60411) Then Return bRet

        Try
            oStatusForm = New StatusForm
            oStatusForm.Show("系统正在执行反结账操作......", Nothing)
            Cursor.Current = Cursors.WaitCursor

            iResult = objTransAcc.PBackCarryOverFinaceAcc(iDALPara)

        Catch ex As Exception

            bRet = False
            objMsg.PShowMsgFrom("提示", ex.ToString)
            Return bRet
        Finally
            oStatusForm.Close()
            Cursor.Current = Cursors.Default
        End Try

        ' Only a strictly positive result reopens the period, stepping back one month: month 1 of
        ' year Y becomes month 12 of Y-1.
        If iResult > 0 Then
            If ClientPara.iCurMonth = 1 Then
                ClientPara.iCurMonth = 12
                ClientPara.iCurYear = ClientPara.iCurYear - 1
            Else
                ClientPara.iCurMonth = ClientPara.iCurMonth - 1
                ClientPara.iCurYear = ClientPara.iCurYear
            End If
            ClientPara.iCurrYearMonth = ClientPara.iCurYear * 100 + ClientPara.iCurMonth
            ' The new packed period is copied into iDALPara(5), the same as when closing.
            iDALPara(5) = ClientPara.iCurrYearMonth
            objMsg.PMsgIDFromXml(60412)
        Else

            objMsg.PMsgIDFromXml(iResult)
            bRet = False
        End If
        Return bRet
    End Function
    Function PAutoCarryOverProfitBill(ByVal iDeptID() As Integer, ByVal iBillTypeID As Integer, ByVal iYearProfitID As Integer, ByVal sBillTypeCode As String) As Boolean
        Dim bRet As Boolean = True
        Dim iResult As Integer
        Dim sBillCode As String = ""

        If Not objMsg.PMsgAskIDFromXmlBybtn2(60413) Then Return bRet

        Try
            oStatusForm = New StatusForm
            oStatusForm.Show("系统正在执行结转期间损益操作......", Nothing)
            Cursor.Current = Cursors.WaitCursor

            iResult = objTransAccBill.PAutoCarryOverProfitBill(iDeptID, iBillTypeID, iYearProfitID, _
                                                    ClientPara.iUserID, sBillCode, iDALPara)
        Catch ex As Exception

            bRet = False
            objMsg.PShowMsgFrom("提示", ex.ToString)
            Return bRet
        Finally
            oStatusForm.Close()
            Cursor.Current = Cursors.Default
        End Try

        ' There are three outcomes: 0 shows one message and returns True, a positive result shows
        ' the success message, and a negative result is shown as a message ID and returns False.
        Select Case iResult
            Case 0
                objMsg.PMsgIDFromXml(60332)
            Case Is > 0

                objMsg.PMsgIDFromXml(60414)
            Case Is < 0
                objMsg.PMsgIDFromXml(iResult)
                bRet = False


        End Select
        Return bRet
    End Function
    Function PAutoTransAccBill(ByVal sTransTableName As String, _
                                   ByVal sBillTableName As String, _
                                   ByVal sIDs As String, _
                                   ByVal iBillType As Integer, _
                                   ByVal iClipPages As Integer, _
                                   ByVal sBillDate As String, _
                                   ByVal sMemo As String, _
                                   ByVal iTransMethodID As Integer, _
                                   ByVal iInputrID As Integer, _
                                   ByVal bSetAccBillID As Boolean, _
                                   ByVal iFunctionID As Integer, _
                                   ByVal iCostMethodID As Integer, _
                                   ByVal sAmtDecBit As String) As Boolean

        Dim Result As Integer
        Dim bTrans As Boolean
        Dim bRet As Boolean = True
        ' Uses the same retry-or-kill loop as PUpdateAccBill around the voucher generation.
        While True
            Try
                bTrans = False
                Cursor.Current = Cursors.WaitCursor
                Result = objTransAccBill.PAutoTransAccBill(sTransTableName, sBillTableName, sIDs, _
                    iBillType, iClipPages, sBillDate, sMemo, iTransMethodID, iInputrID, bSetAccBillID, iFunctionID, iCostMethodID, sAmtDecBit, iDALPara)

            Catch ex As Exception
                bTrans = True

            Finally
                Cursor.Current = Cursors.Default
            End Try
            If bTrans = True Then
                If objMsg.PMsgReTryConnect = True Then
                Else
                    Dim oProcesses() As Process
                    oProcesses = Process.GetProcessesByName(ClientPara.sProcessName)
                    oProcesses(0).Kill()
                    Exit While
                End If
            Else
                Exit While
            End If
        End While

        ' Only a negative result is reported and returns False; zero and positive results both
        ' return True with no message.
        If Result < 0 Then
            objMsg.PMsgIDFromXml(Result)
            bRet = False

        Else
            bRet = True


        End If
        Return bRet


    End Function
    Function PAutoTransAccBillForUF(ByVal sTransTableName As String, _
                                ByVal sBillTableName As String, ByVal sIDs As String, ByVal iBillType As Integer, _
                               ByVal iClipPages As Integer, ByVal sBillDate As String, _
                              ByVal sMemo As String, ByVal iTransMethodID As Integer, ByVal iFunctionID As Integer, _
                              ByVal bSetAccBillID As Boolean, ByVal sInputrName As String) As DataSet

        Dim bTrans As Boolean
        Dim oRetDS As DataSet
        While True
            Try
                bTrans = False
                Cursor.Current = Cursors.WaitCursor
                ' No messages are shown here; the caller receives the returned DataSet, or Nothing
                ' after a failure. The service gets sInputrName, iFunctionID and bSetAccBillID in
                ' an order that differs from this method's parameters.
                oRetDS = objTransAccBill.PAutoTransAccBillForUF(sTransTableName, sBillTableName, sIDs, _
                    iBillType, iClipPages, sBillDate, sMemo, iTransMethodID, sInputrName, iFunctionID, bSetAccBillID, iDALPara)

            Catch ex As Exception
                bTrans = True
                ' Clearing oRetDS on each failed attempt keeps a failed call from returning a
                ' stale result.
                oRetDS = Nothing
            Finally
                Cursor.Current = Cursors.Default
            End Try
            If bTrans = True Then
                If objMsg.PMsgReTryConnect = True Then
                Else
                    Dim oProcesses() As Process
                    oProcesses = Process.GetProcessesByName(ClientPara.sProcessName)
                    oProcesses(0).Kill()
                    Exit While
                End If
            Else
                Exit While
            End If
        End While

        Return oRetDS
    End Function
    Function PAutoTransAccBillForUF2(ByVal sTransTableName As String, _
                               ByVal sBillTableName As String, ByVal sIDs As String, ByVal iBillType As Integer, _
                              ByVal iClipPages As Integer, ByVal sBillDate As String, _
                             ByVal sMemo As String, ByVal iTransMethodID As Integer, _
                             ByVal bSetAccBillID As Boolean, ByVal sInputrName As String, _
                                ByVal iFuncID As Integer, _
                                ByVal iCostMethodID As Integer, _
                                ByVal sAmtDecBit As String) As DataSet

        Dim bTrans As Boolean
        Dim oRetDS As DataSet
        While True
            Try
                bTrans = False
                Cursor.Current = Cursors.WaitCursor
                ' Same retry pattern as PAutoTransAccBillForUF; the cost method and decimal-place
                ' text are forwarded after bSetAccBillID.
                oRetDS = objTransAccBill.PAutoTransAccBillForUF2(sTransTableName, sBillTableName, sIDs, _
                    iBillType, iClipPages, sBillDate, sMemo, iTransMethodID, sInputrName, bSetAccBillID, iFuncID, iCostMethodID, sAmtDecBit, iDALPara)

            Catch ex As Exception
                bTrans = True
                ' Cleared so that a failed attempt returns Nothing.
                oRetDS = Nothing
            Finally
                Cursor.Current = Cursors.Default
            End Try
            If bTrans = True Then
                If objMsg.PMsgReTryConnect = True Then
                Else
                    Dim oProcesses() As Process
                    oProcesses = Process.GetProcessesByName(ClientPara.sProcessName)
                    oProcesses(0).Kill()
                    Exit While
                End If
            Else
                Exit While
            End If
        End While

        Return oRetDS
    End Function
    Sub PReOrderBillCode(ByVal iYear As Integer, ByVal iMonth As Integer, ByVal oDeptDS As DataSet, ByVal iBillType As Integer)
        Dim iResult As Integer = 0
        If Not objMsg.PMsgAskIDFromXmlBybtn2(60579) Then Exit Sub


        ' An exception is caught without a message, which leaves iResult at 0 and leads to the
        ' failure message below.
        Try
            oStatusForm = New StatusForm

            oStatusForm.Show("系统正在重排凭证号......", Nothing)
            Cursor.Current = Cursors.WaitCursor

            iResult = objTransAccBill.PReOrderBillCode(iYear, iMonth, oDeptDS, iBillType, iDALPara)


        Catch ex As Exception

        Finally
            oStatusForm.Close()
            Cursor.Current = Cursors.Default
        End Try


        ' Only a positive result shows the success message.
        If iResult > 0 Then

            objMsg.PMsgIDFromXml(60577)
        Else

            objMsg.PMsgIDFromXml(60578)
        End If
    End Sub

    Function PAutoTransferAccBill(ByVal iDeptID As Integer, _
                                  ByVal sTransCode As String, _
                                  ByVal iInputID As Integer, _
                                  ByRef sRetBillCode As String, _
                                  ByVal sIncludeNoMarkBill As String) As Integer
        ' This preset negative value is returned if the call throws, so callers see a failure code
        ' without any message from this method.
        Dim iRet As Integer = -2552
        ' A local status form is used here instead of the shared oStatusForm.
        Dim oSta As New StatusForm
        Try
            Cursor.Current = Cursors.WaitCursor
            oSta.Show("正在生成凭证......", Nothing)
            ' The ByRef sRetBillCode parameter hides the sRetBillCode that PUpdateAccBill sets, so
            ' the service's bill code goes only to this caller. iDALPara is passed before
            ' sIncludeNoMarkBill.
            iRet = objTransAccBill.PAutoTransferAccBill(iDeptID, sTransCode, iInputID, sRetBillCode, iDALPara, sIncludeNoMarkBill)
        Catch ex As Exception
        Finally
            Cursor.Current = Cursors.Default
            oSta.Close()
        End Try
        Return iRet
    End Function
    Function PAutoAccBillByFixAsset(ByVal iDeptID As Integer, _
                                          ByVal iBuildType As Integer, _
                                          ByVal iBillClassID As Integer, _
                                          ByVal dBuildDate As DateTime, _
                                          ByVal iJID As Integer, _
                                          ByVal iInputID As Integer, _
                                          ByVal iYearMonth As Integer) As Integer
        Dim iRes As Integer
        ' sErrString collects either the service's error text or the exception text, and any
        ' non-empty value is shown once after the cursor and form are restored.
        Dim sErrString As String = String.Empty
        Dim oSta As New StatusForm
        Try
            Cursor.Current = Cursors.WaitCursor
            oSta.Show("正在生成凭证......", Nothing)
            ' The service takes iInputID before dBuildDate, which is not the order of this
            ' method's parameters.
            iRes = objTransAccBill.PAutoAccBillByFixAsset(iDeptID, iBuildType, iBillClassID, iInputID, dBuildDate, _
                                                                             iJID, iYearMonth, sErrString, iDALPara)

        Catch ex As Exception
            ' On an exception iRes keeps its default 0, which is returned together with the shown
            ' exception text.
            sErrString = ex.ToString
        Finally
            Cursor.Current = Cursors.Default
            oSta.Close()
        End Try
        If sErrString <> "" Then objMsg.PShowMsgFrom("提示", sErrString)
        Return iRes
    End Function
End Class
