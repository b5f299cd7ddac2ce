''' <summary>
''' 固定资产窗体的共同做法：本机构的资产记录表（sVTableName），资产、科目、类别以名称显示；
''' “生成”以所选凭证类别经 AccData.PAutoAccBillByFixAsset 为当前行（计提折旧为当期全部）生成凭证，
''' iBuildType 1 资产新增、2 资产清理、3 原值变动、5 计提折旧。
''' </summary>
Public Class AssetForm
    Inherits AccGridForm

    Protected iBuildType As Integer
    Private cmbClass As ComboBox

    Protected Overrides Sub PInit()
        sVSelectCondition = " where JDeptID = " & ClientPara.iDeptID & sVSelectCondition
        oNewValues("JDeptID") = ClientPara.iDeptID
        If iBuildType > 0 Then
            sButtons = New String() {"PAdding", "PDeleteLine", "PSave", "PSeek", "PAutoGen", "PExcel", "PExit"}
            cmbClass = PAddCombo("凭证类别", "TAccBillClass", "", "JClassName")
        End If
        If iOperationID = 35060 Then
            sButtons = New String() {"PSeek", "PExcel", "PExit"}
            flgAcc.AllowEditing = False
        End If
    End Sub

    Protected Overrides Sub PSetCols()
        PSetMap("JFixAssetID", "TFixAsset", " where JDeptID = " & ClientPara.iDeptID, "JAssetName")
        PSetMap("JFixClassID", "TFixAssetClass", "", "JClassName")
        PSetMap("JUseStateID", "TBasicSort", " where JFunctionID = 30168", "JClassName")
        For Each sCol As String In New String() {"JFixAccID", "JDepreciationAccID", "JLiquidateAccID"}
            PSetMap(sCol, "VAccount", " where JDeptID in (0," & ClientPara.iDeptID & ") order by JAccCode", "JAccName")
        Next
        PHideCols("JAccJID", "JUseID")
    End Sub

    ''' <summary>变动单、减少单的原值与累计折旧（JOld…，中间层生成凭证时读取）未填时取自所选卡片（卡片折旧额加已计提折旧）。</summary>
    Protected Overrides Function PSave() As Boolean
        If objDataSet IsNot Nothing AndAlso objDataSet.Tables(0).Columns.Contains("JOldOpenAmt") Then
            For Each oRow As DataRow In objDataSet.Tables(0).Select("JFixAssetID > 0", "", DataViewRowState.Added Or DataViewRowState.ModifiedCurrent)
                Dim oCard As DataSet = objClientData.PSelectByFields("TFixAsset", "JOpenAmt,JDepreciationAmt + coalesce((select sum(JDepreciationAmt) from TDepreciation where JFixAssetID = TFixAsset.JID), 0) as JDepreciationAmt", " where JID = " & oRow("JFixAssetID"))
                If oCard Is Nothing OrElse oCard.Tables(0).Rows.Count = 0 Then Continue For
                If Val(oRow("JOldOpenAmt").ToString) = 0 Then oRow("JOldOpenAmt") = oCard.Tables(0).Rows(0)("JOpenAmt")
                If Val(oRow("JOldDepreciationAmt").ToString) = 0 Then oRow("JOldDepreciationAmt") = oCard.Tables(0).Rows(0)("JDepreciationAmt")
            Next
        End If
        Return MyBase.PSave()
    End Function

    Protected Overrides Sub PRun(ByVal sTag As String)
        If cmbClass.SelectedValue Is Nothing Then Exit Sub
        Dim iJID As Integer = 0
        If iBuildType <> 5 Then
            If PCurrentRow() Is Nothing OrElse IsDBNull(PCurrentRow("JID")) Then Exit Sub
            iJID = PCurrentRow("JID")
        End If
        ' 凭证号大于 0 为已生成（借贷不平衡等中间层的提示已由 AccData 显示），0 为没有可生成的分录，负数为消息号
        Dim iRes As Integer = oAccData.PAutoAccBillByFixAsset(ClientPara.iDeptID, iBuildType, cmbClass.SelectedValue, Today, iJID, ClientPara.iUserID, ClientPara.iCurrYearMonth)
        Select Case iRes
            Case Is > 0 : PLoadData()
            Case 0 : objMsg.PMsgIDFromXml(60332)
            Case Else : objMsg.PMsgIDFromXml(iRes)
        End Select
    End Sub

