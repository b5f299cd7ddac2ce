' Sets up the point-of-sale bill grid and the form state around it. Column captions, formats,
' widths, positions and lookup maps are applied, with widths then adjusted for screen resolution
' and trade version. The file also builds an empty auxiliary-attribute table, runs the login
' dialog, fills the header labels and checks the shift-duty state. bService switches the wording
' between service items and products in the grid captions, the status bar and the quantity label.
' PStartLoginForm sets iTradeVer on a successful login, and PChangeColWidth branches on that
' value.
Imports ClientDataManage.ClientPara
Imports ClientDataManage
Imports SystemShare
Imports UserManage

Partial Public Class frmPosInterfaceForm
    Inherits TortaNo.frmEventSupport

    ''' <summary>
    ''' Walks every column of the bound grid table. Each known column name gets a caption, format,
    ''' width and target position, and every other column is hidden. Cell (0,0) is the row-number
    ''' header.
    ''' </summary>
    Private Sub PSetFlexGridCol()
        FlgBill(0, 0) = "No."
        For Each oDataColumn As System.Data.DataColumn In oDSGrid.Tables(sVPosGridTableName).Columns
            ' Every column starts read-only. Only JHandleID, JSettlementID and JSaveCardID turn
            ' editing back on below, so these three are the only editable cells.
            FlgBill.Cols(oDataColumn.ColumnName).AllowEditing = False
            Select Case oDataColumn.ColumnName
                Case "JGoodsCode"
                    FlgBill.Cols(oDataColumn.ColumnName).TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
                    ' bService picks the service-item caption or the product caption. The same
                    ' switch appears for the name and quantity columns, and in PSetlblQty and the
                    ' status bar.
                    If bService Then
                        FlgBill.Cols(oDataColumn.ColumnName).Caption = "项目编号"
                    Else
                        FlgBill.Cols(oDataColumn.ColumnName).Caption = "产品编号"
                    End If
                    FlgBill.Cols(oDataColumn.ColumnName).Width = 90
                    ' Each Move shifts the columns between the source and target index. The final
                    ' layout therefore depends on the order in which the table's columns are
                    ' visited, not only on the target numbers.
                    FlgBill.Cols.Move(FlgBill.Cols(oDataColumn.ColumnName).Index, 1)
                Case "JGoodsName"
                    FlgBill.Cols(oDataColumn.ColumnName).TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
                    If bService Then
                        FlgBill.Cols(oDataColumn.ColumnName).Caption = "项目名称"
                    Else
                        FlgBill.Cols(oDataColumn.ColumnName).Caption = "产品名称"
                    End If
                    FlgBill.Cols(oDataColumn.ColumnName).Width = 120
                    FlgBill.Cols.Move(FlgBill.Cols(oDataColumn.ColumnName).Index, 2)
                Case "JGridQty"
                    FlgBill.Cols(oDataColumn.ColumnName).TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
                    ' Quantity display follows the shared sQtyFormat. PChangeColWidth reapplies
                    ' it, so both places must stay in step.
                    FlgBill.Cols(oDataColumn.ColumnName).Format = sQtyFormat
                    If bService Then
                        FlgBill.Cols(oDataColumn.ColumnName).Caption = "次数"
                    Else
                        FlgBill.Cols(oDataColumn.ColumnName).Caption = "数量"
                    End If
                    FlgBill.Cols(oDataColumn.ColumnName).Width = 60
                    FlgBill.Cols.Move(FlgBill.Cols(oDataColumn.ColumnName).Index, 3)
                Case "JPointSalePrice"
                    FlgBill.Cols(oDataColumn.ColumnName).TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
                    FlgBill.Cols(oDataColumn.ColumnName).Caption = "折前单价"
                    FlgBill.Cols(oDataColumn.ColumnName).Format = sPriceFormat
                    FlgBill.Cols(oDataColumn.ColumnName).Width = 80
                    FlgBill.Cols.Move(FlgBill.Cols(oDataColumn.ColumnName).Index, 4)
                Case "JGridPrice"
                    FlgBill.Cols(oDataColumn.ColumnName).TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
                    FlgBill.Cols(oDataColumn.ColumnName).Caption = "折后单价"
                    FlgBill.Cols(oDataColumn.ColumnName).Format = sPriceFormat
                    FlgBill.Cols(oDataColumn.ColumnName).Width = 80
                    FlgBill.Cols.Move(FlgBill.Cols(oDataColumn.ColumnName).Index, 5)
                Case "JDiscRate"
                    FlgBill.Cols(oDataColumn.ColumnName).TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
                    FlgBill.Cols(oDataColumn.ColumnName).Caption = "折扣率"
                    ' The discount rate uses a fixed two-decimal format, unlike the price and
                    ' amount columns, which use the configurable format strings.
                    FlgBill.Cols(oDataColumn.ColumnName).Format = "0.00"
                    FlgBill.Cols(oDataColumn.ColumnName).Width = 70
                    FlgBill.Cols.Move(FlgBill.Cols(oDataColumn.ColumnName).Index, 6)
                Case "JPreGridAmt"
                    FlgBill.Cols(oDataColumn.ColumnName).TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
                    FlgBill.Cols(oDataColumn.ColumnName).Caption = "折前金额"
                    FlgBill.Cols(oDataColumn.ColumnName).Format = sAmtFormat
                    FlgBill.Cols(oDataColumn.ColumnName).Width = 100
                    FlgBill.Cols.Move(FlgBill.Cols(oDataColumn.ColumnName).Index, 7)
                Case "JHandleID"
                    FlgBill.Cols(oDataColumn.ColumnName).TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
                    FlgBill.Cols(oDataColumn.ColumnName).Caption = "营业员"
                    FlgBill.Cols(oDataColumn.ColumnName).AllowEditing = True
                    FlgBill.Cols(oDataColumn.ColumnName).AllowSorting = False
                    FlgBill.Cols(oDataColumn.ColumnName).Width = 70
                    FlgBill.Cols(oDataColumn.ColumnName).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
                    ' Targets 9 to 11 follow JGridAmt at 8, which places the three editable
                    ' columns after the amount columns.
                    FlgBill.Cols.Move(FlgBill.Cols(oDataColumn.ColumnName).Index, 9)
                    Dim ioDictionary As New System.Collections.Hashtable
                    ' Works on a copy of TEmployee so the blank row added below never reaches the
                    ' shared employee table.
                    Dim otsEmployee As System.Data.DataTable = oPosDataDS.Tables("TEmployee").Copy
                    Dim oDataRowEmp As DataRow = otsEmployee.NewRow
                    objSystemLogic.PClearRows(oDataRowEmp)
                    ' The extra row maps JID 0 to an empty name, so a line with no salesperson
                    ' shows a blank cell instead of the raw 0. If TEmployee already holds a JID of
                    ' 0, Hashtable.Add throws on the duplicate key.
                    oDataRowEmp.Item("JID") = 0
                    oDataRowEmp.Item("JEmpName") = ""
                    otsEmployee.Rows.Add(oDataRowEmp)
                    otsEmployee.AcceptChanges()
                    ' An empty filter selects every row, sorted by name. Each JID becomes a key
                    ' and its name the displayed value.
                    Dim otsRow() As DataRow = otsEmployee.Select("", " JEmpName Asc")
                    For iIndex As Integer = 0 To otsRow.Length - 1
                        Dim odr As System.Data.DataRow = otsRow(iIndex)
                        ioDictionary.Add(odr("JID"), odr("JEmpName"))
                    Next
                    ' The DataMap makes the cell show the employee name while the underlying value
                    ' stays the numeric ID.
                    FlgBill.Cols(oDataColumn.ColumnName).DataMap = ioDictionary
                Case "JSettlementID"
                    FlgBill.Cols(oDataColumn.ColumnName).TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
                    FlgBill.Cols(oDataColumn.ColumnName).Caption = "支付方式"
                    FlgBill.Cols(oDataColumn.ColumnName).AllowEditing = True
                    FlgBill.Cols(oDataColumn.ColumnName).AllowSorting = False
                    FlgBill.Cols(oDataColumn.ColumnName).Width = 90
                    FlgBill.Cols.Move(FlgBill.Cols(oDataColumn.ColumnName).Index, 10)
                    FlgBill.Cols(oDataColumn.ColumnName).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
                    Dim ioDictionary10 As New System.Collections.Hashtable
                    Dim dstTempSettlement As DataSet = New DataSet
                    Dim dstSettlement As System.Data.DataTable = New DataTable
                    ' Clone copies only the schema. The filtered rows come in through the Merge
                    ' below, which matches dstSettlement by its table name inside
                    ' dstTempSettlement.
                    dstSettlement = oPosDataDS.Tables("TPosSettlement").Clone
                    dstTempSettlement.Tables.Add(dstSettlement)
                    ' Only payment methods with JMarkID below 2 become choices in the grid. Other
                    ' settlement rows never appear in the map.
                    dstTempSettlement.Merge(oPosDataDS.Tables("TPosSettlement").Select("JMarkID<2"))
                    Dim oDataRowSettlement1 As DataRow = dstSettlement.NewRow
                    objSystemLogic.PClearRows(oDataRowSettlement1)
                    ' As with employees, ID 0 maps to an empty caption so an unset payment method
                    ' shows blank. A real JID of 0 would make Add throw.
                    oDataRowSettlement1.Item("JID") = 0
                    oDataRowSettlement1.Item("JClassName") = ""
                    dstSettlement.Rows.Add(oDataRowSettlement1)
                    dstSettlement.AcceptChanges()
                    Dim otsSettlementRow() As DataRow = dstSettlement.Select("", " JClassName Asc")
                    For iIndex10 As Integer = 0 To otsSettlementRow.Length - 1
                        Dim dr As System.Data.DataRow = otsSettlementRow(iIndex10)
                        ioDictionary10.Add(dr("JID"), dr("JClassName"))
                    Next
                    ' The first row with JMarkID = 1 becomes the default payment method. If none
                    ' exists, iSettlementID keeps its previous value.
                    Dim drSettlement10() As DataRow = dstSettlement.Select("JMarkID=1")
                    If drSettlement10.Length > 0 Then
                        ' CType to Int16 throws OverflowException if the JID exceeds 32767.
                        iSettlementID = CType(drSettlement10(0).Item("JID"), Int16)
                    End If
                    FlgBill.Cols(oDataColumn.ColumnName).DataMap = ioDictionary10
                Case "JSaveCardID"
                    FlgBill.Cols(oDataColumn.ColumnName).TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
                    FlgBill.Cols(oDataColumn.ColumnName).Caption = "卡号"
                    FlgBill.Cols(oDataColumn.ColumnName).AllowSorting = False
                    FlgBill.Cols(oDataColumn.ColumnName).AllowEditing = True
                    FlgBill.Cols(oDataColumn.ColumnName).Width = 110
                    FlgBill.Cols(oDataColumn.ColumnName).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
                    ' The card-number column has no DataMap, so the entered text is stored as
                    ' typed.
                    FlgBill.Cols.Move(FlgBill.Cols(oDataColumn.ColumnName).Index, 11)
                Case "JGridAmt"
                    FlgBill.Cols(oDataColumn.ColumnName).TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
                    FlgBill.Cols(oDataColumn.ColumnName).Caption = "折后金额"
                    FlgBill.Cols(oDataColumn.ColumnName).Format = sAmtFormat
                    FlgBill.Cols(oDataColumn.ColumnName).Width = 100
                    FlgBill.Cols.Move(FlgBill.Cols(oDataColumn.ColumnName).Index, 8)
                Case Else
                    ' Any column without a case here is hidden. A new table column stays invisible
                    ' until it gets its own case.
                    FlgBill.Cols(oDataColumn.ColumnName).Visible = False
            End Select
        Next
        ' Status-bar panel stp5 shows iGridCount using the same service or product wording as the
        ' grid.
        PSetlblQty()
        If bService Then
            stbPos.Panels(stbPos.Panels.IndexOf(stp5)).Text = "次数:" & CStr(iGridCount)
        Else
            stbPos.Panels(stbPos.Panels.IndexOf(stp5)).Text = "数量:" & CStr(iGridCount)
        End If
    End Sub

    ''' <summary>
    ''' Resets the quantity caption to match bService and clears the item-name label.
    ''' </summary>
    Private Sub PSetlblQty()
        If bService Then
            lblQty.Text = "次数："
        Else
            lblQty.Text = "数量："
        End If
        lblName.Text = ""
    End Sub
    ''' <summary>
    ''' Replaces oAuxAttGridDS with a new DataSet holding one empty table, which drops any rows held
    ''' before. Each goods ID carries two attribute slots (ID, code, name) plus a quantity and an
    ''' order value.
    ''' </summary>
    Private Sub PBuildAuxAttSchema()
        Dim tsAuxAttTemp As New DataTable
        oAuxAttGridDS = New DataSet
        tsAuxAttTemp.Columns.Add("JGoodsID", Type.GetType("System.Int32"))
        tsAuxAttTemp.Columns.Add("JAuxAttID1", Type.GetType("System.Int32"))
        tsAuxAttTemp.Columns.Add("JClassCode1", Type.GetType("System.String"))
        tsAuxAttTemp.Columns.Add("JClassName1", Type.GetType("System.String"))
        tsAuxAttTemp.Columns.Add("JAuxAttID2", Type.GetType("System.Int32"))
        tsAuxAttTemp.Columns.Add("JClassCode2", Type.GetType("System.String"))
        tsAuxAttTemp.Columns.Add("JClassName2", Type.GetType("System.String"))
        tsAuxAttTemp.Columns.Add("JGridQty", Type.GetType("System.Decimal"))
        tsAuxAttTemp.Columns.Add("JAttOrderID", Type.GetType("System.Decimal"))
        oAuxAttGridDS.Tables.Add(tsAuxAttTemp)
    End Sub
    ''' <summary>
    ''' Widths are set only when the primary screen is exactly 640, 800 or 1024 pixels wide. For
    ''' example, at 1280 no width changes, and only the two formats at the end are applied.
    ''' </summary>
    Private Sub PChangeColWidth()
        Dim iResolution As Integer = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width
        Select Case iTradeVer
            ' Trade version 6 also sizes JAuxAttName1 and JAuxAttName2. The other branch leaves
            ' those columns untouched, so they must exist in the grid whenever iTradeVer is 6.
            Case Is = 6
                Select Case iResolution
                    Case Is = 800
                        FlgBill.Cols("JGoodsCode").Width = 90
                        FlgBill.Cols("JGoodsName").Width = 150
                        FlgBill.Cols("JUnit").Width = 50
                        FlgBill.Cols("JAuxAttName1").Width = 40
                        FlgBill.Cols("JAuxAttName2").Width = 40
                        FlgBill.Cols("JPointSalePrice").Width = 75
                        FlgBill.Cols("JGridPrice").Width = 75
                        FlgBill.Cols("JGridQty").Width = 60
                        FlgBill.Cols("JGridAmt").Width = 90
                        FlgBill.Cols("JDiscRate").Width = 50
                    Case Is = 1024
                        FlgBill.Cols("JGoodsCode").Width = 140
                        FlgBill.Cols("JGoodsName").Width = 200
                        FlgBill.Cols("JUnit").Width = 50
                        FlgBill.Cols("JAuxAttName1").Width = 60
                        FlgBill.Cols("JAuxAttName2").Width = 60
                        FlgBill.Cols("JPointSalePrice").Width = 85
                        FlgBill.Cols("JGridPrice").Width = 85
                        FlgBill.Cols("JGridQty").Width = 85
                        FlgBill.Cols("JGridAmt").Width = 110
                        FlgBill.Cols("JDiscRate").Width = 70
                    Case Is = 640
                        FlgBill.Cols("JGoodsCode").Width = 70
                        FlgBill.Cols("JGoodsName").Width = 100
                        FlgBill.Cols("JUnit").Width = 35
                        FlgBill.Cols("JAuxAttName1").Width = 35
                        FlgBill.Cols("JAuxAttName2").Width = 35
                        FlgBill.Cols("JPointSalePrice").Width = 60
                        FlgBill.Cols("JGridPrice").Width = 60
                        FlgBill.Cols("JGridQty").Width = 55
                        FlgBill.Cols("JGridAmt").Width = 70
                        FlgBill.Cols("JDiscRate").Width = 45

                End Select
            Case Else
                Select Case iResolution
                    Case Is = 800
                        FlgBill.Cols("JGoodsCode").Width = 110
                        FlgBill.Cols("JGoodsName").Width = 190
                        FlgBill.Cols("JUnit").Width = 50
                        FlgBill.Cols("JPointSalePrice").Width = 75
                        FlgBill.Cols("JGridPrice").Width = 75
                        FlgBill.Cols("JGridQty").Width = 60
                        FlgBill.Cols("JGridAmt").Width = 90
                        FlgBill.Cols("JDiscRate").Width = 60
                    Case Is = 1024
                        FlgBill.Cols("JGoodsCode").Width = 170
                        FlgBill.Cols("JGoodsName").Width = 230
                        FlgBill.Cols("JUnit").Width = 50
                        FlgBill.Cols("JPointSalePrice").Width = 90
                        FlgBill.Cols("JGridPrice").Width = 90
                        FlgBill.Cols("JGridQty").Width = 90
                        FlgBill.Cols("JGridAmt").Width = 110
                        FlgBill.Cols("JDiscRate").Width = 70
                        ' Int floors the division result. For example, iVerID 35 gives 3.5, Int
                        ' gives 3, and the code and name columns narrow to 130 and 190. iVerID 95
                        ' gives 9 with the same effect.
                        Select Case Int(SystemPara.iVerID / 10)
                                        Case 3, 9
                                            FlgBill.Cols("JGoodsCode").Width = 130
                                            FlgBill.Cols("JGoodsName").Width = 190
                                   End Select
                    Case Is = 640
                        FlgBill.Cols("JGoodsCode").Width = 90
                        FlgBill.Cols("JGoodsName").Width = 125
                        FlgBill.Cols("JUnit").Width = 40
                        FlgBill.Cols("JPointSalePrice").Width = 60
                        FlgBill.Cols("JGridPrice").Width = 60
                        FlgBill.Cols("JGridQty").Width = 55
                        FlgBill.Cols("JGridAmt").Width = 70
                        FlgBill.Cols("JDiscRate").Width = 50
                End Select
        End Select
        ' Price and quantity formats are reapplied whatever the resolution or version, so a
        ' width-only branch cannot leave them unset.
        FlgBill.Cols("JGridPrice").Format = sPriceFormat
        FlgBill.Cols("JGridQty").Format = sQtyFormat

    End Sub
    ''' <summary>
    ''' Returns True only when the login dialog reports a pass. Function 80008 first shows the
    ''' StartSoft window with a wait cursor while PPreShow runs. If PPreShow does not set bPass, the
    ''' method returns False without showing the dialog.
    ''' </summary>
    Private Function PStartLoginForm(ByVal ifuncID As Integer) As Boolean
        Dim bCheck As Boolean = True
        Dim osst As StartSoft = Nothing
        If ifuncID = 80008 Then
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            osst = New StartSoft
        End If
        oUserloginForm = New UserLoginForm
        oUserloginForm.iFunctionID = ifuncID
        oUserloginForm.PPreShow()
        If ifuncID = 80008 Then
            ' osst is created only for 80008, and the same condition guards this Close, so it is
            ' never Nothing here.
            osst.Close()
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            If oUserloginForm.bPass = False Then
                bCheck = False
                Return bCheck
            End If
        End If

        ' Clears any pass set by PPreShow, so only the result of the modal dialog decides success.
        oUserloginForm.bPass = False

        oUserloginForm.ShowDialog()
        If oUserloginForm.bPass Then
            ' On success, the client data objects are taken from UIUser. The caller's function ID
            ' and trade version are then recorded, for example iVerID 62 gives iTradeVer 6, which
            ' PChangeColWidth uses.
            objClientData = UIUser.objClientData
            objPosClientData = UIUser.objPosClientData
            Me.iFunctionID = ifuncID
            Me.iTradeVer = Int(SystemPara.iVerID / 10)
        Else
            bCheck = False
        End If
        Return bCheck
    End Function
    Private Sub PInitializeLblText()

        ' The machine combo is filled with the single current machine ID, then its text is set to
        ' that same value.
        cmbMachineID.Items.Add(ClientPara.iMachineID.ToString)
        bLoad = False
        cmbMachineID.Text = ClientPara.iMachineID
        lblUserIDText.Text = ClientPara.sUserName
        lblSequenceCodeText.Text = sSequenceCode
        ' Quantity and price labels use the same format strings as the grid columns.
        lblQtyText.Text = Format(dQty, sQtyFormat)
        lblPriceText.Text = Format(dPrice, sPriceFormat)
        ' Starts the form with grid type 3001 and a member discount rate of 1.
        iGridType = 3001
        dMemberDiscRate = 1

    End Sub
    ''' <summary>
    ''' Returns False only when shifts are enabled (iUseShift &gt; 0) and the duty state is 2 or 3.
    ''' State 2 shows message 60564, and state 3 reports sLastOnDutyCode. Any other state, or shifts
    ''' disabled, returns True.
    ''' </summary>
    Private Function PIsOnDuty() As Boolean
        If ClientPara.iUseShift > 0 Then
            If iIsOnDuty = 2 Then
                objmsg.PMsgIDFromXml(CStr(60564))
                Return False
            ElseIf iIsOnDuty = 3 Then
                objmsg.PMsgStopByOperaterID(sLastOnDutyCode)
                Return False
            End If
        End If
        Return True
    End Function


End Class
