' Upgrades a sample database and supplies helpers that add seed rows to its tables.
' PUpgradeSampleDatabase opens the shared objConnection with a connection string built from the
' given name, runs PAfterCreate4_8_20051011, writes the new version into TSystempara and closes
' the connection. Most helpers join one "If Not Exists ... INSERT" statement per element of
' parallel arrays into a single batch and run it with one PRunTransCmd call, so rows already
' present are skipped and a helper can run again. Values are joined into the SQL as they stand, so
' string arguments must already be SQL literals with their quotes. The bill-number and
' department-parameter helpers first read rows through PSelectDSWithTrans and run nothing when
' that read returns Nothing or no rows.
Imports System.Data.SqlClient

Imports System.Text.RegularExpressions
Imports System.Data.OleDb

Partial Public Class AccountSet

#Region "修改"
#Region "修改"
    ''' <summary>
    ''' Returns True only when opening, the upgrade step and the version update all finish without
    ''' an exception; any exception gives False, and the Finally block closes the connection in both
    ''' cases.
    ''' </summary>
    Public Function PUpgradeSampleDatabase(ByVal sNewVer As String, ByVal sDBName As String) As Boolean
        Try
            objConnection.ConnectionString = PBuildStringFromFile(sDBName)
            objConnection.Open()

            ' This step runs before the version update, so the version row is only changed when
            ' this step did not throw.
            PAfterCreate4_8_20051011()
            ' Single quotes in sNewVer are doubled, so a value such as 4'8 is sent as the literal
            ' '4''8'.
            PRunCreCmd(" Update TSystempara set JParaText = '" & Replace(sNewVer, "'", "''") & "' Where JID = 41010")

            Return True
        Catch ex As Exception

            Return False
        Finally
            objConnection.Close()
        End Try

    End Function
#End Region
#End Region

    ''' <summary>
    ''' Reads the arrays in parallel by index and inserts a row for a JReportID only when none
    ''' exists; values go into VALUES by position, so their order must match the table's column
    ''' order.
    ''' </summary>
    Private Sub PInsTPageSetupValue(ByVal iArr01 As Integer(), ByVal sArr02 As String(), ByVal iArr02 As Integer(), ByVal iArr03 As Integer(), ByVal iArr04 As Integer(), ByVal iArr05 As Integer(), ByVal iArr06 As Integer())
        Dim temstr As String = Nothing
        For i As Integer = 0 To iArr1.Length - 1
            temstr = temstr & "If Not Exists (SELECT * FROM TPageSetup WHERE JReportID = " & iArr01(i) & ") " _
                           & "INSERT INTO TPageSetup VALUES (" & iArr01(i) & "," & sArr02(i) & ", " & iArr02(i) & "," & iArr03(i) & "," & iArr04(i) & "," & iArr05(i) & "," & iArr06(i) & ")  "
        Next
        ' The whole batch is sent in one call; with empty arrays temstr is still Nothing at this
        ' point.
        PRunTransCmd(temstr)
    End Sub
    ''' <summary>
    ''' Seven values per row; the existence check uses only JFunctionID and JNameNumber, so a pair
    ''' already present is left unchanged even when its other values differ from the arguments.
    ''' </summary>
    Private Sub PInsTBodyColValue(ByVal iArr1 As Integer(), ByVal iArr2 As Integer(), ByVal sArr3 As String(), ByVal sArr4 As String(), ByVal sArr5 As String(), ByVal iArr6 As Integer(), ByVal iArr7 As Integer())
        Dim temstr As String = Nothing
        For i As Integer = 0 To iArr1.Length - 1
            temstr = temstr & "If Not Exists (SELECT * FROM TBodycol WHERE JFunctionID = " & iArr1(i) & " and JNameNumber = " & iArr2(i) & ") " _
                           & "INSERT INTO TBodycol VALUES (" & iArr1(i) & "," & iArr2(i) & ", " & sArr3(i) & "," & sArr4(i) & "," & sArr5(i) & "," & iArr6(i) & "," & iArr7(i) & ")  "
        Next
        PRunTransCmd(temstr)
    End Sub

    ''' <summary>
    ''' Same key and batching as the seven-value overload; the overloads differ only in how many
    ''' trailing integer columns they write, and the number of arrays passed picks the overload.
    ''' </summary>
    Private Sub PInsTBodyColValue(ByVal iArr1 As Integer(), ByVal iArr2 As Integer(), ByVal sArr3 As String(), ByVal sArr4 As String(), ByVal sArr5 As String(), ByVal iArr6 As Integer(), ByVal iArr7 As Integer(), ByVal iArr8 As Integer())
        Dim temstr As String = Nothing
        For i As Integer = 0 To iArr1.Length - 1
            temstr = temstr & "If Not Exists (SELECT * FROM TBodycol WHERE JFunctionID = " & iArr1(i) & " and JNameNumber = " & iArr2(i) & ") " _
                           & "INSERT INTO TBodycol VALUES (" & iArr1(i) & "," & iArr2(i) & ", " & sArr3(i) & "," & sArr4(i) & "," & sArr5(i) & "," & iArr6(i) & "," & iArr7(i) & "," & iArr8(i) & ")  "
        Next
        PRunTransCmd(temstr)
    End Sub

    ''' <summary>
    ''' Nine-value form of the same insert, with the same JFunctionID and JNameNumber key.
    ''' </summary>
    Private Sub PInsTBodyColValue(ByVal iArr1 As Integer(), ByVal iArr2 As Integer(), ByVal sArr3 As String(), ByVal sArr4 As String(), ByVal sArr5 As String(), ByVal iArr6 As Integer(), ByVal iArr7 As Integer(), ByVal iArr8 As Integer(), ByVal iArr9 As Integer())
        Dim temstr As String = Nothing
        For i As Integer = 0 To iArr1.Length - 1
            temstr = temstr & "If Not Exists (SELECT * FROM TBodycol WHERE JFunctionID = " & iArr1(i) & " and JNameNumber = " & iArr2(i) & ") " _
                           & "INSERT INTO TBodycol VALUES (" & iArr1(i) & "," & iArr2(i) & ", " & sArr3(i) & "," & sArr4(i) & "," & sArr5(i) & "," & iArr6(i) & "," & iArr7(i) & "," & iArr8(i) & "," & iArr9(i) & ")  "
        Next
        PRunTransCmd(temstr)
    End Sub

    ''' <summary>
    ''' iBillID is the JFunctionID of every row and iArr1 gives JNameNumber; VALUES places iArr2
    ''' after sArr2, not in parameter order. With iBillID 1101 and iArr1 {3}, the key checked is
    ''' (1101, 3).
    ''' </summary>
    Private Sub PInsTopBottomValue(ByVal iBillID As Integer, ByVal iArr1 As Integer(), ByVal iArr2 As Integer(), ByVal sArr1 As String(), ByVal sArr2 As String(), ByVal iArr3 As Integer(), ByVal iArr4 As Integer(), ByVal iArr5 As Integer())
        Dim temstr As String = Nothing
        For i As Integer = 0 To iArr1.Length - 1
            temstr = temstr & "If Not Exists (SELECT * FROM TopBottom WHERE JFunctionID = " & iBillID & " and JNameNumber = " & iArr1(i) & ") " _
                          & "INSERT INTO TopBottom VALUES (" & iBillID & "," & iArr1(i) & ", " & sArr1(i) & "," & sArr2(i) & "," & iArr2(i) & "," & iArr3(i) & "," & iArr4(i) & "," & iArr5(i) & ")  "
        Next
        PRunTransCmd(temstr)
    End Sub

    ''' <summary>
    ''' Same as the previous overload plus one trailing string literal from sArr3.
    ''' </summary>
    Private Sub PInsTopBottomValue(ByVal iBillID As Integer, ByVal iArr1 As Integer(), ByVal iArr2 As Integer(), ByVal sArr1 As String(), ByVal sArr2 As String(), ByVal iArr3 As Integer(), ByVal iArr4 As Integer(), ByVal iArr5 As Integer(), ByVal sArr3 As String())
        Dim temstr As String = Nothing
        For i As Integer = 0 To iArr1.Length - 1
            temstr = temstr & "If Not Exists (SELECT * FROM TopBottom WHERE JFunctionID = " & iBillID & " and JNameNumber = " & iArr1(i) & ") " _
                          & "INSERT INTO TopBottom VALUES (" & iBillID & "," & iArr1(i) & ", " & sArr1(i) & "," & sArr2(i) & "," & iArr2(i) & "," & iArr3(i) & "," & iArr4(i) & "," & iArr5(i) & "," & sArr3(i) & ")  "
        Next
        PRunTransCmd(temstr)
    End Sub


    ''' <summary>
    ''' All three columns form the key, so only a full duplicate triple is skipped; a triple
    ''' repeated in the arrays is inserted once, because the batch runs its statements in order and
    ''' the second check sees the first insert.
    ''' </summary>
    Private Sub PInsUserGroupFuncValue(ByVal iArr1 As Integer(), ByVal iArr2 As Integer(), ByVal iArr3 As Integer())
        Dim temstr As String = Nothing
        For i As Integer = 0 To iArr1.Length - 1
            temstr = temstr & "If Not Exists (SELECT * FROM TUserGroupFunc WHERE JUserGroupID = " & iArr1(i) & " and JFunctionID = " & iArr2(i) & " and JOperationID = " & iArr3(i) & ") " _
                              & "INSERT INTO TUserGroupFunc VALUES (" & iArr1(i) & "," & iArr2(i) & "," & iArr3(i) & ")  "
        Next
        PRunTransCmd(temstr)
    End Sub

    ''' <summary>
    ''' Same pattern as PInsUserGroupFuncValue, keyed on user, function and operation.
    ''' </summary>
    Private Sub PInsUserFuncValue(ByVal iArr1 As Integer(), ByVal iArr2 As Integer(), ByVal iArr3 As Integer())
        Dim temstr As String = Nothing
        For i As Integer = 0 To iArr1.Length - 1
            temstr = temstr & "If Not Exists (SELECT * FROM TUserFunc WHERE JUserID = " & iArr1(i) & " and JFunctionID = " & iArr2(i) & " and JOperationID = " & iArr3(i) & ") " _
                              & "INSERT INTO TUserFunc VALUES (" & iArr1(i) & "," & iArr2(i) & "," & iArr3(i) & ")  "
        Next
        PRunTransCmd(temstr)
    End Sub

    ''' <summary>
    ''' Adds, for each function ID in iArr, one row mapping each field name to its Excel header
    ''' caption, unless that pair already exists.
    ''' </summary>
    Private Sub PInsInComeExcelBillSetValue()
        Dim TemArr1, TemArr2 As String()
        ' TemArr1 and TemArr2 are matched by index, so both must keep the same length and order.
        TemArr1 = New String() {"JGoodsCode", "JGoodsName", "JModel", "JBarCode", "JUnit", "JGridQty", "JGridAmt", "JPointSalePrice", "JProductCode", "M_JBarCode", "M_JUnit", "M_JPointSalePrice", "M_JTransRate"}
        TemArr2 = New String() {"货品编码", "货品名称", "规格", "基本条码", "单位", "数量", "金额", "零售价", "序列号", "多计量单位条码", "辅助单位", "多计量零售价", "转换率"}
        Dim iArr As Integer() = {1101, 1102, 1103, 1104, 1106, 1201, 1202, 1203, 1204, 1205, 1206, 1301, 1302, 1303, 1407}

        Dim Sql As String = Nothing

        ' Fields are in the outer loop and function IDs in the inner loop; 13 fields times 15 IDs,
        ' less the 14 skipped M_JBarCode pairs, gives 181 statements.
        For j As Integer = 0 To TemArr1.Length - 1
            For i As Integer = 0 To iArr.Length - 1
                If iArr(i) = 1102 Then
                    Sql = Sql & "If Not Exists(Select * from TIncomeExcelBillSet where JFunctionID=" & iArr(i) & " and JFieldName ='" & TemArr1(j) & "') " _
                    & "Insert Into TIncomeExcelBillSet(JFunctionID,JFieldName,JExcelName) values (" & iArr(i) & ",'" & TemArr1(j) & "','" & TemArr2(j) & "')"
                Else
                    ' M_JBarCode is only added for 1102; Continue For moves the inner loop on to
                    ' the next function ID.
                    If TemArr1(j) = "M_JBarCode" Then
                        Continue For
                    Else
                        Sql = Sql & "If Not Exists(Select * from TIncomeExcelBillSet where JFunctionID=" & iArr(i) & " and JFieldName ='" & TemArr1(j) & "') " _
                         & "Insert Into TIncomeExcelBillSet(JFunctionID,JFieldName,JExcelName) values (" & iArr(i) & ",'" & TemArr1(j) & "','" & TemArr2(j) & "')"
                    End If
                End If
            Next
        Next

        PRunTransCmd(Sql)
    End Sub


    ''' <summary>
    ''' Unlike PInsTBodyColValue, the key is JFunctionID with JFieldName from sArr3, and sArr3 is
    ''' used inside the WHERE clause, so it must be a quoted literal.
    ''' </summary>
    Private Sub PInsBodyColValue(ByVal iArr1 As Integer(), ByVal iArr2 As Integer(), ByVal sArr3 As String(), ByVal sArr4 As String(), ByVal sArr5 As String(), ByVal iArr6 As Integer(), ByVal iArr7 As Integer(), ByVal iArr8 As Integer(), ByVal iArr9 As Integer())
        Dim temstr As String = Nothing
        For i As Integer = 0 To iArr1.Length - 1
            temstr = temstr & "If Not Exists (SELECT * FROM TBodyCol WHERE JFunctionID = " & iArr1(i) & " and JFieldName = " & sArr3(i) & ") " _
                           & "INSERT INTO TBodyCol VALUES (" & iArr1(i) & "," & iArr2(i) & "," & sArr3(i) & "," & sArr4(i) & "," & sArr5(i) & "," & iArr6(i) & "," & iArr7(i) & "," & iArr8(i) & "," & iArr9(i) & ")  "
        Next
        PRunTransCmd(temstr)
    End Sub

    ''' <summary>
    ''' Adds twelve monthly rows with a starting count of 0 for every department whose JDeptType is
    ''' above 0; three such departments give 36 statements.
    ''' </summary>
    Private Sub PInsTBillNumber(ByVal iBillID As Integer)
        Dim Sql As String = Nothing

        Dim iArr As Integer() = {1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12}

        Dim ds As DataSet
        ds = PSelectDSWithTrans("TDepartment", " Where JDeptType > 0")
        If Not ds Is Nothing Then
            If ds.Tables(0).Rows.Count > 0 Then
                For j As Integer = 0 To ds.Tables(0).Rows.Count - 1
                    For i As Integer = 0 To iArr.Length - 1
                        Sql = Sql & "If Not Exists (SELECT * FROM TBillNumber WHERE JDeptID = " & ds.Tables(0).Rows(j)("JID") & " and JBillInfoID = " & iBillID & " and JMonthNO = " & iArr(i) & ")" _
                                       & " INSERT INTO TBillNumber VALUES (" & ds.Tables(0).Rows(j)("JID") & "," & iBillID & ",0," & iArr(i) & ")  "
                    Next
                Next
                ' Runs only inside the row-count check, so no departments means no command is
                ' sent.
                PRunTransCmd(Sql)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Copies every TBillNumber row of bill 1101 under iBillID, keeping JDeptID, JMonthNO and JYear
    ''' and setting the count to 0; there is no existence check, so each call adds another copy.
    ''' </summary>
    Private Sub PInsTBillNumberForNextYear(ByVal iBillID As Integer)
        Dim sql As String = " INSERT INTO TBillNumber Select JDeptID," & iBillID & ",0,JMonthNO,JYear from TBillNumber Where JBillInfoID=1101"
        PRunTransCmd(sql)
    End Sub

    ''' <summary>
    ''' Same as PInsTBillNumber except the department filter comes from sCon; passing " Where
    ''' JDeptType &gt; 0" gives the same rows PInsTBillNumber would add.
    ''' </summary>
    Private Sub PInsTBillNumberByCon(ByVal iBillID As Integer, ByVal sCon As String)
        Dim Sql As String = Nothing
        Dim iArr As Integer() = {1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12}
        Dim ds As DataSet

        ds = PSelectDSWithTrans("TDepartment", sCon)
        If Not ds Is Nothing Then
            If ds.Tables(0).Rows.Count > 0 Then
                For j As Integer = 0 To ds.Tables(0).Rows.Count - 1
                    For i As Integer = 0 To iArr.Length - 1
                        Sql = Sql & "If Not Exists (SELECT * FROM TBillNumber WHERE JDeptID = " & ds.Tables(0).Rows(j)("JID") & " and JBillInfoID = " & iBillID & " and JMonthNO = " & iArr(i) & ")" _
                                       & " INSERT INTO TBillNumber VALUES (" & ds.Tables(0).Rows(j)("JID") & "," & iBillID & ",0," & iArr(i) & ")  "
                    Next
                Next
                PRunTransCmd(Sql)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Departments come from TDeptpara itself, grouped by JDeptID, so only departments that already
    ''' have some parameter row get the new parameter, with empty text and value 0.
    ''' </summary>
    Private Sub PInsTDeptParaValue(ByVal iParaID As Integer)
        Dim sqlCmd As String = Nothing
        Dim ds As DataSet
        ds = PSelectDSWithTrans("TDeptpara", "JDeptID", " Group By JDeptID")
        If Not ds Is Nothing Then
            If ds.Tables(0).Rows.Count > 0 Then
                For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                    sqlCmd = sqlCmd & "If Not Exists (SELECT * FROM TDeptpara WHERE JDeptID = " & ds.Tables(0).Rows(i)("JDeptID") & " and JParaID = " & iParaID & ")" _
                                   & " INSERT INTO TDeptpara VALUES (" & ds.Tables(0).Rows(i)("JDeptID") & "," & iParaID & ",'',0" & ")  "
                Next
                PRunTransCmd(sqlCmd)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same as the single-argument overload but stores JParaValue instead of 0.
    ''' </summary>
    Private Sub PInsTDeptParaValue(ByVal iParaID As Integer, ByVal JParaValue As Integer)
        Dim sqlCmd As String = Nothing
        Dim ds As DataSet
        ds = PSelectDSWithTrans("TDeptpara", "JDeptID", " Group By JDeptID")
        If Not ds Is Nothing Then
            If ds.Tables(0).Rows.Count > 0 Then
                For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                    sqlCmd = sqlCmd & "If Not Exists (SELECT * FROM TDeptpara WHERE JDeptID = " & ds.Tables(0).Rows(i)("JDeptID") & " and JParaID = " & iParaID & ")" _
                                   & " INSERT INTO TDeptpara VALUES (" & ds.Tables(0).Rows(i)("JDeptID") & "," & iParaID & ",''," & JParaValue & ")  "
                Next
                PRunTransCmd(sqlCmd)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns the SQL without running it: 19 bill IDs times 12 months gives 228 plain INSERT
    ''' statements for department 1 with count 0, with no existence checks, so the caller must run
    ''' it only where these rows are absent.
    ''' </summary>
    Private Function PSetTBillNumForSysDept() As String
        Dim iArr As Integer() = {1101, 1102, 1103, 1104, 1199, 1201, 1202, 1203, 1204, 1299, 1301, 1302, 1303, 1401, 1402, 1403, 1404, 1501, 1502}
        Dim sql As String = Nothing

        For j As Integer = 0 To iArr.Length - 1
            For i As Integer = 1 To 12
                sql = sql & " INSERT INTO TBillNumber VALUES (1," & iArr(j) & ",0," & i & ")"
            Next
        Next
        Return sql
    End Function



End Class
