Option Strict Off
Imports System.Data.SqlClient
Imports SystemShare

Partial Public Class TransData
    Inherits TransBasic
    Implements ITransData
    Private Sub PFindAdjPriceGoodsByExcel(ByVal sCon As String, ByRef oDS As DataSet)
        Dim oTable As DataSet = PSelectDSWithNOTrans("TGoods", " Where JNoUse =0  and (" & sCon & ") ")
        If oTable Is Nothing = False Then
            If oTable.Tables(0).Rows.Count > 0 Then
                Dim oGoodsRow As DataRow = oTable.Tables(0).Rows(0)
                Dim oThisRow As DataRow = oDS.Tables(0).Rows(0)
                For Each Oitem As DataColumn In oThisRow.Table.Columns
                    Select Case Oitem.ColumnName
                        Case "JNewPointSalePrice"
                            oThisRow(Oitem.ColumnName) = oGoodsRow("JPointSalePrice")
                        Case "JNewSale3Price"
                            oThisRow(Oitem.ColumnName) = oGoodsRow("JSale3Price")
                        Case "JNewSale4Price"
                            oThisRow(Oitem.ColumnName) = oGoodsRow("JSale4Price")
                        Case "JNewSale5Price"
                            oThisRow(Oitem.ColumnName) = oGoodsRow("JSale5Price")
                        Case "JNewSale6Price"
                            oThisRow(Oitem.ColumnName) = oGoodsRow("JSale6Price")
                        Case "JNewSale7Price"
                            oThisRow(Oitem.ColumnName) = oGoodsRow("JSale7Price")
                        Case "JNewWholesalePrice"
                            oThisRow(Oitem.ColumnName) = oGoodsRow("JWholesalePrice")
                        Case "JNewRefCostPrice"
                            oThisRow(Oitem.ColumnName) = oGoodsRow("JRefCostPrice")
                        Case "JGoodsID"
                            oThisRow(Oitem.ColumnName) = oGoodsRow("JID")
                        Case "JID"
                        Case Else
                            If oGoodsRow.Table.Columns.Contains(Oitem.ColumnName) = True Then
                                oThisRow(Oitem.ColumnName) = oGoodsRow(Oitem.ColumnName)
                            End If
                    End Select
                Next
                PSetDefaultByExcel(oThisRow, oGoodsRow)
            End If
        End If
    End Sub
    Public Function PBatchBulidSpellGoods(ByVal sVTName As String, ByVal sFields As String, ByVal sNameSpell As String, ByVal sVCondition As String, ByVal iDALPara() As Integer) As Boolean Implements SystemShare.ITransData.PBatchBulidSpellGoods
        Dim bResult As Boolean = False
        If PBuildString(iDALPara) < 0 Then Return False

        Dim myDs As DataSet
        Dim tDs As New DataSet
        Dim oMnemonicCode As New SystemShare.MnemonicCode
        Try
            sCmdText = "Select " & sFields & " from " & sVTName & sVCondition
            sVTableName = sVTName
            PSelect()
            objConnection.Open()
            myDs = MyDataSet

            tDs = PSelectDS("TMnemonicCode", "")

            oMnemonicCode.PSetMnemonicCodeByBatch(myDs.Tables(0), sNameSpell, tDs.Tables(0), "JPyCode")

            PUpDateTableByTrans(myDs, sVTName, sFields, sVCondition)
            bResult = True
        Catch Err As Exception
            bResult = False
        Finally
            objConnection.Close()
        End Try
        Return bResult
    End Function
    Private Sub PUpDateTableByTrans(ByVal myDs As DataSet, ByVal sVTName As String, ByVal sFields As String, ByVal sVCondition As String)
        Dim myTable As DataSet = New DataSet
        objDataAdapter.SelectCommand.CommandText = "SELECT " & sFields & " FROM " & sVTName & sVCondition
        Dim myCommandBuilder As New SqlCommandBuilder(objDataAdapter)
        objDataAdapter.SelectCommand.ExecuteNonQuery()
        objDataAdapter.Fill(myTable, sVTName)
        myTable.Clear()
        myTable.Merge(myDs, False, MissingSchemaAction.Ignore)
        objDataAdapter.Update(myTable, sVTName)
    End Sub
    Private Function PGetSeleConByExcel(ByVal oStrucDT As DataTable, ByVal oSourceDataRow As DataRow, ByVal sSeleStandard() As String) As String
        Dim sCon As String = ""
        For Each Oitem As DataColumn In oSourceDataRow.Table.Columns
            If oStrucDT.Columns.Contains(Oitem.ColumnName) Then
                If oSourceDataRow.Item(Oitem.ColumnName) Is System.DBNull.Value Then
                    If oStrucDT.Columns(Oitem.ColumnName).DataType Is GetType(System.Boolean) Then
                        oSourceDataRow.Item(Oitem.ColumnName) = 0
                    End If
                    If oStrucDT.Columns(Oitem.ColumnName).DataType Is GetType(System.String) Then
                        oSourceDataRow.Item(Oitem.ColumnName) = ""
                    End If
                    If oStrucDT.Columns(Oitem.ColumnName).DataType Is GetType(System.Int32) Then
                        oSourceDataRow.Item(Oitem.ColumnName) = 0
                    End If
                    If oStrucDT.Columns(Oitem.ColumnName).DataType Is GetType(System.Decimal) Then
                        oSourceDataRow.Item(Oitem.ColumnName) = 0
                    End If
                End If
            End If
        Next
        For i As Integer = 0 To sSeleStandard.Length - 1
            sCon = sCon & sSeleStandard(i) & " = '" & Replace(Trim(oSourceDataRow.Item(sSeleStandard(i))), "'", "''") & "' and "
        Next
        If Len(sCon) > 0 Then
            sCon = Mid(sCon, 1, Len(sCon) - 4)
        End If
        Return sCon
    End Function
    Private Sub PFindGoodsByExcel(ByVal sCon As String, ByRef oDS As DataSet)
        Dim oTable As DataSet = PSelectDSWithNOTrans("VGoodsForPos", " Where JNoUse =0 and JAuxClassID1=0 and JAuxClassID2=0 and (" & sCon & ") ")
        If oTable Is Nothing = False Then
            If oTable.Tables(0).Rows.Count > 0 Then
                Dim oGoodsRow As DataRow = oTable.Tables(0).Rows(0)
                Dim oThisRow As DataRow = oDS.Tables(0).Rows(0)

                oSystemLogic.PGoodsRowToRowByBarCode(oThisRow, oGoodsRow, 0)
                PSetDefaultByExcel(oThisRow, oGoodsRow)
                If oThisRow.Table.Columns.Contains("JPointSalePrice") And oGoodsRow.Table.Columns.Contains("JPointSalePrice") Then
                    oThisRow("JPointSalePrice") = oGoodsRow("JPointSalePrice")
                End If
            End If
        End If
    End Sub
    Private Sub PSetDefaultByExcel(ByRef oRow As DataRow, ByVal oGoodsRow As DataRow)
        If oRow.Table.Columns.Contains("JMultiUnitID") = True Then
            Dim oMultiDs As DataSet = PSelectDSWithNOTrans("TMultiUnit", " where JGoodsID= " & oGoodsRow("JID") & " and JDefaultUnit=1")
            If oMultiDs Is Nothing = False Then
                If oMultiDs.Tables.Count > 0 Then
                    If oMultiDs.Tables(0).Rows.Count > 0 Then
                        oRow("JUnit") = oMultiDs.Tables(0).Rows(0)("JUnit")
                        oRow("JMultiUnitID") = oMultiDs.Tables(0).Rows(0)("JID")
                        oRow("JTransRate") = oMultiDs.Tables(0).Rows(0)("JTransRate")
                        oRow("JMultiUnitText") = ""
                    Else
                        oRow("JTransRate") = 1
                    End If
                Else
                    oRow("JTransRate") = 1
                End If
            End If
        End If
    End Sub
    Public Function PInsertDataFromExcel(ByVal UpDataSet As DataSet, ByVal sAccArray() As String, ByVal iDALPara() As Integer) As Integer Implements SystemShare.ITransData.PInsertDataFromExcel
        Dim iReturnOfFunc As Integer
        Dim iReturnResult As Integer
        iReturnOfFunc = PBuildString(iDALPara)
        If iReturnOfFunc < 0 Then
            Return iReturnOfFunc
        End If
        objConnection.Open()
        objTrans = objConnection.BeginTransaction
        Try
            Dim sParentID As String
            Dim iColumns As Integer
            Dim oTable As DataSet
            Dim MDS As DataSet
            oTable = PSelectDS("TAccount", " Where JID =-1")
            For Each ODRow As DataRow In UpDataSet.Tables(0).Rows
                objRow = oSystemLogic.PInsertRows(oTable)
                oSystemLogic.PClearRows(objRow, 0)
                If UpDataSet.Tables(0).Columns.Contains("JAccCode") Then
                    If Microsoft.VisualBasic.IsDBNull(ODRow("JAccCode")) Then
                        ODRow("JAccCode") = ""
                    End If
                    objRow("JAccCode") = ODRow("JAccCode")
                End If
                If UpDataSet.Tables(0).Columns.Contains("JAccName") Then
                    If Microsoft.VisualBasic.IsDBNull(ODRow("JAccName")) Then
                        ODRow("JAccName") = ""
                    End If
                    objRow("JAccName") = ODRow("JAccName")
                End If
                If UpDataSet.Tables(0).Columns.Contains("JClassID") Then
                    If Microsoft.VisualBasic.IsDBNull(ODRow("JClassID")) Then
                        ODRow("JClassID") = 0
                    End If
                    objRow("JClassID") = ODRow("JClassID")
                End If
                If UpDataSet.Tables(0).Columns.Contains("JDCID") Then
                    If Microsoft.VisualBasic.IsDBNull(ODRow("JDCID")) Then
                        ODRow("JDCID") = 0
                    End If
                    objRow("JDCID") = ODRow("JDCID")
                End If

                If UpDataSet.Tables(0).Columns.Contains("JQtyUnitName") Then
                    If Microsoft.VisualBasic.IsDBNull(ODRow("JQtyUnitName")) Then
                        ODRow("JQtyUnitName") = ""
                    End If
                    objRow("JQtyUnitName") = ODRow("JQtyUnitName")
                End If
                If UpDataSet.Tables(0).Columns.Contains("JQtyMarkID") Then
                    If Microsoft.VisualBasic.IsDBNull(ODRow("JQtyMarkID")) Then
                        ODRow("JQtyMarkID") = 0
                    End If
                    objRow("JQtyMarkID") = ODRow("JQtyMarkID")
                End If
                objRow("JParentID") = -1
            Next
            iUpdateType = 5
            sCondition = ""
            iReturnResult = PUpdateByBuildCommand(oTable)
            oTable.Clear()

            oTable = PSelectDS("TAccount", " Where JParentID =-1")
            MDS = PSelectDS("TAccountAuxiliaty", " Where JID =-1")
            For Each ODRow As DataRow In oTable.Tables(0).Rows
                Dim Row() As DataRow = UpDataSet.Tables(0).Select("JAccCode ='" & ODRow("JAccCode") & "'")
                If Row.Length > 0 Then
                    If UpDataSet.Tables(0).Columns.Contains("JAuxiliatyID") Then
                        If CStr(Row(0)("JAuxiliatyID")).IndexOf("部门") >= 0 Then
                            objRow = oSystemLogic.PInsertRows(MDS)
                            oSystemLogic.PClearRows(objRow, 0)
                            objRow("JAccountID") = ODRow("JID")
                            objRow("JAuxiliatyID") = 1
                        End If
                        If CStr(Row(0)("JAuxiliatyID")).IndexOf("个人") >= 0 Then
                            objRow = oSystemLogic.PInsertRows(MDS)
                            oSystemLogic.PClearRows(objRow, 0)
                            objRow("JAccountID") = ODRow("JID")
                            objRow("JAuxiliatyID") = 2
                        End If
                        If CStr(Row(0)("JAuxiliatyID")).IndexOf("客户") >= 0 Then
                            objRow = oSystemLogic.PInsertRows(MDS)
                            oSystemLogic.PClearRows(objRow, 0)
                            objRow("JAccountID") = ODRow("JID")
                            objRow("JAuxiliatyID") = 3
                        End If
                        If CStr(Row(0)("JAuxiliatyID")).IndexOf("供应商") >= 0 Then
                            objRow = oSystemLogic.PInsertRows(MDS)
                            oSystemLogic.PClearRows(objRow, 0)
                            objRow("JAccountID") = ODRow("JID")
                            objRow("JAuxiliatyID") = 4
                        End If
                        If MDS.Tables(0).Rows.Count > 0 Then
                            iVID = ODRow("JID")
                            PUpdateByBuildCommand(MDS)
                            MDS.Clear()
                        End If
                    End If
                    Dim iLoop As Integer = PChkAccLength(ODRow("JAccCode"), sAccArray)
                    If iLoop = 1 Then
                        ODRow("JParentID") = 0
                    Else
                        iColumns = Len(ODRow("JAccCode")) - sAccArray(iLoop - 1)
                        sParentID = Left(ODRow("JAccCode"), iColumns)
                        Row = oTable.Tables(0).Select("JAccCode ='" & sParentID & "'")
                        If Row.Length > 0 Then
                            ODRow("JParentID") = Row(0)("JID")
                        End If
                    End If
                End If
            Next
            iUpdateType = 5
            sCondition = ""
            iReturnResult = PUpdateByBuildCommand(oTable)
            objTrans.Commit()
        Catch Err As Exception
            objTrans.Rollback()
            iDBID = -25005
            iReturnResult = iDBID
        Finally
            objConnection.Close()
        End Try
        Return iReturnResult
    End Function
    Private Function PChkAccLength(ByVal sAccCode As String, ByVal sAccArray() As String) As Integer
        Dim iCodeLength As Integer
        Dim iLoop As Integer
        Dim iCodeArrayLength As Integer
        iCodeLength = sAccCode.Length
        iCodeArrayLength = sAccArray.Length
        For iLoop = 0 To iCodeArrayLength - 1
            iCodeLength = iCodeLength - CInt(sAccArray(iLoop))
            If iCodeLength = 0 Then
                Return (iLoop + 1)
            ElseIf iCodeLength < 0 Then
                Return 0
            End If
        Next
        If iCodeLength > 0 Then
            Return 0
        End If
    End Function
    Public Sub PRunCmdAndUpdateDescAmt(ByVal sSqlCreStr As String, ByVal sTempTableName As String, ByVal iDALPara() As Integer) Implements SystemShare.ITransData.PRunCmdAndUpdateDescAmt
        PRunSelectCmdNoReturn(sSqlCreStr, iDALPara) '给临时表赋值
        Try
            objConnection.Open()
            Dim MDT As DataSet = PSelectWithConNoTrans("select * from " & sTempTableName)
            objTrans = objConnection.BeginTransaction
            PDeleteByCommand(sTempTableName, "")
            If MDT.Tables(0).Rows.Count > 0 Then
                PSetContractDescAmt(MDT, False, "JNoTaxAmt", "JCostAmt")
                sTempTableName = sTempTableName.Replace("T", "t")
                MDT.Tables(0).TableName = sTempTableName
                Dim MDS1 As DataSet = MDT.Clone
                For Each ODr As DataRow In MDT.Tables(0).Rows
                    Dim oRow As DataRow = MDS1.Tables(0).NewRow
                    oRow.ItemArray = ODr.ItemArray
                    MDS1.Tables(0).Rows.Add(oRow)
                Next
                PUpdateByBuildCommand(MDS1)
            End If
            objTrans.Commit()
        Catch ex As Exception
            PRollbackTrans()
            Throw
        Finally
            objConnection.Close()
        End Try

    End Sub
    Private Sub PUpMemberCardByReplace(ByVal iJID As Integer, ByVal iChkrID As Integer)
        Dim iNewID, iOldID, iStateID As Integer
        Dim strTableName As String = ""
        Dim strEndFillAmt As String = ""
        Dim strCode As String = ""
        Dim oDS As DataSet = PSelectDS("TMemberCardReplace", " Where JID =" & iJID)
        Dim oRow As DataRow = oDS.Tables(0).Rows(0)
        iNewID = oRow("JNewCardID")
        iOldID = oRow("JOldCardID")
        Select Case Convert.ToInt32(oRow("JCardType"))
            Case 1
                strTableName = "TSaveCard"
                strCode = "JSaveCardCode"
                strEndFillAmt = "VSaveCardFillAmt"
                iStateID = 1
            Case 2
                strTableName = "TMemberCard"
                strCode = "JEmpCode"
                strEndFillAmt = "VMembercardFillAmt"
                iStateID = 3
        End Select
        If iNewID > 0 And iOldID > 0 Then
            Dim oOldCard As DataSet = PSelectDS(strTableName, " Where JID =" & iOldID)
            Dim oNewCard As DataSet = PSelectDS(strTableName, " Where JID =" & iNewID)
            Dim strNewCode As String = oNewCard.Tables(0).Rows(0).Item(strCode)
            Dim vid As Integer = oNewCard.Tables(0).Rows(0).Item("JID")

            oNewCard.Tables(0).Rows(0).ItemArray = oOldCard.Tables(0).Rows(0).ItemArray
            oNewCard.Tables(0).Rows(0).Item("JStateID") = iStateID '有效状态
            oNewCard.Tables(0).Rows(0).Item("JOldCardID") = iOldID     '旧的会员id
            oNewCard.Tables(0).Rows(0).Item("JID") = vid        '新的会员id
            oNewCard.Tables(0).Rows(0).Item(strCode) = strNewCode '新的编号
            Dim oTemCard As DataSet = PSelectDS(strEndFillAmt, " Where JID =" & iOldID)
            If oTemCard Is Nothing = False Then
                If oTemCard.Tables(0).Rows.Count > 0 Then
                    If oRow("JCardType") = 1 Then
                        oNewCard.Tables(0).Rows(0).Item("JOpenAmt") = oTemCard.Tables(0).Rows(0).Item("JEndFillAmt")
                    ElseIf oRow("JCardType") = 2 Then
                        oNewCard.Tables(0).Rows(0).Item("JOpenFillAmt") = oTemCard.Tables(0).Rows(0).Item("JEndFillAmt")
                    End If
                End If
            End If
            PUpdateByBuildCommand(oNewCard)
            '旧的储值卡、会员卡作废
            oOldCard.Tables(0).Rows(0).Item("JStateID") = -4
            PUpdateByBuildCommand(oOldCard)
            oDS.Tables(0).Rows(0).Item("JChkrID") = iChkrID
            PUpdateByBuildCommand(oDS)
            PUseInform(oDS.Tables(0).Rows(0), 35040)
        End If
    End Sub
    Public Function PCheckMemberCardReplace(ByVal iJID As Integer, ByVal iChkrID As Integer, ByVal iDALPara() As Integer) As Integer Implements SystemShare.ITransData.PCheckMemberCardReplace
        Dim iReturnOfFunc As Integer
        Dim iReturnResult As Integer
        iReturnOfFunc = PBuildString(iDALPara)
        If iReturnOfFunc < 0 Then
            Return iReturnOfFunc
        End If
        objConnection.Open()
        objTrans = objConnection.BeginTransaction
        Try

            PUpMemberCardByReplace(iJID, iChkrID)

            iReturnResult = 60027
            objTrans.Commit()
        Catch Err As Exception
            objTrans.Rollback()
            iDBID = -25005
            iReturnResult = iDBID
        Finally
            objConnection.Close()

        End Try
        Return iReturnResult
    End Function
    Public Function PBackUpDataBaseByOnLine(ByVal iDALPara() As Integer, ByRef iTotalByte As Integer) As Byte() Implements SystemShare.ITransData.PBackUpDataBaseByOnLine
        Dim Buf() As Byte = Nothing
        If PBuildString(iDALPara) < 0 Then
            Return Nothing
        End If
        Dim sPath As String = System.Windows.Forms.Application.StartupPath & "\Temp"
        If System.IO.File.Exists(sPath) = False Then
            System.IO.Directory.CreateDirectory(sPath)
        End If
        Dim strDatabaseName As String = "MELVARIX" & iDALPara(0)
        Dim strBackName As String = strDatabaseName + "_" + Format(Now, "yyyyMMdd") + ".TS"
        sPath = sPath + "\" + strBackName
        Try
            '备份当前数据库 
            objConnection.Open()
            Dim sBkdbCmdText As String = "BACKUP DATABASE " & strDatabaseName & " TO DISK = '" & sPath & "' WITH INIT " + "DBCC SHRINKDATABASE (" + strDatabaseName + ", 0)"
            objDataAdapter.SelectCommand = New SqlClient.SqlCommand
            objDataAdapter.SelectCommand.Connection = objConnection
            objDataAdapter.SelectCommand.CommandText = sBkdbCmdText
            objDataAdapter.SelectCommand.CommandType = CommandType.Text
            objDataAdapter.SelectCommand.ExecuteNonQuery()
            '压缩备份文件
            oSystemLogic.PZipFileToTagetPathBySharpZip(sPath & ".zip", sPath)
            '创建文件流(指定读取文件名、读取文件模式、文件的访问权限)
            Dim fs As System.IO.FileStream = New System.IO.FileStream(sPath & ".zip", IO.FileMode.Open, IO.FileAccess.Read)
            '获取文件长度
            Dim iFileLength As Integer = fs.Length
            iTotalByte = iFileLength
            '创建二进制读取器
            Dim BinaryReader As New IO.BinaryReader(fs)
            'BinaryReader.ReadBytes()方法可以按照指定的大小把整个二进制文件读取为一个二进制数组
            Buf = BinaryReader.ReadBytes(iFileLength)
            BinaryReader.Close()
            fs.Close()
        Catch ex As Exception
            iDBID = -25011 '服务器错误
            Buf = Nothing
        Finally
            objConnection.Close()
            System.IO.File.Delete(sPath)                '删除备份文件
            System.IO.File.Delete(sPath & ".zip")       '删除压缩文件
        End Try
        Return Buf
    End Function
End Class
