''' <summary>
''' 出纳窗体的共同做法：本机构的出纳记录表，账户、结算方式、经手人以名称显示；可选银行账户 cmbBank，
''' PBalance 为某账户在出纳日记账（TUnitBankDaily）或银行对账单（TBankStatement）上的余额（含账户期初）。
''' </summary>
Public Class CasherForm
    Inherits AccGridForm

    Protected cmbBank As ComboBox

    Protected Overrides Sub PInit()
        sVSelectCondition = " where JDeptID = " & ClientPara.iDeptID & sVSelectCondition
        oNewValues("JDeptID") = ClientPara.iDeptID
    End Sub

    Protected Sub PAddBank()
        cmbBank = PAddCombo("银行账户", "TBank", " where JDeptID in (0," & ClientPara.iDeptID & ")", "JBankName")
        AddHandler cmbBank.SelectionChangeCommitted, Sub() PLoadData()
    End Sub

    Protected ReadOnly Property iBankID() As Integer
        Get
            If cmbBank Is Nothing OrElse cmbBank.SelectedValue Is Nothing Then Return 0
            Return cmbBank.SelectedValue
        End Get
    End Property

    Protected Overrides Sub PSetCols()
        PSetMap("JBankID", "TBank", " where JDeptID in (0," & ClientPara.iDeptID & ")", "JBankName")
        PSetMap("JSettlementID", "TSettlement", "", "JClassName")
        PSetMap("JHanderID", "TEmployee", "", "JEmpName")
        PHideCols("JMarkID", "JContrastID", "JloadType", "JInitID")
    End Sub

    Protected Function PBalance(ByVal sTable As String, ByVal sAddCon As String, Optional ByVal bOpen As Boolean = True) As Decimal
        Dim dAmt As Decimal
        Dim oDS As DataSet = objClientData.PSelect("TCasherSettleResult", " where JInitID = 1 and JBankID = " & iBankID)
        If bOpen AndAlso oDS IsNot Nothing AndAlso oDS.Tables(0).Rows.Count > 0 Then dAmt = oDS.Tables(0).Rows(0)(IIf(sTable = "TUnitBankDaily", "JCasherSettleAmt", "JBankSettleAmt"))
        oDS = objClientData.PSelect(sTable, " where JBankID = " & iBankID & sAddCon)
        If oDS Is Nothing Then Return dAmt
        For Each oRow As DataRow In oDS.Tables(0).Rows
            dAmt += Val(oRow("JDebitAmt").ToString) - Val(oRow("JCreditAmt").ToString)
        Next
        Return dAmt
    End Function

End Class

''' <summary>出纳日记账录入（11787，TUnitBankDaily）、银行对账单录入（11789，TBankStatement）。</summary>
Public Class CasherBrowse
    Inherits CasherForm

    Protected Overrides Sub PInit()
        Text = IIf(iFuncID = 11789, "银行对账单", "出纳日记账")
        sVTableName = IIf(iFuncID = 11789, "TBankStatement", "TUnitBankDaily")
        sVSelectCondition = " and JloadType = 0 order by JBillDate, JID"
        oNewValues("JBillDate") = Today
        oNewValues("JloadType") = 0
        oNewValues("JMarkID") = 0
        MyBase.PInit()
    End Sub

End Class

''' <summary>账户期初（11792）：各账户启用时的出纳日记账与银行对账单余额（TCasherSettleResult，JInitID = 1）。</summary>
Public Class BankSettleAmt
    Inherits CasherForm

    Protected Overrides Sub PInit()
        Text = "账户期初"
        sVTableName = "TCasherSettleResult"
        sVSelectCondition = " and JInitID = 1"
        oNewValues("JInitID") = 1
        oNewValues("JCasherSettleDaten") = Today
        oNewValues("JBankSettleDaten") = Today
        MyBase.PInit()
    End Sub

End Class

''' <summary>
''' 初始未达项录入（11786）：启用时企业已记银行未记（TUnitBankDaily）、银行已记企业未记（TBankStatement）的
''' 未达项，JloadType = 1。余额调节表（11791）：所选账户未勾对的日记账与对账单记录，以及双方调节后的余额。
''' </summary>
Public Class BankBalance
    Inherits CasherForm

    Private cmbSide As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
    Private lblBalance As New Label With {.AutoSize = True, .Padding = New Padding(0, 6, 0, 0)}

    Protected Overrides Sub PInit()
        Text = IIf(iFunctionID = 11791, "余额调节表", "初始未达项")
        cmbSide.Items.AddRange(New String() {"企业已记银行未记", "银行已记企业未记"})
        cmbSide.SelectedIndex = 0
        pnlPara.Controls.Add(cmbSide)
        AddHandler cmbSide.SelectionChangeCommitted, Sub() PLoadData()
        If iFunctionID = 11791 Then
            PAddBank()
            pnlPara.Controls.Add(lblBalance)
            sButtons = New String() {"PSeek", "PExcel", "PExit"}
            flgAcc.AllowEditing = False
        Else
            oNewValues("JloadType") = 1
            oNewValues("JMarkID") = 0
            oNewValues("JBillDate") = Today
        End If
        MyBase.PInit()
    End Sub

    Protected Overrides Sub PLoadData()
        sVTableName = IIf(cmbSide.SelectedIndex = 1, "TBankStatement", "TUnitBankDaily")
        sVSelectCondition = " where JDeptID = " & ClientPara.iDeptID & IIf(iFunctionID = 11791, " and JMarkID = 0 and JBankID = " & iBankID, " and JloadType = 1")
        MyBase.PLoadData()
        If iFunctionID <> 11791 Then Exit Sub
        Dim dCasher As Decimal = PBalance("TUnitBankDaily", "")
        Dim dBank As Decimal = PBalance("TBankStatement", "")
        Dim dCasherAdj As Decimal = dCasher + PBalance("TBankStatement", " and JMarkID = 0", False)
        Dim dBankAdj As Decimal = dBank + PBalance("TUnitBankDaily", " and JMarkID = 0", False)
        lblBalance.Text = "日记账余额 " & dCasher & "  调节后 " & dCasherAdj & "    对账单余额 " & dBank & "  调节后 " & dBankAdj
    End Sub

