' Prepares the account-set dialog. On load, operation 35010 appends a new row to the account-set
' list and fills the controls with defaults. Any other operation loads an existing set's row and
' parameter table into the controls and disables the structure fields. The two selection handlers
' then show or hide dependent controls, and in edit mode the card-type handler reads oAccParaDS,
' which Load fills.
#Region "Imports"

Imports System.Windows.Forms
Imports System.Data

#End Region


Partial Public Class CreateAccountForm
    Inherits UISer

#Region "变量和常量定义"

#End Region

#Region "窗口初始化"
    ''' <summary>
    ''' 35010 新建：账套列表中加一行，参数取默认值；35020 修改：取该账套的行和参数(TSystemPara)，
    ''' 账套结构参数不可改。oDBDS 为服务器上已有的账套数据库。
    ''' </summary>
    Private Sub CreateAccountForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        objDataset = oServerData.PReadXML("SAccUnitSet.xml")
        ' Holds the server databases whose names match this LIKE prefix.
        oDBDS = oServerData.PSelectIntoDSByAcc("sysdatabases", " where name like 'MELVARIX%'", 0)
        If iOperationID = 35010 Then
            Me.Text = "新建账套"
            objRow = objDataset.Tables(0).NewRow
            objRow("JStateID") = 0
            objDataset.Tables(0).Rows.Add(objRow)
            ' Index 0 is the default choice for each listed combo; setting cmbCardType here can
            ' raise its change handler while creating.
            For Each oCmb As ComboBox In New ComboBox() {cmbVer, cmbCostMethod, cmbUseAccClrBill, cmbAllowShortStock, cmbClientCreditManage, _
                                                        cmbGoodsLowerestPriceManage, cmbBarCodeMethod, cmbCutBarCode, cmbCardType, cmbCardCom}
                oCmb.SelectedIndex = 0
            Next
            nudUseYear.Value = Now.Year
            nudUseMonth.Value = Now.Month
            PCtrlEnable(True)
        Else
            Me.Text = "修改账套参数"
            ' Indexing (0) requires iAccountID to be present in the list; the code box becomes
            ' read-only because it identifies the set.
            objRow = objDataset.Tables(0).Select("JAccountSetID = " & iAccountID)(0)
            txtAccountCode.Text = CStr(iAccountID)
            txtAccountCode.ReadOnly = True
            txtAccountName.Text = CStr(objRow("JAccountSetName"))
            txtDataName.Text = CStr(objRow("JDBName"))
            oAccParaDS = oServerData.PSelectIntoDSByAcc("TSystemPara", "", iAccountID)
            ' A null parameter set closes the form before any control is filled.
            If oAccParaDS Is Nothing Then
                Me.Close()
                Exit Sub
            End If
            PSetCtrlValueByDS(oAccParaDS.Tables(0))
            PCtrlEnable(False)
        End If
    End Sub
#End Region

#Region "其他方法"
    Private Sub cmbCardType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbCardType.SelectedIndexChanged
        Dim oFindRows() As DataRow
        Select Case cmbCardType.SelectedIndex
            Case 0, 1
                pnlCardPwd.Visible = False
                pnlCardCom.Visible = False
            Case Else
                ' After subtracting 2, index 2 or 3 shows the password panel and 4 the port panel;
                ' higher indexes leave both panels as they were. For example, index 3 gives 1, the
                ' password panel and its default text.
                Select Case cmbCardType.SelectedIndex - 2
                    Case 0, 1
                        pnlCardCom.Visible = False
                        pnlCardPwd.Visible = True
                    Case 2
                        pnlCardCom.Visible = True
                        pnlCardPwd.Visible = False
                End Select
                If iOperationID = 35010 Then
                    Select Case cmbCardType.SelectedIndex - 2
                        Case 0
                            txtCardPwd.Text = "ffffff"
                            txtCardPwd.MaxLength = 20
                        Case 1
                            txtCardPwd.Text = "11031103"
                            txtCardPwd.MaxLength = 20
                        Case 2
                            txtCardPwd.Text = ""
                            cmbCardCom.Text = "Com1"
                    End Select
                Else
                    ' When editing, the password saved under this JID replaces the text, which
                    ' stays unchanged if no row matches.
                    oFindRows = oAccParaDS.Tables(0).Select("JID =41038")
                    If oFindRows.Length > 0 Then
                        txtCardPwd.Text = oFindRows(0)("JParatext")
                    End If
                End If
        End Select
    End Sub
    Private Sub cmbAllowShortStock_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbAllowShortStock.SelectedIndexChanged
        If cmbAllowShortStock.SelectedIndex > 0 Then
            chkShortStock.Visible = True
        Else
            chkShortStock.Visible = False
            ' Unchecking on hide keeps a hidden checkbox from carrying a checked value.
            chkShortStock.Checked = False
        End If
    End Sub

#End Region

End Class
