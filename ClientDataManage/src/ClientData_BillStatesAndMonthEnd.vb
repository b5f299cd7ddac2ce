' Client-side wrappers that ask the user to confirm a bill action, pass it to a transaction object
' with the shared iDALPara parameter array, and report the returned code as a message. After a
' record is saved, a refresh step patches a cached list DataSet so it mirrors that record without
' reloading. The file also gathers operator messages and checks function permissions from the
' TUser and TUserFunc tables, clears member points, and runs POS daily clearing and month
' carry-over forward and back. The long-running calls share one pattern: set the wait cursor and a
' connecting status, make the call, then restore the cursor and ready status in Finally.
' Carry-over changes the current year and month in ClientPara and copies the combined value into
' iDALPara(5), so every later call in this file sees the new period.
Option Strict Off
Option Explicit On 

Imports System.Data.SqlClient
Imports System.Windows.Forms


Partial Public Class ClientData
    Inherits BasicClientData

    ''' <summary>
    ''' Asks for confirmation first; answering no leaves through Exit Function, so the function
    ''' returns the Boolean default False. A thrown exception shows its text and returns False,
    ''' while Finally still restores the cursor and status. Otherwise a zero or positive code from
    ''' objTransBill counts as success, and a negative code is itself used as the id of the message
    ''' to show.
    ''' </summary>
    Public Function PDeleteBill(ByVal sTablename As String, _
                                ByVal iDeleID As Integer) As Boolean
        Dim bCheckOK, bUnlock As Boolean
        Dim ierr As Integer
        bCheckOK = True
        If objMsg.PMsgAskIDFromXmlBybtn2(60472) = False Then
            bCheckOK = False
            Exit Function
        End If

        Try
            Cursor.Current = Cursors.WaitCursor
            ClientPara.sStatus = "正在连接到数据库......"
            ierr = objTransBill.PDeleteBill(sTablename, iDeleID, iDALPara)
        Catch exp As Exception
            bCheckOK = False
            objMsg.PMsgString(exp.Message)
            Return False
        Finally
            Cursor.Current = Cursors.Default
            ClientPara.sStatus = "就绪"
        End Try

        If ierr >= 0 Then
            objMsg.PMsgIDFromXml(60023)
        Else
            objMsg.PMsgIDFromXml(ierr)
            bCheckOK = False
        End If
        Return bCheckOK
    End Function

    ''' <summary>
    ''' Same confirm, call and report sequence as PDeleteBill, but it completes the bill through
    ''' objTransBill.PCompleteBill and uses its own prompt and success message ids; zero and
    ''' positive codes are success.
    ''' </summary>
    Public Function PCompleteBill(ByVal sTablename As String, _
                                  ByVal iDeleID As Integer) As Boolean
        Dim bCheckOK, bUnlock As Boolean
        Dim ierr As Integer
        bCheckOK = True
        If objMsg.PMsgAskIDFromXmlBybtn2(60244) = False Then
            bCheckOK = False
            Exit Function
        End If

        Try
            bUnlock = False
            Cursor.Current = Cursors.WaitCursor
            ClientPara.sStatus = "正在连接到数据库......"
            ierr = objTransBill.PCompleteBill(sTablename, iDeleID, iDALPara)
        Catch exp As Exception
            bUnlock = True
            objMsg.PMsgString(exp.Message)
            Return False
        Finally
            Cursor.Current = Cursors.Default
            ClientPara.sStatus = "就绪"
        End Try

        If ierr >= 0 Then
            objMsg.PMsgIDFromXml(60020)
        Else
            objMsg.PMsgIDFromXml(ierr)
            bCheckOK = False
        End If
        Return bCheckOK
    End Function

    ''' <summary>
    ''' Cancels the bill with the same pattern; the overload below shares the prompt and success
    ''' message but sends the work to a different transaction object.
    ''' </summary>
    Public Function PCancelBill(ByVal sTablename As String, _
                                ByVal iDeleID As Integer) As Boolean
        Dim bCheckOK, bUnlock As Boolean
        Dim ierr As Integer
        bCheckOK = True
        If objMsg.PMsgAskIDFromXmlBybtn2(60243) = False Then
            bCheckOK = False
            Exit Function
        End If

        Try
            bUnlock = False
            Cursor.Current = Cursors.WaitCursor
            ClientPara.sStatus = "正在连接到数据库......"
            ierr = objTransBill.PCancelBill(sTablename, iDeleID, iDALPara)
        Catch exp As Exception
            bUnlock = True
            objMsg.PMsgString(exp.Message)
            Return False
        Finally
            Cursor.Current = Cursors.Default
            ClientPara.sStatus = "就绪"
        End Try

        If ierr >= 0 Then
            objMsg.PMsgIDFromXml(60026)
        Else
            objMsg.PMsgIDFromXml(ierr)
            bCheckOK = False
        End If
        Return bCheckOK
    End Function

    ''' <summary>
    ''' Chosen by passing a Boolean third argument; the cancel goes to
    ''' objTransOnlyBill.PCancelOnlyBill rather than objTransBill, with identical confirmation and
    ''' result handling.
    ''' </summary>
    Public Function PCancelBill(ByVal sTablename As String, _
                                ByVal iDeleID As Integer, _
                                ByVal bOnlyBill As Boolean) As Boolean
        Dim bCheckOK, bUnlock As Boolean
        Dim ierr As Integer
        bCheckOK = True
        If objMsg.PMsgAskIDFromXmlBybtn2(60243) = False Then
            bCheckOK = False
            Exit Function
        End If

        Try
            bUnlock = False
            Cursor.Current = Cursors.WaitCursor
            ClientPara.sStatus = "正在连接到数据库......"
            ierr = objTransOnlyBill.PCancelOnlyBill(sTablename, iDeleID, iDALPara)
        Catch exp As Exception
            bUnlock = True
            objMsg.PMsgString(exp.Message)
            Return False
        Finally
            Cursor.Current = Cursors.Default
            ClientPara.sStatus = "就绪"
        End Try

        If ierr >= 0 Then
            objMsg.PMsgIDFromXml(60026)
        Else
            objMsg.PMsgIDFromXml(ierr)
            bCheckOK = False
        End If
        Return bCheckOK
    End Function


    ''' <summary>
    ''' Keeps the first table of the cached list DataSet in step with one record, identified by the
    ''' JID value in iVID. Code 35010 merges the record in, 35020 overwrites the matching list row,
    ''' 35030 removes it, and any other code does nothing. Exceptions are swallowed without a
    ''' message, so a failed refresh leaves the list as far as it got.
    ''' </summary>
    Public Sub PAfterUpdate(ByRef mylistDataSet As DataSet, _
                            ByVal myobjDataSet As DataSet, _
                            ByVal iOperID As Integer)
        Dim sTableName As String
        Dim mydocRow() As DataRow
        Dim bUnlock, bCheckOK As Boolean
        Try
            bCheckOK = True
            bUnlock = False
            Cursor.Current = Cursors.WaitCursor
            ClientPara.sStatus = "正在连接到数据库......"
            If iOperID = 35010 Then
                If myobjDataSet Is Nothing Then
                    sTableName = mylistDataSet.Tables(0).TableName
                    ' With no record supplied, it is read back by JID from the server table that
                    ' has the list table's name, and the result is decompressed.
                    myobjDataSet = PDecompressDataSet(objTransBasic.PSelectIntoDataset1(sTableName, " Where JID = " & iVID, iDALPara, True))
                Else
                    ' A supplied DataSet is changed in place: its first row receives the JID, so
                    ' the caller's object sees the new value too.
                    myobjDataSet.Tables(0).Rows(0).Item("JID") = iVID
                End If
                ' Merge pairs tables by name, so the record's table must carry the list table's
                ' name; the overload taking bTableNameSame renames a copy to cover other names.
                mylistDataSet.Merge(myobjDataSet)
            ElseIf iOperID = 35020 Then
                If myobjDataSet Is Nothing Then
                    sTableName = mylistDataSet.Tables(0).TableName
                    myobjDataSet = PDecompressDataSet(objTransBasic.PSelectIntoDataset1(sTableName, " Where JID = " & iVID, iDALPara, True))
                Else
                End If
                mydocRow = mylistDataSet.Tables(0).Select("JID = " & iVID)
                If mydocRow.Length < 1 Then
                Else
                    ' Assigning ItemArray copies values by column position, so the record's first
                    ' table needs the list's columns in the same order; if no list row has the
                    ' JID, nothing changes.
                    mydocRow(0).ItemArray = myobjDataSet.Tables(0).Rows(0).ItemArray
                End If
            ElseIf iOperID = 35030 Then
                mydocRow = mylistDataSet.Tables(0).Select("JID = " & iVID)
                If mydocRow.Length < 1 Then
                Else
                    ' Only the first row with that JID is affected, and Rows.Remove takes it out
                    ' of the table entirely instead of marking it deleted.
                    mylistDataSet.Tables(0).Rows.Remove(mydocRow(0))
                End If
            End If
        Catch exp As Exception
            bCheckOK = False
            bUnlock = True
        Finally
            Cursor.Current = Cursors.Default
            ClientPara.sStatus = "就绪"
        End Try
    End Sub

    ''' <summary>
    ''' Same three operations, but a fetched record is read through objQueryData with only the
    ''' columns in sFields, ordered by sOrderStn; for the positional ItemArray copy under 35020,
    ''' sFields must list the columns in the list table's order.
    ''' </summary>
    Public Sub PAfterUpdate(ByRef mylistDataSet As DataSet, _
                            ByVal myobjDataSet As DataSet, _
                            ByVal iOperID As Integer, _
                            ByVal sFields As String, _
                            ByVal sOrderStn As String)
        Dim sTableName As String
        Dim mydocRow() As DataRow
        Dim bUnlock, bCheckOK As Boolean
        Try
            bCheckOK = True
            bUnlock = False
            Cursor.Current = Cursors.WaitCursor
            ClientPara.sStatus = "正在连接到数据库......"
            If iOperID = 35010 Then
                If myobjDataSet Is Nothing Then
                    sTableName = mylistDataSet.Tables(0).TableName
                    myobjDataSet = PDecompressDataSet(objQueryData.PSelectByOrderFields(sTableName, sFields, " Where JID = " & iVID, sOrderStn, iDALPara, True))
                Else
                    myobjDataSet.Tables(0).Rows(0).Item("JID") = iVID
                End If
                mylistDataSet.Merge(myobjDataSet)
            ElseIf iOperID = 35020 Then
                If myobjDataSet Is Nothing Then
                    sTableName = mylistDataSet.Tables(0).TableName
                    myobjDataSet = PDecompressDataSet(objQueryData.PSelectByOrderFields(sTableName, sFields, " Where JID = " & iVID, sOrderStn, iDALPara, True))
                Else
                End If
                mydocRow = mylistDataSet.Tables(0).Select("JID = " & iVID)
                If mydocRow.Length < 1 Then
                Else
                    mydocRow(0).ItemArray = myobjDataSet.Tables(0).Rows(0).ItemArray
                End If
            ElseIf iOperID = 35030 Then
                mydocRow = mylistDataSet.Tables(0).Select("JID = " & iVID)
                If mydocRow.Length < 1 Then
                Else
                    mylistDataSet.Tables(0).Rows.Remove(mydocRow(0))
                End If
            End If
        Catch exp As Exception
            bCheckOK = False
            bUnlock = True
        Finally
            Cursor.Current = Cursors.Default
            ClientPara.sStatus = "就绪"
        End Try
    End Sub

    Public Sub PAfterUpdate(ByRef mylistDataSet As DataSet, _
                            ByVal myobjDataSet As DataSet, _
                            ByVal iOperID As Integer, _
                            ByVal sAddConStr As String)
        Dim sTableName As String
        Dim mydocRow() As DataRow
        Dim bUnlock, bCheckOK As Boolean
        Try
            bCheckOK = True
            bUnlock = False
            Cursor.Current = Cursors.WaitCursor
            ClientPara.sStatus = "正在连接到数据库......"
            If iOperID = 35010 Then
                If myobjDataSet Is Nothing Then
                    sTableName = mylistDataSet.Tables(0).TableName
                    ' sAddConStr is appended directly after the JID value in the filter, so it
                    ' must bring its own leading space and connector, such as " and JFlag = 1".
                    ' Finding the list row for 35020 and 35030 still uses JID alone.
                    myobjDataSet = PDecompressDataSet(objTransBasic.PSelectIntoDataset1(sTableName, " Where JID = " & iVID & sAddConStr, iDALPara, True))
                Else
                    myobjDataSet.Tables(0).Rows(0).Item("JID") = iVID
                End If
                mylistDataSet.Merge(myobjDataSet)
            ElseIf iOperID = 35020 Then
                If myobjDataSet Is Nothing Then
                    sTableName = mylistDataSet.Tables(0).TableName
                    myobjDataSet = PDecompressDataSet(objTransBasic.PSelectIntoDataset1(sTableName, " Where JID = " & iVID & sAddConStr, iDALPara, True))
                Else
                End If
                mydocRow = mylistDataSet.Tables(0).Select("JID = " & iVID)
                If mydocRow.Length < 1 Then
                Else
                    mydocRow(0).ItemArray = myobjDataSet.Tables(0).Rows(0).ItemArray
                End If
            ElseIf iOperID = 35030 Then
                mydocRow = mylistDataSet.Tables(0).Select("JID = " & iVID)
                If mydocRow.Length < 1 Then
                Else
                    mylistDataSet.Tables(0).Rows.Remove(mydocRow(0))
                End If
            End If
        Catch exp As Exception
            bCheckOK = False
            bUnlock = True
        Finally
            Cursor.Current = Cursors.Default
            ClientPara.sStatus = "就绪"
        End Try
    End Sub

    ''' <summary>
    ''' Variant for a record whose table name or columns differ from the list: a renamed copy is
    ''' merged with MissingSchemaAction.Ignore, so columns the list lacks are dropped.
    ''' </summary>
    Public Sub PAfterUpdate(ByRef mylistDataSet As DataSet, _
                            ByVal myobjDataSet As DataSet, _
                            ByVal iOperID As Integer, _
                            ByVal bTableNameSame As Boolean)
        Dim sTableName As String
        Dim mydocRow() As DataRow
        Dim myTmpSet As DataSet
        Dim myTmpSet1 As DataSet
        Dim myTmpSet2 As DataSet
        Dim bUnlock, bCheckOK As Boolean
        Try
            bCheckOK = True
            bUnlock = False
            Cursor.Current = Cursors.WaitCursor
            ClientPara.sStatus = "正在连接到数据库......"
            If iOperID = 35010 Then
                If myobjDataSet Is Nothing Then
                    sTableName = mylistDataSet.Tables(0).TableName
                    myobjDataSet = PDecompressDataSet(objTransBasic.PSelectIntoDataset1(sTableName, " Where JID = " & iVID, iDALPara, True))
                Else
                    myobjDataSet.Tables(0).Rows(0).Item("JID") = iVID
                End If
                ' Working on a copy leaves the caller's DataSet and its table name untouched while
                ' the copy takes the list's table name.
                myTmpSet = myobjDataSet.Copy
                myTmpSet.Tables(0).TableName = mylistDataSet.Tables(0).TableName
                mylistDataSet.Merge(myTmpSet, False, System.Data.MissingSchemaAction.Ignore)
            ElseIf iOperID = 35020 Then
                If myobjDataSet Is Nothing Then
                    sTableName = mylistDataSet.Tables(0).TableName
                    myobjDataSet = PDecompressDataSet(objTransBasic.PSelectIntoDataset1(sTableName, " Where JID = " & iVID, iDALPara, True))
                Else
                End If
                mydocRow = mylistDataSet.Tables(0).Select("JID = " & iVID)
                If mydocRow.Length < 1 Then
                Else
                    myTmpSet1 = myobjDataSet.Copy
                    ' Clone gives an empty set with the list's schema; merging the renamed copy
                    ' into it trims and reorders the record to the list's columns, so the
                    ' positional ItemArray copy below lines up.
                    myTmpSet2 = mylistDataSet.Clone
                    myTmpSet1.Tables(0).TableName = mylistDataSet.Tables(0).TableName
                    myTmpSet2.Merge(myTmpSet1, False, System.Data.MissingSchemaAction.Ignore)
                    ' If the merge yields no row, the list row is left as it was.
                    If myTmpSet2.Tables(0).Rows.Count > 0 Then
                        mydocRow(0).ItemArray = myTmpSet2.Tables(0).Rows(0).ItemArray
                    End If
                End If
            ElseIf iOperID = 35030 Then
                mydocRow = mylistDataSet.Tables(0).Select("JID = " & iVID)
                If mydocRow.Length < 1 Then
                Else
                    mylistDataSet.Tables(0).Rows.Remove(mydocRow(0))
                End If
            End If
        Catch exp As Exception
            bCheckOK = False
            bUnlock = True
        Finally
            Cursor.Current = Cursors.Default
            ClientPara.sStatus = "就绪"
        End Try
    End Sub

    '---------------------------------------------------------------------------------------------------------------
    '获取提示消息
    '功能：每次程序启动时，检查是绑定当前操作员的提示消息，如果有，则弹出在消息日志面板上
    '日期：2008-05-07
    Public Function PClientChkMsg(ByVal iUserID As Integer) As String
        Dim oDataset As DataSet
        Dim strMsg As String
        Dim sTmpString As String
        Dim myTUser As DataSet
        Dim myrecRow() As DataRow
        Dim iCount As Integer
        strMsg = ""
        Try
            ClientPara.sStatus = "正在连接到数据库......"
            ' A Nothing result or an empty first table leaves the returned string empty.
            oDataset = objTransData.PClientChkMsg(iDALPara, iUserID)
            If Not oDataset Is Nothing Then
                If oDataset.Tables(0).Rows.Count > 0 Then
                    ' The whole user table is loaded once, so each sender is found locally by
                    ' JSenderID instead of with a query per message.
                    myTUser = PSelect("TUser", "")
                    myrecRow = Nothing
                    For iCount = 0 To oDataset.Tables(0).Rows.Count - 1
                        myrecRow = myTUser.Tables(0).Select("JID = " & oDataset.Tables(0).Rows(iCount).Item("JSenderID"))
                        If myrecRow.Length > 0 Then
                            ' Known sender: user name and send date, then the text on a new line.
                            sTmpString = myrecRow(0).Item("JUserName") & " " & oDataset.Tables(0).Rows(iCount).Item("JSenderDate") & " " & vbNewLine & oDataset.Tables(0).Rows(iCount).Item("JText")
                        Else
                            ' Unknown sender: date and text only, padded with full-width spaces
                            ' instead of a name.
                            sTmpString = oDataset.Tables(0).Rows(iCount).Item("JSenderDate") & "　" & vbNewLine & "　　" & oDataset.Tables(0).Rows(iCount).Item("JText")
                        End If
                        ' Each entry is wrapped in line breaks; two messages give CRLF, entry one,
                        ' CRLF, CRLF, entry two, CRLF.
                        strMsg = strMsg & vbCrLf & sTmpString & vbCrLf
                    Next
                End If
            End If
        Catch exp As Exception
            ' Any failure discards the partial text, so the caller gets an empty string rather
            ' than a truncated list.
            strMsg = ""
        Finally
            ClientPara.sStatus = "就绪"
        End Try
        Return strMsg
    End Function


    '检查功能操作权限,true可用次功能，false不可用此功能
    '创建：2008-05-23
    Public Function PChkPower(ByVal iFuncID As Integer, ByVal iOperID As Integer) As Boolean
        Dim bCheck As Boolean
        Dim oDataset As DataSet
        Dim sCon As String
        bCheck = False
        ' The user comes from ClientPara.iUserID, not from a parameter, so this checks the
        ' logged-in operator; permission holds when at least one TUserFunc row matches the user,
        ' function and operation.
        sCon = " Where JUserID =" & ClientPara.iUserID _
                & " and JFunctionID =" & iFuncID _
                & " and JOperationID =" & iOperID
        oDataset = PSelect("TUserFunc", sCon)
        ' A Nothing result counts as no permission.
        If Not oDataset Is Nothing Then
            If oDataset.Tables(0).Rows.Count > 0 Then
                bCheck = True
            Else
                bCheck = False
            End If
        End If
        Return bCheck
    End Function

    '清空所有的会员积分作成 20080809
    Public Function PClearMemberIntegral(ByVal iDeptID As Integer) As Boolean
        ' Passes straight through to objTransData and returns its result unchanged.
        Return objTransData.PClearMemberIntegral(iDeptID, iDALPara)
    End Function
    '清空某些条件会员卡的积分不会累计到会员等级上 20080713
    Public Function PClearCardIntegral(ByVal sCondition() As String, _
                                       ByVal iDeptID As Integer, _
                                       ByVal iUserID As Integer) As Boolean
        Return objTransData.PClearCardIntegral(sCondition, iDeptID, iDALPara, iUserID)
    End Function

    ''' <summary>
    ''' Runs POS bill accounting through objTransPos after checking whether the previous month
    ''' already has POS bills. Unlike the bill functions, only a positive return code counts as
    ''' success here.
    ''' </summary>
    Public Function PPosDayClear() As Boolean
        Dim bCheckOK As Boolean
        Dim ierr As Integer
        Dim sCon As String
        Dim myTPosBillSet As DataSet
        Dim bCanUpdate As Boolean

        Try
            bCheckOK = False
            Cursor.Current = Cursors.WaitCursor
            ClientPara.sStatus = "正在连接到数据库......"

            ' Builds a year*100+month filter for the month before the current one: month 1 of year
            ' Y wraps to (Y-1)*100+12, and month 5 of year Y gives Y*100+4.
            Select Case ClientPara.iCurMonth
                Case 1
                    sCon = " Where (year(JBillDate)*100+ Month(JBillDate)) =" & (ClientPara.iCurYear - 1) * 100 + 12
                Case Else
                    sCon = " Where (year(JBillDate)*100+ Month(JBillDate)) = " & (ClientPara.iCurYear * 100 + ClientPara.iCurMonth - 1)
            End Select

            myTPosBillSet = PSelectByFields("TPosBill", " top 1 * ", sCon)

            If Not myTPosBillSet Is Nothing AndAlso myTPosBillSet.Tables(0).Rows.Count > 0 Then
                ' When previous-month bills exist the user is asked; a yes answer jumps to
                ' FunExit, skipping the accounting call and returning False, while Finally still
                ' restores the cursor and status.
                bCanUpdate = objMsg.PMsgAskForYesOrNo(60924)
                If bCanUpdate = True Then
                    GoTo FunExit
                End If
            End If

            ' If this call or any earlier step throws, ierr stays 0, so the check below takes the
            ' failure branch and returns False.
            ierr = objTransPos.PPOSBillAcc(iDALPara)
        Catch exp As Exception
            bCheckOK = True
        Finally
            Cursor.Current = Cursors.Default
            ClientPara.sStatus = "就绪"
        End Try
        If ierr > 0 Then
            bCheckOK = True
            objMsg.PMsgIDFromXml(60173)
        Else
            objMsg.PMsgIDFromXml(ierr)
            bCheckOK = False
        End If
FunExit:
        Return bCheckOK
    End Function

    ''' <summary>
    ''' Closes the current month and moves ClientPara on to the next one; declining the confirmation
    ''' returns False before any server call. iCostMethodID 0 and 1 select different carry-over
    ''' calls; with any other value no call is made, ierr stays 0 and the result is reported as
    ''' failure.
    ''' </summary>
    Public Function PCarryOverToNextMonth() As Boolean
        Dim bCheckOK As Boolean
        Dim ierr As Integer
        Dim sMsg As String = ""
        If objMsg.PMsgCarryToNextMonthByBtn2(60623, ClientPara.iCurYear, ClientPara.iCurMonth) = False Then
            Exit Function
        End If

        Try
            bCheckOK = False
            ' A new status window is created for each run and closed in Finally, so it goes away
            ' even when the call throws.
            oStatusForm = New SystemShare.StatusForm
            oStatusForm.Show("系统正在执行结转下月操作......")
            Cursor.Current = Cursors.WaitCursor
            ClientPara.sStatus = "正在连接到数据库......"
            If ClientPara.iCostMethodID = 0 Then
                ierr = objTransAcc.PCarryOverAcc(iDALPara, sMsg)
            ElseIf ClientPara.iCostMethodID = 1 Then    '先进先出
                ierr = objTransAcc.PCarryOverAccByFirstIn(iDALPara, sMsg)
            End If
        Catch exp As Exception
            bCheckOK = True
        Finally
            oStatusForm.Close()
            Cursor.Current = Cursors.Default
            ClientPara.sStatus = "就绪"
        End Try
        If ierr > 0 Then
            bCheckOK = True
            ' December wraps: month 12 of year Y becomes month 1 of Y+1, stored as (Y+1)*100+1;
            ' month 6 simply becomes Y*100+7.
            If ClientPara.iCurMonth = 12 Then
                ClientPara.iCurMonth = 1
                ClientPara.iCurYear = ClientPara.iCurYear + 1
                ClientPara.iCurrYearMonth = ClientPara.iCurYear * 100 + ClientPara.iCurMonth
            Else
                ClientPara.iCurMonth = ClientPara.iCurMonth + 1
                ClientPara.iCurYear = ClientPara.iCurYear
                ClientPara.iCurrYearMonth = ClientPara.iCurYear * 100 + ClientPara.iCurMonth
            End If
            ' iDALPara is passed to every data call in this file, so updating element 5 together
            ' with ClientPara makes later calls use the new year-month.
            iDALPara(5) = ClientPara.iCurrYearMonth
            objMsg.PMsgIDFromXml(60110)
        Else
            ' For these codes, compared by absolute value, the text returned in sMsg is shown with
            ' the message; any other code shows only its own message.
            Select Case Math.Abs(ierr)
                Case 25215, 25248, 25249, 25250, 25251, 25014
                    objMsg.PShowMsgFrom(objMsg.PReadMsgXml(ierr), sMsg)
                Case Else
                    objMsg.PMsgIDFromXml(ierr)
            End Select
            bCheckOK = False
        End If
        Return bCheckOK
    End Function

    ''' <summary>
    ''' Reverses the last carry-over and moves ClientPara back one month. A notice is shown before
    ''' the confirmation whatever the answer; declining then returns False.
    ''' </summary>
    Public Function PBackCarryOverToLastMonth() As Boolean
        Dim bCheckOK As Boolean
        Dim ierr As Integer
        Dim sMsg As String = ""

        objMsg.PMsgIDFromXml(25214)
        If objMsg.PMsgCarryToLastMonthByBtn2(60624, ClientPara.iCurYear, ClientPara.iCurMonth) = False Then
            Exit Function
        End If

        Try
            bCheckOK = False
            oStatusForm = New SystemShare.StatusForm
            oStatusForm.Show("系统正在执行反结转操作......")
            Cursor.Current = Cursors.WaitCursor
            ClientPara.sStatus = "正在连接到数据库......"
            If ClientPara.iCostMethodID = 0 Then
                ierr = objTransAcc.PBackCarryOverAcc(iDALPara, sMsg)
            ElseIf ClientPara.iCostMethodID = 1 Then
                ierr = objTransAcc.PBackCarryOverAccByFirstIn(iDALPara, sMsg)
            End If
        Catch exp As Exception
            bCheckOK = True
        Finally
            oStatusForm.Close()
            Cursor.Current = Cursors.Default
            ClientPara.sStatus = "就绪"
        End Try
        If ierr > 0 Then
            bCheckOK = True
            ' January steps back to December of the previous year: month 1 of year Y becomes
            ' (Y-1)*100+12, and other months just drop by one.
            If ClientPara.iCurMonth = 1 Then
                ClientPara.iCurMonth = 12
                ClientPara.iCurYear = ClientPara.iCurYear - 1
            Else
                ClientPara.iCurMonth = ClientPara.iCurMonth - 1
                ClientPara.iCurYear = ClientPara.iCurYear
            End If
            ClientPara.iCurrYearMonth = ClientPara.iCurYear * 100 + ClientPara.iCurMonth
            ' Refreshed together with ClientPara, as in the forward carry-over, so later calls see
            ' the earlier period.
            iDALPara(5) = ClientPara.iCurrYearMonth
            objMsg.PMsgIDFromXml(60112)
        Else
            bCheckOK = False
            ' Codes 25015 and 25016, compared by absolute value, also show the detail text
            ' returned in sMsg.
            Select Case Math.Abs(ierr)
                Case 25015, 25016
                    objMsg.PShowMsgFrom(objMsg.PReadMsgXml(ierr), sMsg)
                Case Else
                    objMsg.PMsgIDFromXml(ierr)
            End Select
        End If
        Return bCheckOK
    End Function
End Class