End Class

''' <summary>
''' 对账（11790）：所选账户未勾对的出纳日记账记录，“对账”与银行对账单中结算号、借贷金额相同的未勾对记录勾对
''' （双方 JMarkID = 1，日记账的 JContrastID 记对账单记录）。
''' </summary>
Public Class CasherSettleResult
    Inherits CasherForm

    Protected Overrides Sub PInit()
        Text = "对账"
        sButtons = New String() {"PAutoGen", "PSeek", "PExcel", "PExit"}
        tbbPAutoGen.Text = "对账"
        flgAcc.AllowEditing = False
        PAddBank()
        MyBase.PInit()
    End Sub

    Protected Overrides Sub PLoadData()
        sVTableName = "TUnitBankDaily"
        sVSelectCondition = " where JDeptID = " & ClientPara.iDeptID & " and JMarkID = 0 and JBankID = " & iBankID
        MyBase.PLoadData()
    End Sub

    Protected Overrides Sub PRun(ByVal sTag As String)
        Dim oBankDS As DataSet = objClientData.PSelect("TBankStatement", " where JMarkID = 0 and JBankID = " & iBankID)
        If objDataSet Is Nothing OrElse oBankDS Is Nothing Then Exit Sub
        For Each oRow As DataRow In objDataSet.Tables(0).Rows
            For Each oBank As DataRow In oBankDS.Tables(0).Rows
                If oBank("JMarkID") = 0 AndAlso Val(oBank("JDebitAmt").ToString) = Val(oRow("JDebitAmt").ToString) AndAlso Val(oBank("JCreditAmt").ToString) = Val(oRow("JCreditAmt").ToString) _
                   AndAlso oBank("JSheetNumber").ToString = oRow("JSheetNumber").ToString Then
                    oBank("JMarkID") = 1
                    oRow("JMarkID") = 1
                    oRow("JContrastID") = oBank("JID")
                    Exit For
                End If
            Next
        Next
        If oBankDS.GetChanges Is Nothing Then
            objMsg.PMsgIDFromXml(60332)
        ElseIf PUpdateAll(objDataSet) AndAlso PUpdateAll(oBankDS) Then
            objMsg.PMsgIDFromXml(60027)
            PLoadData()
        End If
    End Sub

End Class

''' <summary>出纳结账（11794）：“结账”把本机构各账户当日的日记账余额与对账单余额记入 TCasherSettleResult（JInitID = 0）。</summary>
Public Class CasherAcc
    Inherits CasherForm

    Protected Overrides Sub PInit()
        Text = "出纳结账"
        sButtons = New String() {"PAutoGen", "PSeek", "PExcel", "PExit"}
        tbbPAutoGen.Text = "结账"
        flgAcc.AllowEditing = False
        sVTableName = "TCasherSettleResult"
        sVSelectCondition = " and JInitID = 0 order by JCasherSettleDaten"
        PAddBank()
        MyBase.PInit()
    End Sub

    Protected Overrides Sub PRun(ByVal sTag As String)
        If objDataSet Is Nothing OrElse iBankID = 0 Then Exit Sub
        Dim oRow As DataRow = objDataSet.Tables(0).NewRow
        objSystemLogic.PClearRows(oRow, 0)
        oRow("JDeptID") = ClientPara.iDeptID
        oRow("JBankID") = iBankID
        oRow("JInitID") = 0
        oRow("JCasherSettleDaten") = Today
        oRow("JCasherSettleAmt") = PBalance("TUnitBankDaily", "")
        oRow("JBankSettleDaten") = Today
        oRow("JBankSettleAmt") = PBalance("TBankStatement", "")
        objDataSet.Tables(0).Rows.Add(oRow)
        If PSave() Then PLoadData()
    End Sub

End Class

''' <summary>支票登记簿（20047）：TCheckBill。</summary>
Public Class TCheckBillFrom
    Inherits CasherForm

    Protected Overrides Sub PInit()
        Text = "支票登记簿"
        sVTableName = "TCheckBill"
        oNewValues("JBillDate") = Today
        oNewValues("JInputID") = ClientPara.iUserID
        MyBase.PInit()
    End Sub

    Protected Overrides Sub PSetCols()
        MyBase.PSetCols()
        PSetMap("JHandleID", "TEmployee", "", "JEmpName")
        PSetMap("JHandleID2", "TEmployee", "", "JEmpName")
        PSetTextMap("JStateID", "-1=已作废", "0=未使用", "1=已领用", "2=已支付")
        PSetTextMap("JCheckOut", "0=未核销", "1=已核销")
    End Sub

End Class
