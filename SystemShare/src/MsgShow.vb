' Turns numeric message IDs into user-facing text and shows it in Windows Forms dialogs. Each
' helper calls PReadMsgXml once for every text fragment it needs, and the MessageBox helpers make
' one more call for the caption, which always comes from message 60267. PReadMsgXml reloads
' AMsgList.xml from the application startup folder on every call, so no state is kept between
' calls and the order of calls does not matter. The helpers build the final text by joining
' looked-up fragments with values the caller supplies, such as names, codes, amounts or counts,
' and often wrap the value in square brackets. Informational helpers show an OK box and return
' nothing; the Boolean helpers show Yes/No or Retry/Cancel and return True only for Yes or Retry.
Imports System.Windows.Forms
Imports System.Xml

''' <summary>
''' Declares no fields and no Shared members, so callers must create an instance, and every instance
''' behaves the same.
''' </summary>
Public Class MsgShow

#Region "<<消息框>>"
    '描述：按照语言文件抛出消息
    Function PReadMsgXml(ByVal iMsgID As Integer) As String
        Dim dsMsg As New DataSet()
        ' Taking the absolute value makes -60267 and 60267 resolve to the same row, so the sign of
        ' the ID is ignored; the positive value also appears in the fallback text.
        iMsgID = Math.Abs(iMsgID)
        ' The whole file is parsed on each call and no cache is kept. DataSet.ReadXml throws if
        ' the file is missing or malformed, and that exception reaches the caller before any
        ' dialog is shown. ReadSchema applies an inline schema when the file has one.
        dsMsg.ReadXml(Application.StartupPath & "\AMsgList.xml", XmlReadMode.ReadSchema)
        ' The filter is built by concatenation, so ID 60267 gives the expression "JID = 60267".
        ' The first table must have a JID column; if several rows match, only the first is used
        ' below.
        Dim drsMyRow As DataRow() = dsMsg.Tables(0).Select("JID = " & iMsgID)
        If drsMyRow.Length > 0 Then
            ' Int rounds down, so this branch is taken only when iVerID is 60 through 69. For
            ' example, 63 / 10 = 6.3 and Int gives 6; 70 gives 7 and returns the plain text
            ' instead.
            If Int(SystemPara.iVerID / 10) = 6 Then
                ' For that version range, column 1 is passed through SystemLogic.PSetCustomField
                ' before it is returned; the other branch returns it unchanged.
                Return SystemLogic.PSetCustomField(drsMyRow(0).Item(1))
            Else
                Return drsMyRow(0).Item(1)
            End If
        Else
            ' An unknown ID does not throw. The caller gets this fallback string ending with the
            ' absolute ID, and it is displayed as if it were a normal message.
            Return "抛出消息失败！ " & iMsgID
        End If
    End Function
    ''' <summary>
    ''' iMsgID is a String but PReadMsgXml expects an Integer, so VB converts it implicitly; a
    ''' non-numeric string raises InvalidCastException before any dialog appears.
    ''' </summary>
    Sub PMsgIDFromXml(ByVal iMsgID As String) '抛出消息
        Dim sMsg As String = PReadMsgXml(iMsgID)
        Dim sCaption As String = PReadMsgXml(60267)
        If iMsgID > 25000 And iMsgID < 25100 Then   '单账务打印详细帐的时候

        End If
        MessageBox.Show(sMsg, sCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
    ''' <summary>
    ''' Works like the one-argument overload, except that sOtherMsg is appended directly after the
    ''' looked-up text with no separator. Callers must supply any spacing or punctuation themselves.
    ''' </summary>
    Sub PMsgIDFromXml(ByVal iMsgID As String, ByVal sOtherMsg As String) '抛出消息
        Dim sMsg As String = PReadMsgXml(iMsgID)
        Dim sCaption As String = PReadMsgXml(60267)
        If iMsgID > 25000 And iMsgID < 25100 Then   '单账务打印详细帐的时候
        Else
        End If
        MessageBox.Show(sMsg & sOtherMsg, sCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
    ''' <summary>
    ''' The text is joined in the order head fragment, goods name, middle fragment, rate. The &amp;
    ''' operator turns the Integer rate into its plain decimal string, so 15 becomes "15".
    ''' </summary>
    Sub PMsgOverGoodsRate(ByVal iHeadID As Integer, ByVal sGoodsName As String, ByVal iMiddleID As Integer, ByVal iSortRate As Integer) '抛出消息
        Dim sHeadMsg As String
        Dim sCheadMsg As String
        Dim sCaption As String
        sHeadMsg = PReadMsgXml(iHeadID)
        sCheadMsg = PReadMsgXml(iMiddleID)
        sCaption = PReadMsgXml(60267)
        MessageBox.Show(sHeadMsg & sGoodsName & sCheadMsg & iSortRate, sCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
    ''' <summary>
    ''' Same pattern as PMsgOverGoodsRate without a number: the goods name sits between two
    ''' looked-up fragments chosen by the caller.
    ''' </summary>
    Sub PMsgGoodsNoSort(ByVal iHeadID As Integer, ByVal sGoodsName As String, ByVal iEndID As Integer) '抛出消息
        Dim sHeadMsg As String
        Dim sEndMsg As String
        Dim sCaption As String
        sHeadMsg = PReadMsgXml(iHeadID)
        sEndMsg = PReadMsgXml(iEndID)
        sCaption = PReadMsgXml(60267)
        MessageBox.Show(sHeadMsg & sGoodsName & sEndMsg, sCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
    ''' <summary>
    ''' Places the operator code between the fixed fragments 60567 and 60568. The parameter is a
    ''' String, so it is shown exactly as passed.
    ''' </summary>
    Sub PMsgStopByOperaterID(ByVal iOperaterCode As String) '抛出消息
        Dim sCaption As String = PReadMsgXml(60267)
        MessageBox.Show(PReadMsgXml(60567) & iOperaterCode & PReadMsgXml(60568), sCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
    ''' <summary>
    ''' Appends the machine text directly after the message chosen by the caller.
    ''' </summary>
    Sub PMsgShowClientVerID(ByVal iMsgID As Integer, ByVal iMachine As String) '抛出消息
        Dim sCaption As String = PReadMsgXml(60267)
        MessageBox.Show(PReadMsgXml(iMsgID) & iMachine, sCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
    ''' <summary>
    ''' Appends the file name directly after fragment 60672, with no separator added.
    ''' </summary>
    Sub PMsgShowFile(ByVal sFileName As String) '抛出消息
        Dim sCaption As String = PReadMsgXml(60267)
        MessageBox.Show(PReadMsgXml(60672) & sFileName, sCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
    ''' <summary>
    ''' Returns True only when the user clicks Yes. With no default button given, Yes is the first
    ''' button and therefore the default.
    ''' </summary>
    Function PMsgAskIDFromXml(ByVal iMsgID As String) As Boolean
        '<<对话框>>随时应用
        Dim bIsTure As Boolean = False
        Dim sMsg As String = PReadMsgXml(iMsgID)
        Dim sCaption As String = PReadMsgXml(60267)
        If MessageBox.Show(sMsg, sCaption, MessageBoxButtons.YesNo, MessageBoxIcon.Information) = Windows.Forms.DialogResult.Yes Then
            bIsTure = True
        Else
            bIsTure = False
        End If
        Return bIsTure
    End Function
    ''' <summary>
    ''' Differs from PMsgAskIDFromXml only in making No (Button2) the default, so pressing Enter
    ''' without choosing returns False.
    ''' </summary>
    Function PMsgAskIDFromXmlBybtn2(ByVal iMsgID As String) As Boolean
        '<<对话框>>随时应用
        Dim bIsTure As Boolean = False
        Dim sMsg As String = PReadMsgXml(iMsgID)
        Dim sCaption As String = PReadMsgXml(60267)
        If MessageBox.Show(sMsg, sCaption, MessageBoxButtons.YesNo, _
                                        MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
            bIsTure = True
        Else
            bIsTure = False
        End If
        Return bIsTure
    End Function
    ''' <summary>
    ''' Cancel is the default button, so pressing Enter returns False; only an explicit Retry
    ''' returns True.
    ''' </summary>
    Function PMsgAskIDByRetryCancel(ByVal iMsgID As String) As Boolean
        '<<对话框>>随时应用
        Dim bIsTure As Boolean = False
        Dim sMsg As String = PReadMsgXml(iMsgID)
        Dim sCaption As String = PReadMsgXml(60267)
        If MessageBox.Show(sMsg, sCaption, MessageBoxButtons.RetryCancel, _
                                        MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Retry Then
            bIsTure = True
        Else
            bIsTure = False
        End If
        Return bIsTure
    End Function
#End Region

#Region "抛出消息 Msg IDs From Xml"

    '......[总组、中组]............................................'
    Sub PMsgString(ByVal sMsg As String) '<<消息>>单账务中提示保存失败
        ' Shows the caller's text exactly as given; only the caption is looked up.
        Dim sCaption As String
        sCaption = PReadMsgXml(60267)
        Call MessageBox.Show(sMsg, sCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Sub PMsgProductCodeExistDept(ByVal sExistDept As String) '<<消息>>产品代码已存在于[%1]部门中，请改用其他产品代码！
        Dim sMsg As String
        Dim sCaption As String
        ' The department is wrapped in brackets; for example, "D01" gives the 60268 text followed
        ' by " [D01] !".
        sMsg = PReadMsgXml(60268) & " [" & sExistDept & "] !"
        sCaption = PReadMsgXml(60267)
        Call MessageBox.Show(sMsg, sCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
    Sub PMsgAccBuildSuccess(ByVal sName As String) '<<消息>>账套 %1 建立成功！
        Dim sMsg As String
        Dim sCaption As String
        ' Shares the prefix 60269 with PMsgAccModifySuccess; only the suffix differs (60270 here,
        ' 60271 there).
        sMsg = PReadMsgXml(60269) & " [" & sName & "] " & PReadMsgXml(60270)
        sCaption = PReadMsgXml(60267)
        MessageBox.Show(sMsg, sCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Sub PMsgAccModifySuccess(ByVal sName As String) '<<消息>>账套 %1 修改保存成功！
        Dim sMsg As String
        Dim sCaption As String
        sMsg = PReadMsgXml(60269) & " [" & sName & "] " & PReadMsgXml(60271)
        sCaption = PReadMsgXml(60267)
        MessageBox.Show(sMsg, sCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ''' <summary>
    ''' Asks before deleting a whole account set. It uses the Error icon and makes Yes the default,
    ''' so pressing Enter confirms the deletion.
    ''' </summary>
    Function PMsgAskDropDB(ByVal sAccCode As String) As Boolean '<<消息>> 您确定要删除账套 %1 的所有数据吗？
        '<<对话框>>在删除账套时使
        Dim bIsTure As Boolean = False
        Dim sMsg As String
        Dim sCaption As String
        sMsg = PReadMsgXml(60272) & " [" & sAccCode & "] " & PReadMsgXml(60273)
        sCaption = PReadMsgXml(60267)
        If MessageBox.Show(sMsg, sCaption, MessageBoxButtons.YesNo, _
                                        MessageBoxIcon.Error, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
            bIsTure = True
        Else
            bIsTure = False
        End If
        Return bIsTure
    End Function

    ' <条码占用规则中判断>
    Function PMsgRepeatBarCodeYesOrNo(ByVal iMsgID As String, ByVal sBarCode As String, ByVal sMuniltBarcode As String) As Boolean
        ' Joins both barcode strings with no separator, then adds the looked-up text. No is the
        ' default here, whereas the two-argument overload defaults to Yes.
        Dim bIsTure As Boolean = False
        Dim sCaption As String
        sCaption = PReadMsgXml(60267)
        If MessageBox.Show(sBarCode & sMuniltBarcode & PReadMsgXml(iMsgID), sCaption, MessageBoxButtons.YesNo, _
                                        MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
            bIsTure = True
        Else
            bIsTure = False
        End If
        Return bIsTure
    End Function
    ''' <summary>
    ''' Two-argument form: the barcode precedes the message and Yes (Button1) is the default, so
    ''' pressing Enter returns True.
    ''' </summary>
    Function PMsgRepeatBarCodeYesOrNo(ByVal iMsgID As String, ByVal sBarCode As String) As Boolean
        '<<消息>>
        Dim bIsTure As Boolean = False
        Dim sCaption As String
        sCaption = PReadMsgXml(60267)
        If MessageBox.Show(sBarCode & PReadMsgXml(iMsgID), sCaption, MessageBoxButtons.YesNo, _
                                        MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
            bIsTure = True
        Else
            bIsTure = False
        End If
        Return bIsTure
    End Function
    ''' <summary>
    ''' Behaves like PMsgAskIDFromXml; Button1 is named explicitly, but it is already the default
    ''' for YesNo.
    ''' </summary>
    Function PMsgAskForYesOrNo(ByVal iMsgID As String) As Boolean
        '<<消息>>
        Dim bIsTure As Boolean = False
        Dim sCaption As String
        sCaption = PReadMsgXml(60267)
        If MessageBox.Show(PReadMsgXml(iMsgID), sCaption, MessageBoxButtons.YesNo, _
                                        MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
            bIsTure = True
        Else
            bIsTure = False
        End If
        Return bIsTure
    End Function
    Sub PMsgShortQty(ByVal sStockQty As String, ByVal sGoodsCode As String)
        Dim sCaption As String
        sCaption = PReadMsgXml(60267)
        ' The stock quantity comes before the goods code, each followed by or preceded by its own
        ' fixed fragment (60274, then 60275).
        MessageBox.Show(PReadMsgXml(60274) & sStockQty & PReadMsgXml(60275) & sGoodsCode, sCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
    ''' <summary>
    ''' The result is returned by assigning to the function name. Retry yields True; Cancel or
    ''' closing the box yields False.
    ''' </summary>
    Function PMsgReTryConnect() As Boolean
        Dim sCaption As String
        sCaption = PReadMsgXml(60267)
        If MessageBox.Show(PReadMsgXml(60276), sCaption, MessageBoxButtons.RetryCancel, _
                                        MessageBoxIcon.Question) = Windows.Forms.DialogResult.Retry Then
            PMsgReTryConnect = True
        Else
            PMsgReTryConnect = False
        End If
    End Function
    ''' <summary>
    ''' When bErr is False the text is 60276, the same as the parameterless overload, so
    ''' PMsgReTryConnect(False) behaves exactly like PMsgReTryConnect().
    ''' </summary>
    Function PMsgReTryConnect(ByVal bErr As Boolean) As Boolean
        Dim sCaption As String
        sCaption = PReadMsgXml(60267)
        Dim sTxt As String
        If Not bErr Then
            sTxt = PReadMsgXml(60276)
        Else
            sTxt = PReadMsgXml(60277)
        End If
        If MessageBox.Show(sTxt, sCaption, MessageBoxButtons.RetryCancel, _
                                        MessageBoxIcon.Question) = Windows.Forms.DialogResult.Retry Then
            PMsgReTryConnect = True
        Else
            PMsgReTryConnect = False
        End If
    End Function
    Function PMsgPosMarkAccTip(ByVal sClientName As String) As Boolean
        Dim bIsTure As Boolean = False
        Dim sCaption As String
        sCaption = PReadMsgXml(60267)
        ' The client name is bracketed between 60532 and 60533; PMsgPosMarkAccTip2 reuses both
        ' fragments and adds amounts.
        If MessageBox.Show(PReadMsgXml(60532) & " [" & sClientName & "] " & PReadMsgXml(60533), sCaption, MessageBoxButtons.YesNo, _
          MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
            bIsTure = True
        Else
            bIsTure = False
        End If
        Return bIsTure
    End Function
    ''' <summary>
    ''' Shows the cash received and the amount put on account, computed from the total dAmt and the
    ''' cash dCashAmt.
    ''' </summary>
    Function PMsgPosMarkAccTip2(ByVal sClientName As String, ByVal dAmt As Decimal, ByVal dCashAmt As Decimal) As Boolean
        '<<消息>> 您确定要把客户 [%1] , 的单据标记为记未收款标记 吗？?
        Dim bIsTure As Boolean = False
        Dim sCaption As String
        sCaption = PReadMsgXml(60267)
        ' In VB, - binds tighter than &, so the subtraction happens before the concatenation. For
        ' dAmt 100 and dCashAmt 30 the text shows the cash received as 30 and the amount on
        ' account as 70. The labels are fixed Chinese literals rather than looked-up text, and the
        ' Decimals are formatted with the current culture.
        If MessageBox.Show(PReadMsgXml(60532) & " [" & sClientName & "] ,现金已收:" & dCashAmt & " ,挂账金额:" & dAmt - dCashAmt & PReadMsgXml(60533), sCaption, MessageBoxButtons.YesNo, _
          MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
            bIsTure = True
        Else
            bIsTure = False
        End If
        Return bIsTure
    End Function
    Sub PMsgClientNetTryWarning()
        Dim sCaption As String
        sCaption = PReadMsgXml(60267)
        ' Two fixed fragments are shown on separate lines, joined with vbCrLf.
        MessageBox.Show(PReadMsgXml(60278) & vbCrLf & PReadMsgXml(60279), sCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ''' <summary>
    ''' The result starts as False and only a Yes click sets it to True; there is no Else branch.
    ''' For code A1 and quantity 2.5 the text reads "... [A1] ... [2.5]," followed by the closing
    ''' question 60282.
    ''' </summary>
    Function PMsgStockQtyShort(ByVal sGoodsCode As String, ByVal dMyQty As Decimal) As Boolean
        Dim bIsTure As Boolean = False
        Dim sCaption As String
        sCaption = PReadMsgXml(60267)
        If MessageBox.Show(PReadMsgXml(60280) & " [" & sGoodsCode & "] " & PReadMsgXml(60281) & " [" & dMyQty & "]," & PReadMsgXml(60282), sCaption, MessageBoxButtons.YesNo, _
                                       MessageBoxIcon.Information) = Windows.Forms.DialogResult.Yes Then
            bIsTure = True
        End If
        Return bIsTure
    End Function
    ''' <summary>
    ''' OK-only form of the same warning. It omits the quantity and the closing question 60282 and
    ''' returns nothing.
    ''' </summary>
    Sub PMsgStockQtyShort(ByVal sGoodsCode As String)
        Dim sCaption As String
        sCaption = PReadMsgXml(60267)
        MessageBox.Show(PReadMsgXml(60280) & " [" & sGoodsCode & "] " & PReadMsgXml(60281), sCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
    Sub PMsgSlowByNetTry()
        Dim sCaption As String
        sCaption = PReadMsgXml(60267)
        ' Two fixed fragments are shown on separate lines, joined with vbCrLf.
        MessageBox.Show(PReadMsgXml(60283) & vbCrLf & PReadMsgXml(60284), sCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
    Sub PMsgFixedAssetsDepreciation(ByVal sName As String, ByVal dAmt As Decimal) '<<消息>> 固定资产 %1 计提折旧 %2 , %3
        Dim sCaption As String
        sCaption = PReadMsgXml(60267)
        Dim sTxt As String
        ' The name comes first, then the action fragment, the amount, a comma and the shared
        ' closing fragment 60286. The cost-transfer and amortization helpers that follow use the
        ' same layout with different middle fragments (60287, 60288).
        sTxt = sName & PReadMsgXml(60285) & dAmt & "," & PReadMsgXml(60286)
        MessageBox.Show(sTxt, sCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
    Sub PMsgClrBill(ByVal sName As String, ByVal dAmt As Decimal) '<<消息>> 单据 %1 结转成本 %2 , %3
        Dim sCaption As String
        sCaption = PReadMsgXml(60267)
        Dim sTxt As String
        sTxt = sName & PReadMsgXml(60287) & dAmt & "," & PReadMsgXml(60286)
        MessageBox.Show(sTxt, sCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
    Sub PMsgWaitItemAmortize(ByVal sName As String, ByVal dAmt As Decimal) '<<消息>> 待摊费用%1 摊销 %2 , %3
        Dim sCaption As String
        sCaption = PReadMsgXml(60267)
        Dim sTxt As String
        sTxt = sName & PReadMsgXml(60288) & dAmt & "," & PReadMsgXml(60286)
        MessageBox.Show(sTxt, sCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
    Sub PMsgGoodsNotExits(ByVal sGoodsName As String) '<<消息>> 商品 [%1 ] 不存在
        Dim sCaption As String
        sCaption = PReadMsgXml(60267)
        Dim sTxt As String
        ' Unlike the price helpers, there is no space between the closing bracket and the 60468
        ' fragment.
        sTxt = PReadMsgXml(60292) & " [" & sGoodsName & "]" & PReadMsgXml(60468)
        MessageBox.Show(sTxt, sCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
    ''' <summary>
    ''' Despite its prefix, sCanClrQty is a Decimal, so the &amp; operator formats it with the
    ''' current culture inside the brackets.
    ''' </summary>
    Sub PMsgClrGoodsQtyOverTrustQty(ByVal sGoodsName As String, ByVal sCanClrQty As Decimal) '<<消息>> 商品 [%1] 结转的数量超出了委托商仓库可结转的 [%2] , 请重新输入！
        Dim sCaption As String
        sCaption = PReadMsgXml(60267)
        Dim sTxt As String
        sTxt = PReadMsgXml(60290) & " [" & sGoodsName & "] " & PReadMsgXml(60291) & " [" & sCanClrQty & "]," & PReadMsgXml(60286)
        MessageBox.Show(sTxt, sCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
    ''' <summary>
    ''' This method and the next three have identical bodies. The caller's sPriceName decides which
    ''' price the message names, not the choice of method.
    ''' </summary>
    Sub PMsgPointPriceLowerCostPrice(ByVal sGoodsName As String, ByVal sPriceName As String) '<<消息>> 商品 [%1] %2 小于商品成本价，不能小于成本售价销售！
        Dim sCaption As String
        sCaption = PReadMsgXml(60267)
        Dim sTxt As String
        sTxt = PReadMsgXml(60292) & " [" & sGoodsName & "] " & sPriceName & PReadMsgXml(60293)
        MessageBox.Show(sTxt, sCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
    Sub PMsgLowestPriceLowerCostPrice(ByVal sGoodsName As String, ByVal sPriceName As String) '<<消息>> 商品 [%1] %2 小于商品成本价，不能小于成本售价销售！
        Dim sCaption As String
        sCaption = PReadMsgXml(60267)
        Dim sTxt As String
        sTxt = PReadMsgXml(60292) & " [" & sGoodsName & "] " & sPriceName & PReadMsgXml(60293)
        MessageBox.Show(sTxt, sCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
    Sub PMsgSale3PriceLowerCostPrice(ByVal sGoodsName As String, ByVal sPriceName As String) '<<消息>> 商品 [%1] %2 小于商品成本价，不能小于成本售价销售！
        Dim sCaption As String
        sCaption = PReadMsgXml(60267)
        Dim sTxt As String
        sTxt = PReadMsgXml(60292) & " [" & sGoodsName & "] " & sPriceName & PReadMsgXml(60293)
        MessageBox.Show(sTxt, sCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
    Sub PMsgWholePriceLowerCostPrice(ByVal sGoodsName As String, ByVal sPriceName As String) '<<消息>> 商品 [%1] %2 小于商品成本价，不能小于成本售价销售！
        Dim sCaption As String
        sCaption = PReadMsgXml(60267)
        Dim sTxt As String
        sTxt = PReadMsgXml(60292) & " [" & sGoodsName & "] " & sPriceName & PReadMsgXml(60293)
        MessageBox.Show(sTxt, sCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
    ''' <summary>
    ''' The four fixed fragments are stacked on separate lines, joined with vbCrLf.
    ''' </summary>
    Sub PMsgCannotConServerToGetData() '<<消息>>> 由于您无法从服务器上获取数据,以下操作可能有效: 
        Dim sCaption As String
        sCaption = PReadMsgXml(60267)
        Dim sTxt As String
        Dim sTxt1 As String
        Dim sTxt2 As String
        Dim sTxt3 As String
        sTxt = PReadMsgXml(60294)
        sTxt1 = PReadMsgXml(60295)
        sTxt2 = PReadMsgXml(60296)
        sTxt3 = PReadMsgXml(60297)
        MessageBox.Show(sTxt & vbCrLf & sTxt1 & vbCrLf & sTxt2 & vbCrLf & sTxt3, sCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
    Function PMsgAskChkrQtyOverGridQty(ByVal sGoodsName As String) As Boolean '<<消息>> 商品%1 实盘数量超过了当前最大可盘数量，您确认要转成亏盘数量吗? (将当前盘亏数量自动转成盘点数量)
        Dim bIsTure As Boolean = False
        Dim sCaption As String
        sCaption = PReadMsgXml(60267)
        ' Unlike PMsgGoodsNotExits, no brackets or spaces are added around the goods name here.
        If MessageBox.Show(PReadMsgXml(60292) & sGoodsName & PReadMsgXml(60298), sCaption, MessageBoxButtons.YesNo, _
          MessageBoxIcon.Information) = Windows.Forms.DialogResult.Yes Then
            bIsTure = True
        Else
            bIsTure = False
        End If
        Return bIsTure
    End Function
    Sub PMsgOverClientCredit(ByVal dCreditAmt As Decimal) '<<消息>> 客户已超过了信用额度 (信用额度: %1 ) ！
        Dim sCaption As String
        sCaption = PReadMsgXml(60267)
        ' The amount is followed by a literal ")!", so the closing parenthesis comes from code
        ' rather than from the message file.
        MessageBox.Show(PReadMsgXml(60299) & dCreditAmt & ")!", sCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
    Sub PMsgShortLowestPrice(ByVal sGoodsCode As String, ByVal dLowestPrice As Decimal) '<<消息>> 商品 [%1] 浮动折率不足或超过了最低售价(%2),请重输！
        Dim sCaption As String
        sCaption = PReadMsgXml(60267)
        Dim sTxt As String
        ' The lowest price is placed in parentheses and followed by a comma and the shared
        ' fragment 60286. For 9.5 the text contains "(9.5),".
        sTxt = PReadMsgXml(60280) & " [" & sGoodsCode & "] " & PReadMsgXml(60300) & "(" & dLowestPrice & ")," & PReadMsgXml(60286)
        MessageBox.Show(sTxt, sCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
    Sub PMsgAutoBuildBillCount(ByVal iCountID As Integer, ByVal sBillName As String) '<<消息>> 本自动程序运行时, 系统自动审核 %1 张 %2 单据, 请等待...!
        Dim sCaption As String
        sCaption = PReadMsgXml(60267)
        Dim sTxt As String
        ' The Integer count sits between 60301 and 60302, and the bill name comes after 60302.
        sTxt = PReadMsgXml(60301) & iCountID & PReadMsgXml(60302) & sBillName & "! "
        MessageBox.Show(sTxt, sCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
    Sub PMsgAutoBuildBillCount2(ByVal iCountID As String, ByVal sBillName As String) '<<消息>> 本自动程序运行时, 系统自动生成 %1 张 %2 单据, 请等待...!
        Dim sCaption As String
        sCaption = PReadMsgXml(60267)
        Dim sTxt As String
        ' Here the count is a String and the bill name follows it immediately with no looked-up
        ' fragment in between, unlike PMsgAutoBuildBillCount.
        sTxt = PReadMsgXml(60615) & iCountID & sBillName & "! "
        MessageBox.Show(sTxt, sCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
    Sub PShowMsgFrom(ByVal sExplain As String, ByVal sDispTxt As String)
        ' Uses MsgForm instead of MessageBox, so no message lookup is done and no caption is
        ' fetched; both texts are passed through unchanged.
        Dim MyMsgForm As New MsgForm
        MyMsgForm.Show(sExplain, sDispTxt, Nothing)
    End Sub
    Sub PMsgFileNotExit(ByVal sFileName As String)
        Dim sCaption As String
        sCaption = PReadMsgXml(60267)
        Dim sTxt As String
        ' The file name is placed between fragments 60334 and 60335.
        sTxt = PReadMsgXml(60334) & sFileName & PReadMsgXml(60335)
        MessageBox.Show(sTxt, sCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
    Sub PMsgFaileToBuildFile(ByVal sFileName As String)
        Dim sCaption As String
        sCaption = PReadMsgXml(60267)
        Dim sTxt As String
        ' Appends the file name directly after fragment 60380.
        sTxt = PReadMsgXml(60380) & sFileName
        MessageBox.Show(sTxt, sCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
    
    Sub PMsgSoftWareTryExpired(ByVal iUserNum As Integer, ByVal iMachineID As Integer, ByVal sVer As String)
        Dim sCaption As String
        sCaption = PReadMsgXml(60267)
        Dim sTxt As String
        ' The first line is padded with spaces and followed by a blank line. Then the user count,
        ' machine ID and version each appear on their own labelled line.
        sTxt = PReadMsgXml(60231) & "                   " & vbCrLf & vbCrLf & _
                PReadMsgXml(60395) & iUserNum & vbCrLf & PReadMsgXml(60396) & iMachineID & vbCrLf & PReadMsgXml(60397) & sVer
        MessageBox.Show(sTxt, sCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
    Function PMsgChkBillPrice(ByVal sGoodsCode As String, ByVal sPrice As String) As Boolean
        Dim bIsTure As Boolean = False
        Dim sCaption As String
        sCaption = PReadMsgXml(60267)
        ' Uses 60400 as the prefix and the question suffix 60533, which it shares with
        ' PMsgPosMarkAccTip; only a Yes click sets True.
        If MessageBox.Show(PReadMsgXml(60400) & sGoodsCode & PReadMsgXml(60401) & sPrice & PReadMsgXml(60533), sCaption, MessageBoxButtons.YesNo, _
     MessageBoxIcon.Information) = Windows.Forms.DialogResult.Yes Then
            bIsTure = True
        End If
        Return bIsTure
    End Function
    Function PMsgNotContractGoods(ByVal sGoodsCode As String) As Boolean
        Dim bIsTure As Boolean = False
        Dim sCaption As String
        sCaption = PReadMsgXml(60267)
        ' Same layout as PMsgChkBillPrice without a price; fragment 60402 replaces the price part.
        If MessageBox.Show(PReadMsgXml(60400) & sGoodsCode & PReadMsgXml(60402) & PReadMsgXml(60533), sCaption, MessageBoxButtons.YesNo, _
     MessageBoxIcon.Information) = Windows.Forms.DialogResult.Yes Then
            bIsTure = True
        End If
        Return bIsTure
    End Function
    Function PMsgNotBillPriceLowerContractPrice(ByVal sGoodsCode As String, ByVal sPrice As String) As Boolean
        Dim bIsTure As Boolean = False
        Dim sCaption As String
        sCaption = PReadMsgXml(60267)
        ' Differs from PMsgChkBillPrice only in the middle fragment (60403). The following helper
        ' uses 60404.
        If MessageBox.Show(PReadMsgXml(60400) & sGoodsCode & PReadMsgXml(60403) & sPrice & PReadMsgXml(60533), sCaption, MessageBoxButtons.YesNo, _
     MessageBoxIcon.Information) = Windows.Forms.DialogResult.Yes Then
            bIsTure = True
        End If
        Return bIsTure
    End Function
    Function PMsgNotBillPriceLowerInAvgPrice(ByVal sGoodsCode As String, ByVal sPrice As String) As Boolean
        Dim bIsTure As Boolean = False
        Dim sCaption As String
        sCaption = PReadMsgXml(60267)
        If MessageBox.Show(PReadMsgXml(60400) & sGoodsCode & PReadMsgXml(60404) & sPrice & PReadMsgXml(60533), sCaption, MessageBoxButtons.YesNo, _
                                      MessageBoxIcon.Information) = Windows.Forms.DialogResult.Yes Then
            bIsTure = True
        End If
        Return bIsTure
    End Function
    Sub PMsgBuildProfitBill(ByVal sBillType As String, ByVal sBillNumber As String)
        Dim sCaption As String
        sCaption = PReadMsgXml(60267)
        Dim sTxt As String
        ' The bill type and number are separated by one space, sitting between 60301 and 60414.
        sTxt = PReadMsgXml(60301) & sBillType & " " & sBillNumber & PReadMsgXml(60414)
        MessageBox.Show(sTxt, sCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
    Sub PMsgRetBillPriceHighter(ByVal sGoodsCode As String, ByVal dOldPrice As String)
        Dim sCaption As String
        sCaption = PReadMsgXml(60267)
        Dim sTxt As String
        ' The same 60301 prefix as PMsgBuildProfitBill, followed by the goods code, fragment 60416
        ' and the old price, which is a String shown as passed.
        sTxt = PReadMsgXml(60301) & sGoodsCode & PReadMsgXml(60416) & dOldPrice
        MessageBox.Show(sTxt, sCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
    Sub PMsgRetBillQtyHighter(ByVal sGoodsCode As String, ByVal dOldQty As String)
        Dim sCaption As String
        sCaption = PReadMsgXml(60267)
        Dim sTxt As String
        ' Quantity counterpart of PMsgRetBillPriceHighter, using fragment 60417.
        sTxt = PReadMsgXml(60301) & sGoodsCode & PReadMsgXml(60417) & dOldQty
        MessageBox.Show(sTxt, sCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
    Sub PMsgBackupDS(ByVal sDBName As String)
        Dim sCaption As String
        sCaption = PReadMsgXml(60267)
        ' Appends the database name directly after fragment 60456.
        MessageBox.Show(PReadMsgXml(60456) & sDBName, sCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
    Sub PMsgClearDBPeriod(ByVal sCurYearMonth As String)
        Dim sCaption As String
        sCaption = PReadMsgXml(60267)
        ' Uses fragments from the 25000 range rather than the 60000 range; the period text sits
        ' between 25035 and 25036.
        MessageBox.Show(PReadMsgXml(25035) & sCurYearMonth & PReadMsgXml(25036), sCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
    Sub PMsgBarCodeRepeat(ByVal sCode As String)
        Dim sCaption As String
        sCaption = PReadMsgXml(60267)
        ' The code is placed between fragments 60537 and 60538 with no brackets.
        MessageBox.Show(PReadMsgXml(60537) & sCode & PReadMsgXml(60538), sCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
    Sub PMsgDownECData(ByVal sFilePath As String)
        Dim sCaption As String
        sCaption = PReadMsgXml(60267)
        ' Appends the path directly after fragment 60541.
        MessageBox.Show(PReadMsgXml(60541) & sFilePath, sCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
    Sub PMsgFalseToWriteFile(ByVal sFileName As String)
        Dim sCaption As String
        sCaption = PReadMsgXml(60267)
        ' Appends the file name directly after fragment 60160.
        MessageBox.Show(PReadMsgXml(60160) & sFileName, sCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
    Sub PMsgNoLowerDisc(ByVal sDisc As String)
        Dim sCaption As String
        sCaption = PReadMsgXml(60267)
        ' Appends the discount text directly after fragment 60550.
        MessageBox.Show(PReadMsgXml(60550) & sDisc, sCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
    Sub PMsgPosLowestPriceLimit(ByVal sLowestPrice As String)
        Dim sCaption As String
        sCaption = PReadMsgXml(60267)
        ' Appends the lowest-price text directly after fragment 60582.
        MessageBox.Show(PReadMsgXml(60582) & sLowestPrice, sCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
    Sub PMsgChkColorSizeCodeLen(ByVal sCode As String, ByVal iSysLen As Integer)
        Dim sCaption As String
        sCaption = PReadMsgXml(60267)
        ' The Integer length limit is appended last, after the code and fragment 60739.
        MessageBox.Show(PReadMsgXml(60400) & sCode & PReadMsgXml(60739) & iSysLen, sCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
    Function PMsgNameRepeat(ByVal sName As String) As Boolean
        Dim bIsTure As Boolean = False
        Dim sCaption As String
        sCaption = PReadMsgXml(60267)
        ' The name comes first, and No is the default, so pressing Enter returns False.
        If MessageBox.Show(sName & PReadMsgXml(60554), sCaption, MessageBoxButtons.YesNo, _
                                        MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
            bIsTure = True
        Else
            bIsTure = False
        End If
        Return bIsTure
    End Function
    Function PMsgBatchPOSUserGroupPower(ByVal sName As String) As Boolean
        Dim bIsTure As Boolean = False
        Dim sCaption As String
        sCaption = PReadMsgXml(60267)
        ' The message is a fixed literal rather than a looked-up fragment, so it does not follow
        ' the language file; + joins the strings here because all the operands are Strings.
        If MessageBox.Show("本操作将覆盖POS(" + sName + ")所有操作员的权限,是否继续？", sCaption, MessageBoxButtons.YesNo, _
                                        MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
            bIsTure = True
        Else
            bIsTure = False
        End If
        Return bIsTure
    End Function
    Function PMsgBatchUserGroupPower(ByVal sName As String) As Boolean
        Dim bIsTure As Boolean = False
        Dim sCaption As String
        Dim sTxt As String
        sCaption = PReadMsgXml(60267)
        sTxt = PReadMsgXml(60751)
        ' The looked-up counterpart of PMsgBatchPOSUserGroupPower: the name sits between 60751 and
        ' 60752, and No is the default.
        If MessageBox.Show(sTxt + sName + PReadMsgXml(60752), sCaption, MessageBoxButtons.YesNo, _
                                      MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
            bIsTure = True
        Else
            bIsTure = False
        End If
        Return bIsTure
    End Function
    ''' <summary>
    ''' Fills a looked-up template with the current period and the following one. The month wraps at
    ''' 12: year 7, month 12 gives end year 8, month 1, while month 5 gives year 7, month 6.
    ''' </summary>
    Function PMsgCarryToNextMonthByBtn2(ByVal iMsgID As String, ByVal iCurYear As Integer, ByVal iCurMonth As Integer) As Boolean
        '<<消息中有变量>>
        Dim bIsTure As Boolean = False
        Dim sMsg As String
        Dim iYear As Integer
        Dim iMonth As Integer
        Dim iStartYear As Integer
        Dim iStartMonth As Integer
        sMsg = PReadMsgXml(iMsgID)
        Dim sCaption As String = PReadMsgXml(60267)
        iStartYear = iCurYear
        iStartMonth = iCurMonth
        If iCurMonth = 12 Then
            iMonth = 1
            iYear = iCurYear + 1
        Else
            iMonth = iCurMonth + 1
            iYear = iCurYear
        End If
        ' Replaces the literal tokens iStartYear, iEndYear, iStartMonth and iEndMonth in the
        ' template. VB Replace is case-sensitive by default, so tokens with different casing stay
        ' unchanged.
        sMsg = Replace(sMsg, "iStartYear", iStartYear)
        sMsg = Replace(sMsg, "iEndYear", iYear)
        sMsg = Replace(sMsg, "iStartMonth", iStartMonth)
        sMsg = Replace(sMsg, "iEndMonth", iMonth)
        If MessageBox.Show(sMsg, sCaption, MessageBoxButtons.YesNo, _
                                        MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
            bIsTure = True
        Else
            bIsTure = False
        End If
        Return bIsTure
    End Function
    ''' <summary>
    ''' Mirror of PMsgCarryToNextMonthByBtn2 going backwards: year 7, month 1 gives end year 6,
    ''' month 12, and any other month only decrements the month.
    ''' </summary>
    Function PMsgCarryToLastMonthByBtn2(ByVal iMsgID As String, ByVal iCurYear As Integer, ByVal iCurMonth As Integer) As Boolean
        '<<消息中有变量>>
        Dim bIsTure As Boolean = False
        Dim sMsg As String
        Dim iYear As Integer
        Dim iMonth As Integer
        Dim iStartYear As Integer
        Dim iStartMonth As Integer
        sMsg = PReadMsgXml(iMsgID)
        Dim sCaption As String = PReadMsgXml(60267)
        iStartYear = iCurYear
        iStartMonth = iCurMonth
        If iCurMonth = 1 Then
            iMonth = 12
            iYear = iCurYear - 1
        Else
            iMonth = iCurMonth - 1
            iYear = iCurYear
        End If
        sMsg = Replace(sMsg, "iStartYear", iStartYear)
        sMsg = Replace(sMsg, "iEndYear", iYear)
        sMsg = Replace(sMsg, "iStartMonth", iStartMonth)
        sMsg = Replace(sMsg, "iEndMonth", iMonth)
        If MessageBox.Show(sMsg, sCaption, MessageBoxButtons.YesNo, _
                                        MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
            bIsTure = True
        Else
            bIsTure = False
        End If
        Return bIsTure
    End Function
    Sub PMsgByModifyBill(ByVal sBillCode As String)
        Dim sTxt As String
        sTxt = PReadMsgXml(60690)
        Dim sTxt1 As String
        sTxt1 = PReadMsgXml(60691)

        Dim sCaption As String
        sCaption = PReadMsgXml(60267)
        ' The bill code is placed between fragments 60690 and 60691 with no brackets or spaces.
        MessageBox.Show(sTxt & sBillCode & sTxt1, sCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
#End Region

End Class