End Class

''' <summary>固定资产增加（30773，35010）：资产卡片 TFixAsset；AssetInputStatus 1 为新增资产（可生成凭证），0 为原始卡片录入。</summary>
Public Class FixedAsset
    Inherits AssetForm

    Public AssetInputStatus As Integer
    Private cmbExpenses As ComboBox

    Protected Overrides Sub PInit()
        Text = "固定资产增加"
        sVTableName = "TFixAsset"
        sVSelectCondition = " and JAddType = " & AssetInputStatus
        oNewValues("JAddType") = AssetInputStatus
        oNewValues("JInAccDate") = Today
        If AssetInputStatus = 1 Then iBuildType = 1
        MyBase.PInit()
        cmbExpenses = PAddCombo("折旧费用科目", "VAccount", " where JDeptID in (0," & ClientPara.iDeptID & ") order by JAccCode", "JAccName")
    End Sub

    ''' <summary>
    ''' 保存卡片后，还没有使用部门（TFixAssetDept）的卡片由本机构全部（100%）使用、折旧费用记入所选科目：
    ''' 计提折旧按此记折旧费用科目与部门（中间层计提凭证的借方）。
    ''' </summary>
    Protected Overrides Function PSave() As Boolean
        If Not MyBase.PSave() Then Return False
        If cmbExpenses.SelectedValue Is Nothing Then Return True
        Dim oAssetDS As DataSet = objClientData.PSelectByFields("TFixAsset", "JID", " where JDeptID = " & ClientPara.iDeptID & " and JID not in (select JFixAssetID from TFixAssetDept)")
        Dim oUseDS As DataSet = objClientData.PSelect("TFixAssetDept", " where 1 = 0")
        If oAssetDS Is Nothing OrElse oUseDS Is Nothing OrElse oAssetDS.Tables(0).Rows.Count = 0 Then Return True
        For Each oAsset As DataRow In oAssetDS.Tables(0).Rows
            Dim oRow As DataRow = oUseDS.Tables(0).NewRow
            objSystemLogic.PClearRows(oRow, 0)
            oRow("JFixAssetID") = oAsset("JID")
            oRow("JDeptID") = ClientPara.iDeptID
            oRow("JPersentRate") = 100
            oRow("JExpensesAccID") = cmbExpenses.SelectedValue
            oUseDS.Tables(0).Rows.Add(oRow)
        Next
        Return objClientData.PUpdate(oUseDS)
    End Function

End Class

''' <summary>固定资产资料管理（30773，35060）：资产卡片浏览。</summary>
Public Class AssetBrowser
    Inherits AssetForm

    Protected Overrides Sub PInit()
        Text = "固定资产资料"
        sVTableName = "TFixAsset"
        MyBase.PInit()
    End Sub

End Class

''' <summary>固定资产变动单（1702）：TFixAssetChangeBill，可生成原值变动凭证。</summary>
Public Class FixAssetChangeBill
    Inherits AssetForm

    Protected Overrides Sub PInit()
        Text = "固定资产变动单"
        sVTableName = "TFixAssetChangeBill"
        oNewValues("JBillDate") = Today
        oNewValues("JInputrID") = ClientPara.iUserID
        iBuildType = 3
        MyBase.PInit()
    End Sub

End Class

''' <summary>固定资产变动浏览（1702，35060）。</summary>
Public Class AssetChangeBrowse
    Inherits AssetForm

    Protected Overrides Sub PInit()
        Text = "固定资产变动浏览"
        sVTableName = "TFixAssetChangeBill"
        MyBase.PInit()
    End Sub

End Class

