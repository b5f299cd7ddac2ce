' Collects payment for one settlement from stored-value cards, member cards and cash, and writes
' each payment as a row in the caller's collect table. The caller fills the public fields and
' shows the form; Load negates the amount due and binds a filtered view whose last row is the
' current entry row. A card is taken in three steps: looking up its number (typed or read from a
' reader), checking the password, then leaving the amount box, which checks the amount, records it
' and lowers the amount still due. The caller reads bOk, dCollCardAmt and the edited dataset after
' the form closes.
#Region "Imports"
Imports ClientDataManage
Imports UserManage
Imports SystemShare
Imports SystemShare.frmClassDefine
Imports BasicEdit
Imports QueryClient
Imports C1.Win.C1FlexGrid
Imports ClientShare
#End Region

Public Class frmSaveCardCollect
    Inherits TortaNo.frmEventSupport

#Region " Windows 窗体设计器生成的代码 "

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Owned by the caller and edited in place: rows are added, changed or deleted here and never
    ''' copied, so the caller sees every change.
    ''' </summary>
    Public oRecPosCollectDS As DataSet
    Public iSettlementID As Integer
    ''' <summary>
    ''' Picks the card source: 5 looks up a member card by employee code and its fill balance, 1
    ''' looks up a stored-value card, and any other value finds no card.
    ''' </summary>
    Public iMarkSaveID As Integer
    ''' <summary>
    ''' Amount still due. Load flips its sign, so a caller passing -100 gets 100 here, and every
    ''' accepted payment then subtracts from it.
    ''' </summary>
    Public dRecAmt As Decimal
    ''' <summary>
    ''' Running total of all card and cash amounts taken while the form was open.
    ''' </summary>
    Public dCollCardAmt As Decimal = 0
    Public dRecCash As Decimal
    ''' <summary>
    ''' Set to True by the submit button or by a type 2 card payment; Escape closes the form and
    ''' leaves it False.
    ''' </summary>
    Public bOk As Boolean = False
    Public iCardID As Integer = 0

    ''' <summary>
    ''' Card row found by the last lookup, or Nothing when no card is loaded; the password and
    ''' amount handlers read its balance and ID.
    ''' </summary>
    Private oRow As DataRow
    Private sAmtFocus As String

    Private oPosCollectDV As DataView
    ''' <summary>
    ''' Row that the next payment is written into; it is always taken as the last row of the view.
    ''' </summary>
    Private oCurViewRow As DataRow

    Private Sub frmSaveCardCollect_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        bIcCard = False
        PSetCtrlEnable()
        ' Negating here means that Load must run exactly once for each value the caller sets.
        dRecAmt = -dRecAmt
        txtAmt.Text = CStr(dRecAmt)
        PBindCollectGrid()
    End Sub

    Private Sub PBindCollectGrid()
        ' The view shows only this settlement's rows, so rows that other code moves to a different
        ' settlement ID drop out of it at once.
        oPosCollectDV = New DataView(oRecPosCollectDS.Tables(0), "JSettlementID=" & iSettlementID, Nothing, _
                           DataViewRowState.CurrentRows)
        ' Needs at least one row for this settlement, because an empty view makes the index -1.
        oCurViewRow = oPosCollectDV(oPosCollectDV.Count - 1).Row
        flgCollectGrid.DataSource = oPosCollectDV
        PSetFlexGridCol()
    End Sub

    Private Sub PSetFlexGridCol()
        '设置对应列头显示文字
        Dim oColumn As DataColumn
        ' Only the card number and amount columns stay visible, and every other column is hidden.
        For Each oColumn In oRecPosCollectDS.Tables(0).Columns
            Select Case oColumn.ColumnName
                Case "JCreditCardNO"
                    flgCollectGrid.Cols(oColumn.ColumnName).Caption = "卡号"
                    flgCollectGrid.Cols(oColumn.ColumnName).Width = 150
                    flgCollectGrid.Cols(oColumn.ColumnName).TextAlignFixed = TextAlignEnum.CenterCenter
                Case "JCollectAmt"
                    flgCollectGrid.Cols(oColumn.ColumnName).Caption = "金额"
                    flgCollectGrid.Cols(oColumn.ColumnName).Width = 100
                    flgCollectGrid.Cols(oColumn.ColumnName).TextAlignFixed = TextAlignEnum.CenterCenter
                    flgCollectGrid.Cols(oColumn.ColumnName).Format = sAmtFormat
                Case Else
                    flgCollectGrid.Cols(oColumn.ColumnName).Visible = False
            End Select
        Next
    End Sub

    Private Sub PGetCardByCode()
        ' A blank box skips the lookup, so the previous card stays loaded.
        If Trim(txtJCardNOTxt.Text).Length = 0 Then Exit Sub

        Dim oRow As DataRow = Nothing
        Dim oViewCardInfoDS As DataSet
        If iMarkSaveID = 5 Then
            ' Quotes in the typed code are doubled before being put into the SQL. The end date is
            ' turned into a year*10000+month*100+day integer, so comparing it with today's integer
            ' works like comparing calendar days.
            oViewCardInfoDS = objPosClientData.PSelectByFields1("TMemberCard", " *,JEndFillAmt=0.0,JDefaultFillDisc ", _
                    "  left outer join TMemberCardClass c on TMemberCard.JCardClassID = c.JID where JEmpCode ='" & Replace(Trim(txtJCardNOTxt.Text), "'", "''") & _
                    "' and JStateID =3 and JFillID >0 and year(JEndDate)*10000+month(JEndDate)*100+day(JEndDate) >=" & _
                    (Now.Year * 10000 + Now.Month * 100 + Now.Day).ToString)

            If oViewCardInfoDS IsNot Nothing AndAlso oViewCardInfoDS.Tables.Count > 0 AndAlso oViewCardInfoDS.Tables(0).Rows.Count > 0 Then
                oRow = oViewCardInfoDS.Tables(0).Rows(0)

                ' The procedure takes the card ID in parentheses and the current year and month as
                ' one yyyymm number; its JEndFillAmt replaces the value the lookup query gave the
                ' row.
                Dim oEndFillAmtDS As DataSet = frmEventSupport.objPosClientData.PRunSelectCmd("exec CMemberconsume @MachineCode='" & ClientDataManage.BasicClientData.iDALPara(2) & "'," & _
                            "@BeginYM='" & Now.Year * 100 + Now.Month & "'," & _
                            "@EndYM='" & Now.Year * 100 + Now.Month & "'" & _
                            ",@CardID='(" & oRow("JID") & ")'")
                If Not (oEndFillAmtDS Is Nothing) AndAlso oEndFillAmtDS.Tables(0).Rows.Count > 0 Then
                    oRow("JEndFillAmt") = oEndFillAmtDS.Tables(0).Rows(0)("JEndFillAmt")
                End If

                Dim oRecDS As DataSet  '收款粜
                ' This local shadows the dRecAmt field, so the amount due is not touched here.
                Dim dRecAmt As Decimal = 0
                ' Sums what this card has already paid in the settlement marked 5. Subtracting it
                ' leaves the balance that can still be spent, e.g. 200 fill minus 50 already
                ' collected gives 150.
                oRecDS = frmEventSupport.objPosClientData.PSelectIntoDS("TPosCollectGrid", "IIF(isnull(sum(JCollectAmt)),0,sum(JCollectAmt)) as JLocalAmt", _
                                " where JSettlementID=" & ClientPara.oPosDataDS.Tables("TPosSettlement").Select("JMarkID =5")(0)("JID") & _
                                " and JSaveCardID=" & oRow("JID"))
                If Not oRecDS Is Nothing Then
                    dRecAmt = oRecDS.Tables(0).Rows(0).Item("JLocalAmt")
                End If
                oRow("JEndFillAmt") = oRow("JEndFillAmt") - dRecAmt
            End If
        ElseIf iMarkSaveID = 1 Then
            oRow = objPosClientData.PSelectSaveCard(ClientPara.oPosDataDS.Tables("VSaveCard"), Trim(txtJCardNOTxt.Text), bIcCard, 1)
        End If
        ' Reached when no card matched, and also for any iMarkSaveID other than 5 or 1.
        If oRow Is Nothing Then
            objmsg.PMsgIDFromXml(60329)
            txtJCardNOTxt.Text = ""
            PSetCtrlEnable()
            txtJCardNOTxt.Focus()
            bIcCard = False
        Else
            Me.oRow = oRow
            If iMarkSaveID <> 5 Then
                If oRow.Item("JCardType") = 2 Then
                    ' For type 2 cards the balance stored on the chip, read by the card-reader
                    ' button, replaces the balance in the database row.
                    oRow.Item("JEndAmt") = dIcCardBalanceAmt    '售卡充值,储值卡消费,客户积分兑奖，退卡或其他 
                End If
            End If
            ' The amount box stays locked until the password check succeeds.
            txtPw.Enabled = True
            txtAmt.Enabled = False
        End If
    End Sub

    Private Sub PSetCtrlEnable()
        txtAmt.Enabled = False
        lblNameTxt.Text = ""
        lblBalanceTxt.Text = ""
        oRow = Nothing
    End Sub

    Private Sub txtPw_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPw.Leave
        If txtJCardNOTxt.Text = "" Then
            txtCash.Focus()
            Exit Sub
        End If

        If Not oRow Is Nothing Then
            ' The typed password goes through PGetPw before it is compared with the stored
            ' JPassword.
            If (objClientData.PGetPw(Trim(txtPw.Text)) = oRow("JPassword")) Then
                If iMarkSaveID = 5 Then
                    lblNameTxt.Text = oRow.Item("JEmpName")
                    lblBalanceTxt.Text = Format(oRow.Item("JEndFillAmt"), sAmtFormat)
                Else
                    lblNameTxt.Text = oRow.Item("JSaveCardName")
                    lblBalanceTxt.Text = Format(oRow.Item("JEndAmt"), sAmtFormat)
                End If

                txtAmt.BackColor = Color.White
                txtAmt.Enabled = True
                txtAmt.Focus()
            Else
                txtAmt.Enabled = False
                txtAmt.BackColor = Color.LightGray
                objmsg.PMsgIDFromXml(25230) '密码错误；
                txtPw.Text = ""
                lblNameTxt.Text = ""
                lblBalanceTxt.Text = ""
                txtAmt.Focus()

            End If
        End If
    End Sub

    Private Sub txtAmt_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAmt.GotFocus
        sAmtFocus = Trim(txtAmt.Text)
    End Sub

    Private Sub txtAmt_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAmt.Leave
        Dim dSaveEndAmt As Decimal
        If iMarkSaveID = 5 Then
            ' Balance reads from oRow before the card number check below, so this handler expects
            ' a card row to be loaded.
            dSaveEndAmt = (oRow("JEndFillAmt"))
        Else
            dSaveEndAmt = (oRow("JEndAmt"))
        End If
        If Trim(txtJCardNOTxt.Text) = "" Then                           '如果没有输入储值卡；
        Else
            Try
                If IsNumeric(Trim(txtAmt.Text)) Then
                    Dim dInputAmt As Decimal = CDec(txtAmt.Text)
                    ' First check is against the card balance; PChkInputAmt then checks against
                    ' the amount due and the card's running total.
                    If dInputAmt > dSaveEndAmt Then                     '录入金额大于余额；
                        objmsg.PMsgIDFromXml(60326)
                        txtAmt.Text = Format(dRecAmt, sAmtFormat)
                        txtAmt.Focus()
                    ElseIf PChkInputAmt(dInputAmt) = False Then
                        Exit Sub
                    Else
                        ' A type 2 card closes the dialog at once with this single payment. The
                        ' amount still due is not updated and no new placeholder row is added.
                        If oRow("JCardType") = 2 Then   '只处理储值卡收款，其他类型暂不处理
                            bOk = True
                            dCollCardAmt = dCollCardAmt + dInputAmt
                            oCurViewRow("JCollectAmt") = Format(dInputAmt, sAmtFormat)
                            oCurViewRow("JSaveCardID") = oRow("JID")
                            oCurViewRow("JCreditCardNO") = Trim(txtJCardNOTxt.Text)
                            Me.Close()
                        Else
                            Dim arrCollRows() As DataRow = oRecPosCollectDS.Tables(0).Select("JSaveCardID=" & oRow("JID"))
                            ' The card already has a row, so the amount is added to it. A negative
                            ' entry lowers the row, and if the total reaches zero or less the row
                            ' is deleted.
                            If arrCollRows.Length > 0 Then
                                Dim dCollAmt As Decimal = arrCollRows(0)("JCollectAmt") + dInputAmt
                                If dCollAmt > 0 Then
                                    arrCollRows(0)("JCollectAmt") = Format(dCollAmt, sAmtFormat)
                                Else
                                    arrCollRows(0).Delete()
                                End If
                            Else
                                ' The current row already holds a card, so a fresh row is added
                                ' first; the second add below always leaves an empty row ready for
                                ' the next card.
                                If oCurViewRow("JSaveCardID") > 0 Then
                                    PAddCollectGridRow()
                                    oCurViewRow("JCollectAmt") = Format(dInputAmt, sAmtFormat)
                                    oCurViewRow("JSaveCardID") = oRow("JID")
                                    oCurViewRow("JCreditCardNO") = Trim(txtJCardNOTxt.Text)
                                Else
                                    oCurViewRow("JCollectAmt") = Format(dInputAmt, sAmtFormat)
                                    oCurViewRow("JSaveCardID") = oRow("JID")
                                    oCurViewRow("JCreditCardNO") = Trim(txtJCardNOTxt.Text)
                                End If
                                PAddCollectGridRow()
                            End If
                            ' Example: due 100 and 30 entered leaves 70 due and adds 30 to the
                            ' collected total.
                            dRecAmt = dRecAmt - dInputAmt
                            dCollCardAmt = dCollCardAmt + dInputAmt
                            txtAmt.Text = Format(dRecAmt, sAmtFormat)

                            ' Clears the card and password so the next card can be entered.
                            txtJCardNOTxt.Text = ""
                            txtPw.Text = ""
                            txtJCardNOTxt.Focus()
                            txtAmt.Enabled = False
                        End If
                    End If

                Else
                    objmsg.PMsgIDFromXml(60036)
                    txtAmt.Text = dRecAmt
                    txtAmt.Focus()
                End If
            Catch ex As Exception
                objmsg.PMsgIDFromXml(60036)
                txtAmt.Text = dRecAmt
                txtAmt.Focus()
            End Try

        End If
    End Sub

    ''' <summary>
    ''' 现金收款
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub txtCash_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCash.Leave
        If (IsNumeric(Trim(txtCash.Text))) Then
            dRecCash = CDec(txtCash.Text)
        Else
            txtCash.Text = Format(dRecAmt, sAmtFormat)
            txtCash.Focus()
            Exit Sub
        End If

        ' Cash must cover the whole remaining amount. The row's settlement ID becomes 1, which
        ' drops it out of the view unless iSettlementID is 1. Overpayment leaves dRecAmt negative:
        ' due 80 and cash 100 give -20.
        If dRecAmt > 0 And dRecCash >= dRecAmt Then
            oCurViewRow("JSettlementID") = 1
            oCurViewRow("JCollectAmt") = Format(dRecCash, sAmtFormat)
            PAddCollectGridRow()
            dRecAmt = dRecAmt - dRecCash
            dCollCardAmt = dRecCash + dCollCardAmt
            txtAmt.Text = Format(dRecAmt, sAmtFormat)

        ElseIf dRecAmt = 0 And dRecCash >= 0 Then
            '不用录入现金了
            txtCash.Text = "0.00"
        Else
            objmsg.PMsgIDFromXml(60655) ' 收款金额 录入有误，请重新录入。“现金收款”
            txtCash.Text = ""
        End If

    End Sub

    ''' <summary>
    ''' 录入储值卡收款的检查
    ''' </summary>
    ''' <param name="myInputAmt"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function PChkInputAmt(ByVal myInputAmt As Decimal) As Boolean
        ' Returns False after showing its own message and putting the amount due back in the box,
        ' so callers only need to stop.
        Dim bResult As Boolean = True
        If myInputAmt > dRecAmt Then                     '录入金额大于余额；
            objmsg.PMsgIDFromXml(60546)
            txtAmt.Text = Format(dRecAmt, sAmtFormat)
            txtAmt.Focus()
            bResult = False
        Else
            ' Checks the card's running total, e.g. a row holding 40 on a card with balance 50
            ' rejects an entry of 20, because 60 is more than 50.
            Dim arrCollRows() As DataRow = oRecPosCollectDS.Tables(0).Select("JSaveCardID=" & oRow("JID"))
            If arrCollRows.Length > 0 Then
                Dim dCollAmt As Decimal = arrCollRows(0)("JCollectAmt") + myInputAmt
                Dim sItemName As String
                If iMarkSaveID = 5 Then
                    sItemName = "JEndFillAmt"
                Else
                    sItemName = "JEndAmt"
                End If
                If dCollAmt > oRow(sItemName) Then
                    objmsg.PMsgIDFromXml(60583)
                    txtAmt.Text = Format(dRecAmt, sAmtFormat)
                    txtAmt.Focus()
                    Return False
                ElseIf dCollAmt < 0 Then
                    objmsg.PMsgIDFromXml(60547)       '录入金额小于0；
                    txtAmt.Text = Format(dRecAmt, sAmtFormat)
                    txtAmt.Focus()
                    Return False
                End If
            Else
                ' A card without a row yet cannot start with a negative amount.
                If myInputAmt < 0 Then
                    objmsg.PMsgIDFromXml(60547)       '录入金额小于0；
                    txtAmt.Text = Format(dRecAmt, sAmtFormat)
                    txtAmt.Focus()
                    Return False
                End If
            End If
        End If
        Return bResult
    End Function

    Private Sub PSetControlEnableIni()
        txtJCardNOTxt.Text = ""
        txtPw.Text = ""
        txtAmt.Enabled = False
        txtAmt.BackColor = Color.LightGray
        lblNameTxt.Text = ""
        lblBalanceTxt.Text = ""
        ' Focus goes back to the card box only while something is still due.
        If dRecAmt = 0 Then
            Exit Sub
        End If
        txtJCardNOTxt.Focus()
    End Sub

    ''' <summary>
    ''' 增加金额汇总行
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub PAddCollectGridRow()

        ' Builds an empty row for this settlement with amount 0 and card ID 0, which marks it as
        ' not yet used.
        Dim oRow As DataRow = oRecPosCollectDS.Tables(0).NewRow
        objSystemLogic.PClearRows(oRow, 0)
        oRow("JSettlementID") = iSettlementID
        oRow("JCollectAmt") = 0
        oRow("JCreditCardNO") = ""
        oRow("JSaveCardID") = 0
        oRecPosCollectDS.Tables(0).Rows.Add(oRow)
        ' The view's last row is made current, so the next payment fills the row just added.
        oCurViewRow = oPosCollectDV(oPosCollectDV.Count - 1).Row
    End Sub

    Private Sub PDeleLastRow()

        ' Only an unused last row is removed, and only when it is not the view's only row.
        If oPosCollectDV(oPosCollectDV.Count - 1)("JSaveCardID") = 0 And oPosCollectDV.Count > 1 Then
            oPosCollectDV(oPosCollectDV.Count - 1).Row.Delete()
        End If
    End Sub

    Private Sub txtJCardNOTxt_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtJCardNOTxt.Leave
        PGetCardByCode()
    End Sub

    Private Sub btnReadCard_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnReadCard.Click
        ' The configured reader type picks how the card is read; with no reader only the typed
        ' number is used.
        Select Case ClientPara.iCardType
            Case CardTypeEnum.NoCard
            Case CardTypeEnum.IC_HK90
                Dim arrICCardStr(4) As String
                ' Slot 0 of the result holds the card number and slot 2 the chip balance. bIcCard
                ' makes the lookup treat the card as an IC card.
                arrICCardStr = oOperateICCard.PReadCardBySecnr(1, 2)
                If Not arrICCardStr(0) Is Nothing Then
                    txtJCardNOTxt.Text = arrICCardStr(0)
                    dIcCardBalanceAmt = arrICCardStr(2)
                    frmEventSupport.bIcCard = True
                    PGetCardByCode()
                End If
            Case CardTypeEnum.IC_Mifar
                Dim sICCardNO As String = Nothing
                Dim dBalance As Decimal = 0
                ' A Mifare read looks the card up at once, as do the other readers after filling
                ' the box.
                Dim iret As Integer = oMWICCard.PReaderICCard(sICCardNO, dBalance)
                ' A non-zero return code is shown as a message ID.
                If iret = 0 Then
                    txtJCardNOTxt.Text = sICCardNO
                    PGetCardByCode()
                Else
                    objmsg.PMsgIDFromXml(iret)
                End If

            Case CardTypeEnum.M2CardAndSFZ
                Dim sCardNo As String = ""
                If oOperateM2.PReadCard > 0 Then
                    sCardNo = oOperateM2.PReadCard
                    txtJCardNOTxt.Text = sCardNo
                    PGetCardByCode()
                End If
        End Select
        txtPw.Focus()
    End Sub

    Private Sub btnSubmit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSubmit.Click
        ' Removes the trailing empty row before the dialog reports success.
        PDeleLastRow()
        bOk = True
        Me.Close()
    End Sub

    Private Sub btnGetCash_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGetCash.Click
        txtCash.Enabled = True
        ' Prefills the cash box with the full amount due.
        txtCash.Text = Format(dRecAmt, sAmtFormat)
    End Sub

    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        Dim eventArgs As New EventArgs
        Dim bHandled As Boolean
        Dim sender As New System.Object
        Dim sControlName As String
        Select Case keyData
            Case Keys.Enter '回车
                ' Enter moves to the next control as Tab does, except on the submit button, where
                ' it submits.
                sControlName = Me.ActiveControl.Name
                If sControlName = "btnSubmit" Then
                    btnSubmit_Click(sender, eventArgs)
                Else
                    SendKeys.Send("{TAB}")
                End If
                Exit Select
            Case Keys.F4
                btnGetCash_Click(sender, eventArgs)
            Case Keys.F5
                btnReadCard_Click(sender, eventArgs)
                txtPw.Focus()
            Case Keys.F6
                btnSubmit_Click(sender, eventArgs)
            Case Keys.Escape
                frmEventSupport.bIcCard = False
                Me.Close()
        End Select
        ' bHandled is never set, so every key returns False and still goes on to normal handling.
        Return bHandled
    End Function
End Class