''' <summary>固定资产减少（1703）：TFixAssetDecrease，可生成资产清理凭证。</summary>
Public Class FixedAssetDecrease
    Inherits AssetForm

    Protected Overrides Sub PInit()
        Text = "固定资产减少"
        sVTableName = "TFixAssetDecrease"
        oNewValues("JBillDate") = Today
        oNewValues("JInputrID") = ClientPara.iUserID
        iBuildType = 2
        MyBase.PInit()
    End Sub

    Protected Overrides Sub PSetCols()
        MyBase.PSetCols()
        PSetMap("JDecreaseID", "TBasicSort", " where JFunctionID = 30167", "JClassName")
    End Sub

End Class

''' <summary>工作量录入（1704）：当期各资产的工作量 TFixAssetWorkload。</summary>
Public Class FixAssetWorkload
    Inherits AssetForm

    Protected Overrides Sub PInit()
        Text = "工作量录入"
        sVTableName = "TFixAssetWorkload"
        sVSelectCondition = " and JYear = " & ClientPara.iCurYear & " and JMonth = " & ClientPara.iCurMonth
        oNewValues("JYear") = ClientPara.iCurYear
        oNewValues("JMonth") = ClientPara.iCurMonth
        oNewValues("JInputrID") = ClientPara.iUserID
        MyBase.PInit()
    End Sub

End Class

''' <summary>
''' 计提折旧（1705）：“计提”按资产的月折旧额（JMonthDeprecAmt，未设时按（原值－净残值）÷使用月数）与使用部门的
''' 比例写入当期折旧 TDepreciation；“生成”为当期折旧生成凭证（借折旧费用科目，贷名为“累计折旧”的科目）。
''' </summary>
Public Class AssetDepreciation
    Inherits AssetForm

    Protected Overrides Sub PInit()
        Text = "计提折旧"
        sVTableName = "TDepreciation"
        sVSelectCondition = " and JYear = " & ClientPara.iCurYear & " and JMonth = " & ClientPara.iCurMonth
        iBuildType = 5
        MyBase.PInit()
        sButtons = New String() {"PCalculator", "PSave", "PAutoGen", "PExcel", "PExit"}
        tbbPCalculator.Text = "计提"
    End Sub

    Protected Overrides Sub tlbUISupport_ButtonClick(ByVal sender As Object, ByVal e As ToolBarButtonClickEventArgs)
        If CStr(e.Button.Tag) <> "PCalculator" Then
            MyBase.tlbUISupport_ButtonClick(sender, e)
            Exit Sub
        End If
        Dim oAssetDS As DataSet = objClientData.PSelect("TFixAsset", " where JDeptID = " & ClientPara.iDeptID & " and JIsCleanup = 0")
        Dim oUseDS As DataSet = objClientData.PSelect("TFixAssetDept", " where JFixAssetID in (select JID from TFixAsset where JDeptID = " & ClientPara.iDeptID & ")")
        If oAssetDS Is Nothing OrElse oUseDS Is Nothing OrElse objDataSet Is Nothing Then Exit Sub
        For Each oAsset As DataRow In oAssetDS.Tables(0).Rows
            Dim dAmt As Decimal = oAsset("JMonthDeprecAmt")
            If dAmt = 0 AndAlso oAsset("JUseableMonth") > 0 Then dAmt = Math.Round((oAsset("JOpenAmt") - oAsset("JSalvageValue")) / oAsset("JUseableMonth"), 2)
            If dAmt = 0 OrElse objDataSet.Tables(0).Select("JFixAssetID = " & oAsset("JID")).Length > 0 Then Continue For
            ' 按使用部门分摊：折旧费用科目（借方）与部门取自 TFixAssetDept，如模板的 VDepreciation
            For Each oUse As DataRow In oUseDS.Tables(0).Select("JFixAssetID = " & oAsset("JID"))
                Dim oRow As DataRow = objDataSet.Tables(0).NewRow
                objSystemLogic.PClearRows(oRow, 0)
                oRow("JYear") = ClientPara.iCurYear
                oRow("JMonth") = ClientPara.iCurMonth
                oRow("JDeptID") = ClientPara.iDeptID
                oRow("JFixAssetID") = oAsset("JID")
                oRow("JDepreciationAmt") = Math.Round(dAmt * oUse("JPersentRate") / 100, 2)
                oRow("JDepreciationAccID") = oUse("JExpensesAccID")
                oRow("JAuxDeptID") = oUse("JDeptID")
                oRow("JAccJID") = 0
                objDataSet.Tables(0).Rows.Add(oRow)
            Next
        Next
    End Sub

End Class
