' Shows a help screen: a row of link labels, one per entry in the chosen set, above a rich text
' box that shows the selected entry's text, and a strip of glossary terms whose definitions appear
' as tooltips. PAddLblText fills the shared sText table (body, key, title and image-label name per
' row) for one set ID. PAddTitleMenu then turns the rows that pass the menu and permission checks
' into links, PAutoDispose lays them out, and PShowText renders the row whose key matches a
' clicked link. On load, PTermExplain builds the glossary strip from the parallel sTermText and
' sExpailText arrays before the default set is loaded. oMenuDs and oPopedomForm are read inside
' PAddTitleMenu, so a caller has to assign them before the form loads and before each PAddLblText
' call.
Public Partial Class Manual
    Inherits SystemShare.ImeForm
    ''' <summary>
    ''' Glossary terms, one label each in pnlTermExplain; kept index-aligned with sExpailText.
    ''' </summary>
    Dim sTermText() As String
    ''' <summary>
    ''' Definitions shown as tooltips; entry n belongs to the term in sTermText(n).
    ''' </summary>
    Dim sExpailText() As String
    ''' <summary>
    ''' Table shared by PAddLblText, PAddTitleMenu, PShowText and lbltitle_Click. Each row is one
    ''' entry: column 0 is the body text, 1 the key string (numeric, or prefixed with "R" or "T"), 2
    ''' the title, and 3 an image label name or nothing.
    ''' </summary>
    Dim sText(,) As String
    ''' <summary>
    ''' Name of the link currently marked visited. PAutoDispose sets it for the default link and
    ''' lbltitle_Click sets it on each click; it is always looked up by name in pnlTitel.Controls.
    ''' </summary>
    Dim sCtrlName As String
    ''' <summary>
    ''' Called late-bound through PPassByPopedom with a key string, and a False result means that
    ''' row gets no link. It is consulted for every row whose key does not start with "T", so it
    ''' must be assigned before Load runs.
    ''' </summary>
    Public oPopedomForm ''权限投影窗体
    ''' <summary>
    ''' Separator under the link row; recreated by every PAddTitleMenu call and moved by
    ''' PAutoDispose once pnlTitel's height is known.
    ''' </summary>
    Dim lblLine As Label
    Dim bHeight As Boolean
    Dim iFuncID As Integer = 0
    Dim iLine As Integer = 1
    ''' <summary>
    ''' When Nothing, PAddTitleMenu skips the menu lookup. When set, its first table must have a JID
    ''' column, and only keys found there get links.
    ''' </summary>
    Public oMenuDs As DataSet = Nothing
    ''' <summary>
    ''' Builds the glossary strip once, then loads set 85003 as the default content.
    ''' </summary>
    Private Sub Manual_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Call PTermExplain()
        Call PAddLblText(85003)
    End Sub
    ''' <summary>
    ''' Rebuilds the guide for one set ID. It clears the old links and text, fills sText with that
    ''' set's rows, builds the permitted links, and then shows the first link's entry as the
    ''' default.
    ''' </summary>
    Public Sub PAddLblText(ByVal iFunID As Integer)
        iFuncID = iFunID
        ' Returning before anything is cleared leaves the current links, text and sText unchanged
        ' for this ID.
        If iFunID = 85012 Then Return
        '--清空lable1 里的内容 和控件
        lblImg1.Visible = False
        lblImg2.Visible = False
        rtbManual.Text = ""
        ' Disposing a child removes it from pnlTitel.Controls, so walking from the last index down
        ' keeps the remaining indexes valid.
        For iOld As Integer = pnlTitel.Controls.Count - 1 To 0 Step -1
            pnlTitel.Controls(iOld).Dispose()
        Next
        pnlTitel.Controls.Clear()
        ' Any ID not listed below skips every ReDim, so sText keeps the rows of the previous call
        ' and that earlier set is rebuilt into links again.
        Select Case iFunID
            Case 85003
                ' Upper bounds (5, 3) give six rows of four columns. The first bound has to equal
                ' the highest row index assigned below, because PShowText and PAddTitleMenu walk
                ' every row.
                ReDim sText(5, 3)
                sText(0, 0) = "采购订单：" & vbCrLf & vbCrLf & "作为向供应商订货凭证。不会增加应付账和库存账；也不是必须步骤，用户也可以直接开采购开票或入库单。"
                ' Integer keys are stored through implicit conversion, so 1301 becomes the string
                ' "1301"; PShowText compares these strings with the link Tags.
                sText(0, 1) = 1301
                sText(0, 2) = "采购订单"
                sText(1, 0) = "采购开票：" & vbCrLf & vbCrLf & "表示从供应商购进货物，货物的所有权属于本公司。" & vbCrLf & vbCrLf & "短流程和长流程下采购开票的处理有所不同，见下表："
                sText(1, 1) = 1101
                sText(1, 2) = "采购开票"
                ' Column 3 names an image label inside pnlManual that PShowText shows and places
                ' below the text. Rows that never assign it stay Nothing, which VB's string =
                ' treats as equal to "", so those rows show no image.
                sText(1, 3) = "lblImg1"
                sText(2, 0) = "直拨采购：" & vbCrLf & vbCrLf & "表示货物直接从供应商处调往本公司的客户或分店，不进入本公司仓库，但应付账仍由本公司承担。其特点是只增加应付账，不增加本公司的库存账。" & vbCrLf & vbCrLf & "直拨采购与不受业务流程影响，无论是长流程还是短流程，都不会增加单据上业务机构所在仓库的库存账。"
                ' The "R" prefix lets this row share the checked key 1101 with row 1 while keeping
                ' a distinct Tag. PAddTitleMenu strips the prefix only for its checks, and
                ' PShowText matches the full "R1101".
                sText(2, 1) = "R1101"
                sText(2, 2) = "直拨采购"
                sText(3, 0) = "采购退货：" & vbCrLf & vbCrLf & "表示货物因质量或其他原因退回供应商，货物的所有权转移到供应商。" & vbCrLf & vbCrLf & "短流程和长流程下采购退货的处理有所不同，见下表："
                sText(3, 1) = 1299
                sText(3, 2) = "采购退货"
                sText(3, 3) = "lblImg2"
                sText(4, 0) = "采购调价单：" & vbCrLf & vbCrLf & "用于因供应商调价而调整应付账款。如果'同时影响库存成本'打勾，则会影响该机构的库存成本，无需再另外开一张成本调价单处理。否则，要调库存成本时，需再另外开一张【库存】_【成本调价单】。" & vbCrLf & vbCrLf & "单据中的已销量表示在调价时，该种货品的已销售量，它与差价的乘积表示调价收益。" & vbCrLf & vbCrLf & "由于该部分已销量前期已计入相应的销售成本，所以本次对已销量的调价只计入本期收益，不再影响本期的销售成本，只在损益表反映。"
                sText(4, 1) = 1404
                sText(4, 2) = "采购调价单"
                sText(5, 0) = "采购合同：" & vbCrLf & vbCrLf & "处理本公司与供应商之间买卖货品的内容，包括合同编号、签订地点、签订日期、有效期、合同商品、返利方式、条款等。" & vbCrLf & vbCrLf & "返利类型：" & vbCrLf & vbCrLf & "月返：表示在返利期内每月返一次。" & vbCrLf & vbCrLf & "季返：表示在返利期内每季返一次。" & vbCrLf & vbCrLf & "年返：表示在返利期内每年返一次。" & vbCrLf & vbCrLf & "返利方式:" & vbCrLf & vbCrLf & "进货额*百分点：返利额＝返利期的进货额*设定的百分点" & vbCrLf & vbCrLf & "销售额*百分点：返利额＝本供应商供的货品在返利期的销售额*设定的百分点" & vbCrLf & vbCrLf & "进货额*百分点+销售额*百分点：返利额＝以上两种返利之和" & vbCrLf & vbCrLf & "设定了返利标准后，在【结算】__【采购结算单】中的扣减项可计算出符合要求返利。" & vbCrLf & vbCrLf & ""
                sText(5, 1) = 1311
                sText(5, 2) = "采购合同"
            Case 85005
                ReDim sText(6, 3)
                sText(0, 0) = "销售订单：" & vbCrLf & vbCrLf & "处理客户向本公司订货的凭证。主要说明货品、数量、价格、到货日期、到货地点等。本单据不会影响应收账和减少库存账；也不是必须步骤。" & vbCrLf & vbCrLf & "销售订单可实现预收款功能，点击'收款'按钮，可在弹出的窗口中录入预收款。"
                sText(0, 1) = 1302
                sText(0, 2) = "销售订单"
                sText(1, 0) = "销售开票：" & vbCrLf & vbCrLf & "表示销售货物给客户，货物的所有权转移到客户，增加对客户的应收账款。" & vbCrLf & vbCrLf & "本单可实现预收款功能，点击'收款'按钮，可在弹出的窗口中录入预收款。" & vbCrLf & vbCrLf & "本单可实现货运公司代收款功能，点击'收款'按钮右边的‘代收’，系统弹出窗口待录入。" & vbCrLf & vbCrLf & "货运公司表示向客户代为收款的货运(快运)公司；" & vbCrLf & vbCrLf & "代收金额指本次代收的金额，将会据此减少本公司对客户的应收账款，增加对货运(快运)公司的应收账款；" & vbCrLf & vbCrLf & "承担费用指本公司承担的费用，将会增加本公司的支出-运费项目的金额，可在支出汇总账查询到。" & vbCrLf & vbCrLf & "短流程和长流程下销售开票的处理有所不同，见下表：" & vbCrLf & vbCrLf
                sText(1, 1) = 1201
                sText(1, 2) = "销售开票"
                sText(1, 3) = "lblImg3"
                sText(2, 0) = "直拨销售单：" & vbCrLf & vbCrLf & "处理货品直接由总部(或供应商处)发往分部客户、以及负库存销售的情况，该方式主要特点不减少所在仓库的库存，只增加客户的应收账款。分以下几种情况:" & vbCrLf & vbCrLf & "(1) 由总部发货到非独立核算的分部客户：一般由总部开调拨送货单减少总部库存账；分部在确认客户收到货后，由分部开直拨销售单增加分部对客户的应收账款。这样形成'发货在总部，销售在分部'。" & vbCrLf & vbCrLf & "(2) 由总部发货到独立核算的分部客户：一般由总部开内部销售单减少总部库存账和增加对分部的应收账款；分部在确认客户收到货后，由分部开直拨销售单增加分部对客户的的应收账款，同时分部开一张内部采购单增加总部的应付账款。这样形成'发货在总部，销售在分部，总部与分部互相挂账'。" & vbCrLf & vbCrLf & "(3) 由总部的供应商发货到分部客户：一般由总部开直拨采购单增加总部对供应商的应付账款。如果分部是非独立核算，分部在确认客户收到货后，开直拨销售单增加分部的应收账款；如果分部是独立核算，分部在确认客户收到货后，开直拨销售单增加分部对客户的应收账款，同时开内部采购单增加对总部的应付账款，总部开内部销售单增加对分部的应收账款。这样形成'采购在总部，销售在分部，总部与分部互相挂账'。" & vbCrLf & vbCrLf & "直拨销售与不受业务流程影响，无论是长流程还是短流程，都不会减少单据上业务机构所在仓库的库存账。" & vbCrLf & vbCrLf & "为使本期的收入与成本符合配比原则，直拨销售单要求用户输入成本单价，以此作为该部分销售的成本和毛利计算依据。" & vbCrLf & vbCrLf
                sText(2, 1) = "R1201"
                sText(2, 2) = "直拨销售单"
                sText(3, 0) = "销售退货：" & vbCrLf & vbCrLf & "处理客户退货回本公司的业务，货品所有权由客户转移到本公司。短流程和长流程下销售退货的处理有所不同, 见下表"
                sText(3, 1) = 1199
                sText(3, 2) = "销售退货"
                sText(3, 3) = "lblImg4"
                sText(4, 0) = "销售调价单：" & vbCrLf & vbCrLf & "用于因本公司给客户调价而调整应收账款，不处理库存成本调整。"
                sText(4, 1) = 1402
                sText(4, 2) = "销售调价单"
                sText(5, 0) = "报价单：" & vbCrLf & vbCrLf & "处理向客户报价的业务，包括收发件人、传真、主题、付款方式、交货期、货品及其数量单价、条款等。报价单完成后，可由销售合同选择。"
                sText(5, 1) = 1307
                sText(5, 2) = "报价单"
                sText(6, 0) = "销售合同：" & vbCrLf & vbCrLf & "处理本公司与客户之间订立买卖货品的内容，包括合同编号、签订地点、签订日期、有效期、合同商品、返利方式、条款等。" & vbCrLf & vbCrLf & "返利类型:" & vbCrLf & vbCrLf & "月返：表示在返利期内每月返一次。" & vbCrLf & vbCrLf & "季返：表示在返利期内每季返一次。" & vbCrLf & vbCrLf & "年返：表示在返利期内每年返一次。" & vbCrLf & vbCrLf & "返利方式:" & vbCrLf & vbCrLf & "进货额*百分点：返利额＝返利期的进货额*设定的百分点" & vbCrLf & vbCrLf & "销售额*百分点：返利额＝货品在返利期的销售额*设定的百分点" & vbCrLf & vbCrLf & "进货额*百分点+销售额*百分点：返利额＝以上两种返利之和" & vbCrLf & vbCrLf & "设定了返利标准后，在【结算】__【销售结算单】中的扣减项可计算出符合要求返利。" & vbCrLf & vbCrLf & ""
                sText(6, 1) = 1309
                sText(6, 2) = "销售合同"
            Case 85007
                ReDim sText(8, 3)
                sText(0, 0) = "转仓单：" & vbCrLf & vbCrLf & "处理独立核算机构下的仓库之间货品调拨的情况，特点是增加调入机构所属调入仓的库存账，同时减少调出机构所属调出仓的库存。" & vbCrLf & vbCrLf & "即对一笔调拨业务，由一张本地转仓单可完成。" & vbCrLf & vbCrLf & "选择了调出机构后，调入机构只能是下级(或同级)非独立核算机构或以及是上级的独立核算机构。" & vbCrLf & vbCrLf & "两个独立核算机构之间的调货不能用转仓单，需要用内部销售单和内部采购单。"
                sText(0, 1) = 1205
                sText(0, 2) = "转仓单"
                sText(1, 0) = "入库单：" & vbCrLf & vbCrLf & "表示货品验收入库，增加仓库库存。" & vbCrLf & vbCrLf & "用于以下用途：(1) 长流程下的采购入库 (2) 赠品入库 (3) 其他不需挂应付账的入库。 " & vbCrLf & vbCrLf & "入库单的单价可根据机构参数__默认外部采购进价设定的价格。具体请参见【资料】_【自营机构资料】_每个机构的参数设置。" & vbCrLf & vbCrLf & "注：如果要计算库存成本、销售成本，则货品在入库时需要输入单价。系统将根据入库单的单价作为计算成本的依据，而不是以货品资料的成本价作为计算依据(只作参考和调用)。"
                sText(1, 1) = 1102
                sText(1, 2) = "入库单"
                sText(2, 0) = "出库单：" & vbCrLf & vbCrLf & "表示货品出库，减少仓库库存。" & vbCrLf & vbCrLf & "用于以下用途：(1) 长流程下的销售出库 (2) 赠品出库 (3) 其他不需挂应收账的出库。" & vbCrLf & vbCrLf & "开出库单时不用输入单价，由系统在月末结转把单价按计价方法填入。"
                sText(2, 1) = 1202
                sText(2, 2) = "出库单"
                sText(3, 0) = "盘盈单：" & vbCrLf & vbCrLf & "处理因实物数大于账面数，需要调加账面数，使账面数＝实物数。" & vbCrLf & vbCrLf & "盘盈单可以由盘点对比生成(请参考盘点表生成盘盈单)，也可以直接新增输入。" & vbCrLf & vbCrLf & "单价根据机构参数__默认外部采购进价设定的价格得出，作为成本计算依据。"
                sText(3, 1) = 1104
                sText(3, 2) = "盘盈单"
                sText(4, 0) = "盘亏单：" & vbCrLf & vbCrLf & "处理因实物数小于账面数，需要调减账面数，使账面数＝实物数。" & vbCrLf & vbCrLf & "盘亏单可以由盘点对比生成(请参考盘点对比生成盘亏单)，也可以直接新增输入。" & vbCrLf & vbCrLf & "单价不用输入，由系统在月末结转把单价填入。"
                sText(4, 1) = 1204
                sText(4, 2) = "盘亏单"
                sText(5, 0) = "组装单：" & vbCrLf & vbCrLf & "处理把散件组装成套件的业务，套件库存将增加，散件库存将减少。" & vbCrLf & vbCrLf & "套件与散件的关系设置请在【资料】__【货品资料】__【组装关系】完成。" & vbCrLf & vbCrLf & "在本单中，套件仓库是指套件要增加的仓库。 " & vbCrLf & vbCrLf & "选择了套件后，系统自动带出对应的散件，并且输入了套件数量后，自动计算散件的数量。" & vbCrLf & vbCrLf & "可以对散件进行增加或删除，但需要输入散件的仓库。" & vbCrLf & vbCrLf & "如果组装过程中有人工费产生，可在录入人工费，该费用将作为计算套件的成本因素之一。" & vbCrLf & vbCrLf & "套件的单价=（散件的金额合计+人工费）/套件数量；表格的散件单价是作为套件的金额计算依据，散件的出库成本单价由系统自动算出。"
                sText(5, 1) = 1110
                sText(5, 2) = "组装单"
                sText(6, 0) = "拆卸单：" & vbCrLf & vbCrLf & "处理把套件拆成散件的业务，即套件库存将减少，散件库存将增加。" & vbCrLf & vbCrLf & "套件与散件的关系设置请在【资料】__【货品资料】__【组装关系】完成。" & vbCrLf & vbCrLf & "在本单中，套件仓库是指套件要减少的仓库。选择了套件后，系统自动带出对应的散件，并且输入了套件数量后，自动计算散件的数量。" & vbCrLf & vbCrLf & "可以对散件进行增加或删除，但需要输入散件的仓库。" & vbCrLf & vbCrLf & "拆卸单不能输入人工费，如发生人工费，手工计算摊入各散件的单价。" & vbCrLf & vbCrLf & "套件的单价将由系统根据计价方法得出；表格的散件单价需要录入，作为入库计算成本的依据。"
                sText(6, 1) = 1210
                sText(6, 2) = "拆卸单"
                sText(7, 0) = "成本调价单：" & vbCrLf & vbCrLf & "处理因库存单价调整而引起的库存成本变动。" & vbCrLf & vbCrLf & "开出成本调价单后，按调价金额只调整库存成本，不调整应付账款，应付账款需另外开一张采购调价单处理。" & vbCrLf & vbCrLf & "调整金额的计算方法如下：调整金额=(现价-原价)*(现存数量+当期发出数量)"
                sText(7, 1) = 1401
                sText(7, 2) = "成本调价单"
                sText(8, 0) = "盘点：" & vbCrLf & vbCrLf & "盘点流程：" & vbCrLf & vbCrLf & "生成盘点表(锁定某日的账面数) --> 录入实盘数到盘点录入单(关联) --> 盘点对比 --> 生成盘盈盘亏" & vbCrLf & vbCrLf & "(1) 生成盘点表：" & vbCrLf & vbCrLf & "这是盘点的第一步。选定要盘点的仓库和截止日期，然后点击导入按钮，可导入部分分类货品或全部货品。导入的账面数为选定截止日期的账面数。导入的账面数可导出到Excel打印用于实物盘点。" & vbCrLf & vbCrLf & "(2) 盘点录入单：" & vbCrLf & vbCrLf & "这是盘点的第二步。实物数盘点后，在此单录入实盘数。" & vbCrLf & vbCrLf & "本单必须选择盘点表号来关联之前生成好的盘点表，这样才能进行对比。可以多张盘点录入单关联一张盘点表。如果选择了关联盘点表，系统会提示是否导入盘点表的货品，以方便在原盘点表基础上修改即可。" & vbCrLf & vbCrLf & "本单可以导入盘点机的数据，点击导入按钮，系统会弹出窗口选择文本文件位置，如果有不匹配的情况，将弹出不匹配条码的提示窗口。也可按某一分类导入，点击导入按钮的下拉箭头，选择'按分类导入'，选好分类后按确定即可。" & vbCrLf & vbCrLf & "(3) 盘点对比：" & vbCrLf & vbCrLf & "这是盘点中第三步。单击盘点对比，在弹出的查询中输入原盘点表的查询条件，查询出后，双击某行，系统会弹出盘点对比窗口。" & vbCrLf & vbCrLf & "在做这步前，请先确定所有本次的盘点录入单都与对应的盘点表已经关联，如果没有关联的盘点录入单将不会纳入到盘点数量的统计范围" & vbCrLf & vbCrLf & "(4) 生成盘盈、盘亏单：" & vbCrLf & vbCrLf & "这是盘点中第四步。在确定所有盘点录入单都录入无误且与盘点表关联后，需要生成盘盈单和盘亏单来调整账面数。" & vbCrLf & vbCrLf & "上述步骤的盘点表、盘点录入单、盘点对比都不对库存账产生影响。" & vbCrLf & vbCrLf & "点击'盘盈'按钮，系统将对盈亏数量大于0部分生成一张盘盈单，盘盈单的单价在全月一次平均法时取当时的平均价。点击'盘亏按钮，系统将对盈亏数量小于0部分生成一张盘亏单，'盘亏单的单价不需输入，由系统自动算出。生成的盘盈单、盘亏单需要保存才能生效。" & vbCrLf & vbCrLf & ""
                sText(8, 1) = 1407
                sText(8, 2) = "盘点"
            Case 85010
                ReDim sText(7, 3)
                sText(0, 0) = "受托流程：" & vbCrLf & vbCrLf & "代销分两种：一种是买断方式的代销，另一种是收取手续费的代销。本系统的代销处理的是买断的代销方式。"
                ' Keys starting with "T" bypass both the menu lookup and the permission call in
                ' PAddTitleMenu, so these entries get a link whenever their set is loaded.
                sText(0, 1) = "T1006"
                sText(0, 2) = "受托流程"
                sText(0, 3) = "lblImg5"
                sText(1, 0) = "受托入库单：" & vbCrLf & vbCrLf & "处理本公司收到委托单位货品的入库，一方面增加仓库库存，另一方面增加受托代销商品款。" & vbCrLf & vbCrLf & "如果要退回受托品给委托方，开红字的受托入库单。" & vbCrLf & vbCrLf & "可在库存报表__收发存汇总表看到库存数增加，受托代销库存汇总表看到受托代销商品款的增加。"
                sText(1, 1) = 1108
                sText(1, 2) = "受托入库单"
                sText(2, 0) = "受托结算单：" & vbCrLf & vbCrLf & "处理本公司卖出代销品，待结算给委托方，一方面增加应付账款，另一方面减少受托代销商品款。若要付款给委托方，则开【付款单】。受托品的销售开【销售开票】实现。" & vbCrLf & vbCrLf & "开本单时，系统会检查本单上的货品是否在原受托商品范围内。"
                sText(2, 1) = 1109
                sText(2, 2) = "受托结算单"
                sText(3, 0) = "受托调价单：" & vbCrLf & vbCrLf & "处理委托方给本公司的货品调价，只调整代销商品款账(类似于采购调价)。库存的成本价的调整需要另开【成本调价单】来处理。" & vbCrLf & vbCrLf & "开本单时，系统会检查本单上的货品是否在原受托商品范围内。"
                sText(3, 1) = 1405
                sText(3, 2) = "受托调价单"
                sText(4, 0) = "委托流程：" & vbCrLf & vbCrLf & "代销分两种：一种是买断方式的代销，另一种是收取手续费的代销。本系统的代销处理的是买断的代销方式。"
                sText(4, 1) = "T1005"
                sText(4, 2) = "委托流程"
                sText(4, 3) = "lblImg6"
                sText(5, 0) = "委托出库单：" & vbCrLf & vbCrLf & "处理本公司发货给受托单位，一方面减少仓库库存，另一方面增加委托代销商品款。如果收到受托方退回的商品，开红字的委托出库单。 " & vbCrLf & vbCrLf & "可在库存报表__收发存汇总表看到库存数减少，在委托代销库存汇总表看到委托代销商品款的增加。"
                sText(5, 1) = 1208
                sText(5, 2) = "委托出库单"
                sText(6, 0) = "委托结算单：" & vbCrLf & vbCrLf & "处理受托方卖出代销品，待结算给本公司，一方面增加本公司对受托方的应收账款，另一方面减少委托代销商品款。如果收到受托方的付款，开【收款单】。" & vbCrLf & vbCrLf & "开本单时，系统会检查本单上的货品是否在原委托商品范围内。"
                sText(6, 1) = 1209
                sText(6, 2) = "委托结算单"
                sText(7, 0) = "委托调价单：" & vbCrLf & vbCrLf & "处理本公司给受托方的货品调价, 只调整委托代销商品款账(类似于销售调价)。" & vbCrLf & vbCrLf & "开本单时，系统会检查本单上的货品是否在原委托商品范围内。"
                sText(7, 1) = 1406
                sText(7, 2) = "委托调价单"
            Case 85015
                ' Fourteen rows; the first two carry "T" keys and image labels.
                ReDim sText(13, 3)
                sText(0, 0) = "非独立核算机构业务流程（总部----分店）"
                sText(0, 1) = "T003"
                sText(0, 2) = "非独立核算机构业务流程"
                sText(0, 3) = "lblImg7"
                sText(1, 0) = "独立核算机构业务流程（总公司、分公司、加盟分销商、加盟供应商）：" & vbCrLf & vbCrLf & "(1) 业务状况" & vbCrLf & vbCrLf & "业务链:加盟供应商 ---- 总公司 ---- 分公司(或分店) ---- 加盟分销商" & vbCrLf & vbCrLf & "在本系统中，以总公司为中心，上游是供应商，如果该供应商也使用本系统，则将其定义为加盟供应商，在【资料】__【加盟供应商资料】中增加。否则视为外部供应商，在【资料】__【供应商资料】中增加。下游是客户，如果该客户也使用本系统，则将其定义为加盟分销商，在【资料】__【加盟分销商资料】中增加。否则视为外部客户，在【资料】__【客户资料】中增加。" & vbCrLf & vbCrLf & "上述业务链的相互主体之间都可形成业务关系（如采购、销售、收款、付款等），产生往来账(应收应付账)，这些业务可通过本系统的内部采购单、内部付款单、内部销售单、内部收款单等单据处理，并且可通过报表查看它们的应收应付账和业务统计。" & vbCrLf & vbCrLf & "(2) 业务流程" & vbCrLf & vbCrLf & vbCrLf & vbCrLf & vbCrLf & vbCrLf
                sText(1, 1) = "T004"
                sText(1, 2) = "独立核算机构业务流程"
                sText(1, 3) = "lblImg8"
                sText(2, 0) = "手动补货：" & vbCrLf & vbCrLf & "处理下级向上级或同级补货的业务。本单不影响库存，只是一种要货计划。" & vbCrLf & vbCrLf & "申请类型为'发仓库'，表示下级机构或总机构因库存不足时，申请调货给补货机构的仓库，作库存补给。" & vbCrLf & vbCrLf & "申请类型为'发客户'，表示本级机构因库存不足时，向上级或其他机构申请直接发货给补货机构的客户。" & vbCrLf & vbCrLf & "单据中的单价、金额是给上级审核时参考，可以不录入；审核数量默认等于申请数据，在发货时将以审核数量为标准。" & vbCrLf & vbCrLf & "本单是由人工录入补货品种和数量。" & vbCrLf & vbCrLf & "业务流程请参考'非独立核算机构补货流程'。"
                sText(2, 1) = 1303
                sText(2, 2) = "手动补货"
                sText(3, 0) = "自动补货：" & vbCrLf & vbCrLf & "条件" & vbCrLf & vbCrLf & "(1) 设置配送机构：【资料】__【自动配送资料设置】__【参数设置】。" & vbCrLf & vbCrLf & "(2) 设置机构货品的上限和下限：在【资料】__【数据初始化】__【机构存量分析资料】中设置货品的上限和下限。" & vbCrLf & vbCrLf & "(3) 当补货机构现存量 小于 【机构存量分析资料】的库存下限时，执行补货。" & vbCrLf & vbCrLf & "补货量计算方法:" & vbCrLf & vbCrLf & "(1) 按每个机构进行补货，每个机构生成一张补货单。" & vbCrLf & vbCrLf & "(2) 补货量＝上限-现库存-已申请补货未完成数" & vbCrLf & vbCrLf & "    上限指【机构存量分析资料】的库存上限" & vbCrLf & vbCrLf & "    现库存指补货机构在补货时的现存量" & vbCrLf & vbCrLf & "    已申请补货未完成数 = 补货机构补货单总数 - 已执行数（调入单或内部采购单选补货单）" & vbCrLf & vbCrLf & "自动补货功能会生成补货单，可在补货单的查询中查看到。生成后的补货单需要审核后才能被选单。" & vbCrLf & vbCrLf & "业务流程请参考非独立核算机构补货流程。" & vbCrLf & vbCrLf & ""
                sText(3, 1) = 30091
                sText(3, 2) = "自动补货"
                sText(4, 0) = "调拨送货单：" & vbCrLf & vbCrLf & "处理独立核算机构与下级非独立核算机构之间或者属于同一上级的非独立核算机构之间货品调拨__调出的情况。" & vbCrLf & vbCrLf & "特点是只减少调出仓库的库存账，不增加调入仓的库存。即对一笔调拨业务，要分两张单据处理，分别是调出仓开调拨送货单（前半部分），调入仓开调拨收货单（后半部分），本单处理前半部分。" & vbCrLf & vbCrLf & "调拨送货单可通过选单操作：如果服务器参数'使用配货准备单出库'打勾，选单对象为已审核的配货准备单；否则为已审核的补货单。" & vbCrLf & vbCrLf & "当分店收货并开出调拨收货单(关联本张调拨送货单)，可在【报表】__【执行报表】__【调拨送货单执行情况表】查看执行情况。" & vbCrLf & vbCrLf & "业务流程请参考'非独立核算机构补货流程'。"
                sText(4, 1) = 1203
                sText(4, 2) = "调拨送货单"
                sText(5, 0) = "调拨收货单：" & vbCrLf & vbCrLf & "处理独立核算机构与下级非独立核算机构之间或者属于同一上级的非独立核算机构之间货品调拨__调入的情况。" & vbCrLf & vbCrLf & "特点是只增加调入仓库的库存账，不减少调出仓的库存。即对一笔调拨业务，要分两张单据处理，分别是调出仓开调拨送货单（前半部分），调入仓开调拨收货单（后半部分），本单处理后半部分。" & vbCrLf & vbCrLf & "本单可通过选单操作，选单对象为调入机构是本机构的调拨送货单。" & vbCrLf & vbCrLf & "业务流程请参考'非独立核算机构补货流程'。"
                sText(5, 1) = 1103
                sText(5, 2) = "调拨收货单"
                sText(6, 0) = "内部采购单：" & vbCrLf & vbCrLf & "处理独立核算机构之间采购、机构向加盟供应商的采购、加盟分销商向总部的采购等业务。具体如下：" & vbCrLf & vbCrLf & "(1) 总部向加盟供应商采购" & vbCrLf & vbCrLf & "(2) 分公司向总部" & vbCrLf & vbCrLf & "(3) 加盟分销商向总部（分公司）采购" & vbCrLf & vbCrLf & "本单采购类型分为一般采购和直拨采购:" & vbCrLf & vbCrLf & "(1) 一般采购保存后同时增加应付账款和库存账；" & vbCrLf & vbCrLf & "(2) 直拨采购只增加应付账款，而不增加库存账。" & vbCrLf & vbCrLf & "本单的选单对象根据业务机构的机构参数'内部采购单选单对象'决定，可选择如下两种：" & vbCrLf & vbCrLf & "(1) 内部销售单：其他机构对本机构开的内部销售单。" & vbCrLf & vbCrLf & "(2) 补货单或采购订单：本单位自己开的补货单或采购订单。" & vbCrLf & vbCrLf & "如果退货，开负数量的内部采购即可。" & vbCrLf & vbCrLf & "开出本单后，可在【报表】__【分销报表】__【内部应付款总账】、【内部应付款明细账】、【内部采购统计表】等报表查看应付账和数据统计。" & vbCrLf & vbCrLf
                sText(6, 1) = 1106
                sText(6, 2) = "内部采购单"
                sText(7, 0) = "内部付款单：" & vbCrLf & vbCrLf & "处理独立核算机构之间、机构向加盟供应商、加盟分销商向机构的付款业务。具体如下：" & vbCrLf & vbCrLf & "(1) 总部向加盟供应商付款" & vbCrLf & vbCrLf & "(2) 分公司向总部付款" & vbCrLf & vbCrLf & "(3) 加盟分销商向总部（分公司）付款" & vbCrLf & vbCrLf & "如果该笔款项是预付款，在【内部付款单】->付款类型选择'预付款'，在'结算金额'或'折让额'输入付款额，系统自动标识为预付单。" & vbCrLf & vbCrLf & "可按单结算，单击【内部付款单】表格里的按钮，在弹出的查询窗口可选择结算的单据类型(包括内部采购单、补货单、预付单)。如果选取的是预付单，则在该行的'本次结算金额'或'本次折扣额'输入负数，冲回原预付金额。" & vbCrLf & vbCrLf & "可使用多账户结算单, 该项需在服务器参数 ‘使用多账户结算单’这一项选‘是’。实现内部付款单选择多个账户结算。"
                sText(7, 1) = 1507
                sText(7, 2) = "内部付款单"
                sText(8, 0) = "内部销售单：" & vbCrLf & vbCrLf & "处理独立核算机构之间销售、加盟供应商向机构的销售、总部向加盟分销商销售等业务。具体如下：" & vbCrLf & vbCrLf & "(1) 加盟供应商销售给总部" & vbCrLf & vbCrLf & "(2) 总公司向分公司销售" & vbCrLf & vbCrLf & "(3) 总部（分公司）向加盟分销商销售" & vbCrLf & vbCrLf & "本单采购类型分为一般销售和直拨销售:" & vbCrLf & vbCrLf & "(1) 一般销售保存后增加应收账款，减少库存账；" & vbCrLf & vbCrLf & "(2) 直拨销售只增加应收账款，而不减少库存账。" & vbCrLf & vbCrLf & "本单的选单对象根据业务主体的机构参数'内部销售单选单对象'决定，可选择如下两种：" & vbCrLf & vbCrLf & "(1) 补货单：其他机构对本机构且已审核的补货单。" & vbCrLf & vbCrLf & "(2) 内部采购单：其他机构对本机构的内部采购单。" & vbCrLf & vbCrLf & "注:" & vbCrLf & vbCrLf & "(1) 如果退货，开负数量的内部销售单即可。" & vbCrLf & vbCrLf & "(2) 如果单据业务机构是加盟供应商时，应通过权限控制不能开内部采购单。" & vbCrLf & vbCrLf & "(3) 系统已限定加盟分销商不能直接向加盟供应商直接采购，必须经过机构作为中间人。" & vbCrLf & vbCrLf & "开出本单后，可在【报表】__【分销报表】__【内部应收款总账】、【内部应收款明细账】、【内部销售统计表】、【内部销售明细表】等报表查看应收账和数据统计。"
                sText(8, 1) = 1206
                sText(8, 2) = "内部销售单"
                sText(9, 0) = "内部收款单：" & vbCrLf & vbCrLf & "处理独立核算机构之间、加盟供应商向机构、机构向加盟分销商的收款业务。具体如下：" & vbCrLf & vbCrLf & "(1) 加盟供应商向总部收款" & vbCrLf & vbCrLf & "(2) 总部向分公司收款" & vbCrLf & vbCrLf & "(3) 总部（分公司）向加盟分销商收款" & vbCrLf & vbCrLf & "如果该笔款项是预收款，在【内部收款单】->收款类型选择'预收款'，在'结算金额'或'折让额'输入收款额，系统自动标识为预收单。" & vbCrLf & vbCrLf & "可按单结算，单击【内部收款单】表格里的按钮，在弹出的查询窗口可选择结算的单据类型(包括内部销售单、补货单、预收单，并在业务主体的参数’内部收款单选对象‘设置)。如果选取的是预收单，则在该行的’本次结算金额‘或’本次折扣额‘输入负数，冲回原预收金额。" & vbCrLf & vbCrLf & "按多账户结算, 该项需在服务器参数 '使用多账户结算单’这一项选‘是’。则实现收款单选择多个账户结算。" & vbCrLf & vbCrLf & "按货品结算处理，该项需在服务器参数’收款单使用货品结算‘打勾，才可在收款单的表格出现货品结算列。在收款单上先选择单据，点击该行的货品结算列对应按钮。弹出货品结算窗口。"
                sText(9, 1) = 1508
                sText(9, 2) = "内部收款单"
                sText(10, 0) = "销售订单生成补货单：" & vbCrLf & vbCrLf & "本功能近似于‘以销定购’，根据各机构的销售订单来向上级补货，生成各机构的补货单。" & vbCrLf & vbCrLf & "注:" & vbCrLf & vbCrLf & "(1) 查询出的销售订单条件：订单机构是属于该操作员可管机构范围，单据已经审核且未生成过补货单的。" & vbCrLf & vbCrLf & "(2) 只对当前列表选中的销售订单执行生成。" & vbCrLf & vbCrLf & "(3) 一张销售订单对应生成一张补货单。" & vbCrLf & vbCrLf & "(4) 生成的补货单的发货机构是销售订单的机构所属的上级，如无上级则为本身机构。" & vbCrLf & vbCrLf & "(5) 生成的补货单价格取该机构的默认‘默认内部采购进价’所设定的价格。" & vbCrLf & vbCrLf & "(6) 可在补货单查询中查看到自动的补货单。"
                sText(10, 1) = 20042
                sText(10, 2) = "销售订单生成补货单"
                sText(11, 0) = "补货单生成采购订单" & vbCrLf & vbCrLf & "本功能实现根据补货单生成采购订单的功能。使用自动生成的采购订单向供应商订货。" & vbCrLf & vbCrLf & "注:" & vbCrLf & vbCrLf & "(1) 查询出的补货单条件：机构是属于该操作员可管机构范围，已经审核的补货单。" & vbCrLf & vbCrLf & "(2) 系统将把所选的补货单按货品资料里的所属供应商分别生成采购订单，每个供应商一张。如果该供应商是加盟供应商，采购订单的’向加盟供应商采购‘项将打勾。" & vbCrLf & vbCrLf & "(3) 生成的采购订单价格取货品资料的参考成本价。" & vbCrLf & vbCrLf & "(4) 可在采购订单查询中查看到自动生成的采购订单。"
                sText(11, 1) = 20016
                sText(11, 2) = "补货单生成采购订单"
                sText(12, 0) = "加盟供应商确认订量" & vbCrLf & vbCrLf & "本功能应用于总部向加盟供应商下了采购订单后，加盟供应商根据自已库存情况确认是否有足够的货物供应，填写确认量。只有加盟供应商的确认了的采购订单，才可以被内部采购单选择。" & vbCrLf & vbCrLf & "注:" & vbCrLf & vbCrLf & "(1) 查询出的采购订单必须向加盟供应商采购的订单，向一般供应商采购的订单不会查询出来；而且订单中供应商必须是当前操作员可管的加盟供应商。" & vbCrLf & vbCrLf & "(2) 选中某行单据后，按确认后会弹出订单窗口，修改确认量，然后保存单据。"
                sText(12, 1) = 20017
                sText(12, 2) = "加盟供应商确认订量"
                sText(13, 0) = "变价调拨单" & vbCrLf & vbCrLf & "本功能应用于独立核算机构之间的变价调拨。" & vbCrLf & vbCrLf & "调入机构和调出机构只限于性质为独立核算的机构，非独立核算机构不能输入。" & vbCrLf & vbCrLf & "本单的单价是指调入的单价，作为调入机构的成本计算依据之一。" & vbCrLf & vbCrLf & "调入单价与调出机构的当时平均价反映在损益表的变价调拨收入项。" & vbCrLf & vbCrLf & "可以在报表__调拨报表__变价调拨单统计表、变价调拨单明细表查看到调拨的数据。"
                sText(13, 1) = 1216
                sText(13, 2) = "变价调拨单"
            Case 150200
                ReDim sText(1, 3)
                sText(0, 0) = "付款单：" & vbCrLf & vbCrLf & "处理本机构付款给供应商，调整应付账款；可按单结算和非按单结算、及返利等情况。" & vbCrLf & vbCrLf & "(1) 非按单结算处理" & vbCrLf & vbCrLf & "非按单结算表示付给供应商的款项没有界定哪张采购开票、采购退货单、受托待结算清单。在结算金额栏输入数字，如果有返利则在返利栏输入。" & vbCrLf & vbCrLf & "(2) 按单结算处理" & vbCrLf & vbCrLf & "按单结算指根据一张或几张采购开票、采购退货单、受托待结算清单、预付单的金额付款。" & vbCrLf & vbCrLf & "单击单据体的某行的业务单号按钮，在弹出的窗口查询出相应的单据类型，双击浏览窗口中要结算的单据，系统自动把业务单号、单据金额、已结算金额传送到付款单当前行相应内容上。在当前行的本次结算金额和本次折扣额上输入要结算的金额，则单据头的结算金额和折让额自动得出合计数。" & vbCrLf & vbCrLf & "注:" & vbCrLf & vbCrLf & "A.本系统可处理一单多结情况。" & vbCrLf & vbCrLf & "B.业务单号须单击按钮选择，不能以输入业务单号得出。" & vbCrLf & vbCrLf & "C.用户在【报表】__【采购报表】__【供应商单据结算明细表】查询到结算情况。" & vbCrLf & vbCrLf & "(3) 使用多账户结算单" & vbCrLf & vbCrLf & "该项需在服务器参数'使用多账户结算单'这一项，选'是'，则实现付款单选择多个账户结算。" & vbCrLf & vbCrLf & "结算单据时可选择相应的账户和结算方式，输入金额后按【保存】，即会增加该账户的金额，用户在【报表】＿【财务报表】＿【现金银行总账】、【现金银行日记账】可查询账户金额。"
                sText(0, 1) = "1501"
                sText(0, 2) = "付款单"
                sText(1, 0) = "收款单：" & vbCrLf & vbCrLf & "  处理收取客户的货款，减少客户的应收账款，可按单结算和非按单结算、及折让额等情况。" & vbCrLf & vbCrLf & "(1) 非按单结算处理" & vbCrLf & vbCrLf & "非按单结算表示收取客户的款项没有界定哪张销售开票、销售退货单、委托待结算清单，通常收款额是整数。在结算金额栏输入数字，如果有返利或折让额则在返利栏输入。" & vbCrLf & vbCrLf & "(2) 按单结算处理" & vbCrLf & vbCrLf & "按单结算指根据一张或几张销售开票、销售退货单、委托待结算清单的金额收款。" & vbCrLf & vbCrLf & "单击单据体的某行的业务单号按钮，在弹出的窗口查询出相应的单据类型，双击单据浏览窗口中要结算的单据，系统自动把业务单号、单据金额、已结算金额传送到收款单当前行相应内容上。在当前行的本次结算金额和本次折扣额上输入要结算的金额，则单据头的结算金额和折让额自动得出合计数。" & vbCrLf & vbCrLf & "注:" & vbCrLf & vbCrLf & "A.本系统可处理一单多结情况。" & vbCrLf & vbCrLf & "B.业务单号须单击按钮选择，不能以输入业务单号得出。" & vbCrLf & vbCrLf & "C.用户在【报表】__【销售报表】__【客户单据结算明细表】查询到结算情况。" & vbCrLf & vbCrLf & "(3) 使用多账户结算单" & vbCrLf & vbCrLf & " 该项需在服务器参数'使用多账户结算单'这一项，选'是'，则实现收款单选择多个账户结算。" & vbCrLf & vbCrLf & "结算单据时可选择相应的账户和结算方式，输入金额后按【保存】，即会增加该账户的金额，用户在【报表】＿【财务报表】＿【现金银行总账】、【现金银行日记账】可查询账户金额。" & vbCrLf & vbCrLf & "(4) 按货品结算处理" & vbCrLf & vbCrLf & "该项需在服务器参数'收款单使用货品结算'打勾，才可在收款单的表格出现货品结算列。在收款单上先选择单据，点击该行的货品结算列对应按钮，会弹出货品结算窗口。"
                sText(1, 1) = "1502"
                sText(1, 2) = "收款单"
            Case 85021
                ReDim sText(4, 3)
                sText(0, 0) = "收入单：" & vbCrLf & vbCrLf & "处理除销售收入以外其他收入，如废品收入、包装物出售收入等。" & vbCrLf & vbCrLf & "请先在【资料】 __ 【其他资料】 __ 【收支项目】设置了收入类项目。本单只能是最明细项目。" & vbCrLf & vbCrLf & "可以选择相应的结算方式和账户。开出收入单后，会增加该账户的金额，可以查询全公司或各机构的收入汇总账或收入流水账。"
                sText(0, 1) = "1504"
                sText(0, 2) = "收入单"
                sText(1, 0) = "支出单：" & vbCrLf & vbCrLf & "处理除销售成本以外其他支出，如办公费、差旅费、电话费等。" & vbCrLf & vbCrLf & "请先在【资料】__【其他资料】__【收支项目】设置了支出类项目。本单只能是最明细项目。" & vbCrLf & vbCrLf & "可以选择相应的结算方式和账户。开出支出单后，会减少该账户的金额，可以查询全公司或各机构的支出汇总账或支出流水账。"
                sText(1, 1) = "1503"
                sText(1, 2) = "支出单"
                sText(2, 0) = "现金银行单：" & vbCrLf & vbCrLf & "用于记录各机构现金或银行账户的流动情况。本系统的现金银行可处理单独账户的业务、公司内部资金调拨、同一机构内账户之间调拨，可查询到全公司或各机构账户的流水业务和资金余额、在途资金监控。" & vbCrLf & vbCrLf & "本单预设了四种业务类型:"
                ' This body is built by repeated concatenation onto the same cell. Each added part
                ' starts with a blank line, so PShowText sees it as separate lines and indents it.
                sText(2, 0) = sText(2, 0) & vbCrLf & vbCrLf & "内部往来指资金在总公司与分支机构之间或分支机构与分支机构之间的划拨，如总公司拨付费用到办事处、办事处把货款汇回总公司等。非内部往来指资金从外部单位收取或支付给外部单位，如买办公用品、收到货款等。"
                sText(2, 0) = sText(2, 0) & vbCrLf & vbCrLf & "业务类型分为非内部往来_收入、非内部往来_支出、内部往来_收入、内部往来_支出。"
                sText(2, 0) = sText(2, 0) & vbCrLf & vbCrLf & "下面介绍各业务类型的操作: "
                sText(2, 0) = sText(2, 0) & vbCrLf & vbCrLf & "(1) 非内部往来_收入：指该笔款项从外部单位收取，当本单保存后会增加选定账户的余额。 "
                sText(2, 0) = sText(2, 0) & vbCrLf & vbCrLf & "(2) 非内部往来_支出：指该笔款项支付给外部单位，当本单保存后会减少选定账户的余额。"
                sText(2, 0) = sText(2, 0) & vbCrLf & vbCrLf & "(3) 内部往来_收入：指该笔款项由总公司或其他分支机构调入给本机构，当本单保存后会增加选定账户的余额。"
                sText(2, 0) = sText(2, 0) & vbCrLf & vbCrLf & "选定本业务类型后，系统会弹出关联的现金银行单，关联单是由其他机构开出并且是调入本机构的现金银行单。双击选择某一行，系统会把该行的金额传送到当前现金银行单的借方金额，且该借方金额不能修改。"
                sText(2, 0) = sText(2, 0) & vbCrLf & vbCrLf & "(4) 内部往来_支出：指该笔款项调给总公司或其他分支机构，当本单保存后会减少选定账户的余额。"
                sText(2, 0) = sText(2, 0) & vbCrLf & vbCrLf & "选定本业务类型后，系统会显示去向机构(只能是独立核算机构或非独立核算机构)，该项是必选的，以备调入机构在做内部往来_收入时选择。"
                sText(2, 0) = sText(2, 0) & vbCrLf & vbCrLf & "在输入现金银行单，用户可查询到现金银行日记账、资金日报表、在途资金报表等。"
                sText(2, 1) = "1505"
                sText(2, 2) = "现金银行单"
                sText(3, 0) = "转账单：" & vbCrLf & vbCrLf & "用于同一机构内的账户金额转移，同时增减该机构的账户金额。" & vbCrLf & vbCrLf & "注:" & vbCrLf & vbCrLf & "(1) 转入账户和转出账户属于同一机构。" & vbCrLf & vbCrLf & "(2) 保存后，转入账户将增加金额，转出账户将减少金额。"
                sText(3, 1) = "1506"
                sText(3, 2) = "转账单"
                sText(4, 0) = "简易记账单：" & vbCrLf & vbCrLf & "简易记账单处理企业固定资产的购买、折旧、变卖，待摊费用的发生、摊销等业务。这几种业务集合在同一种单处理，根据不同的业务选择来业务类型。" & vbCrLf & vbCrLf & "下面分业务类型介绍:"
                sText(4, 0) = sText(4, 0) & vbCrLf & vbCrLf & "(1) 固定资产购买：处理固定资产因购买而增加的业务。"
                sText(4, 0) = sText(4, 0) & vbCrLf & vbCrLf & "  在表格内输入购买的固定资产，保存后系统会增加表格内所输入的固定资产账面余额。如果是即时付款的，可选择账户，并减少该账户的余额。"
                sText(4, 0) = sText(4, 0) & vbCrLf & vbCrLf & "(2) 固定资产折旧：固定资产在使用过程中会发生磨损，该部分磨损转嫁到商品而形成一种费用。处理固定资产折旧时，会按本次折旧金额冲减固定资产的账面余额。"
                sText(4, 0) = sText(4, 0) & vbCrLf & vbCrLf & "在表格内输入购买的固定资产，系统自动得出该固定资产至开单时的净值，输入金额不能大于净值。"
                sText(4, 0) = sText(4, 0) & vbCrLf & vbCrLf & "(3) 固定资产变卖：处理因销售固定资产收入、净值和差额收入。"
                sText(4, 0) = sText(4, 0) & vbCrLf & vbCrLf & "在表格内输入购买的固定资产，系统自动得出该固定资产至开单时的净值，输入金额(即变卖收入)大于净值，金额与净值的差额计算损益表的营业外收入项；输入金额(即变卖收入)小于净值，金额与净值的差额计算损益表的营业外支出项；并把净值冲平。"
                sText(4, 0) = sText(4, 0) & vbCrLf & vbCrLf & "如果有选择账户，并增加该账户的余额。"
                sText(4, 0) = sText(4, 0) & vbCrLf & vbCrLf & "(4) 待摊费用发生：是指款项已支付，需要在以后各期分摊的费用，如报刊费等。"
                sText(4, 0) = sText(4, 0) & vbCrLf & vbCrLf & "在表格内输入购买的待摊费用，保存后系统会增加表格内所输入的待摊费用账面余额。如果是即时付款的，可选择账户，并减少该账户的余额。"
                sText(4, 0) = sText(4, 0) & vbCrLf & vbCrLf & "(5) 待摊费用摊销：发生待摊费用后，一般在以后各期均摊某项待摊费用的金额，冲减当期的收入。"
                sText(4, 0) = sText(4, 0) & vbCrLf & vbCrLf & "输入待摊项目，并在表格内输入支出项目，保存后系统会减少待摊项目余额和增加支出项目的金额，并反映在损益表的其他支出上。"
                sText(4, 1) = "1601"
                sText(4, 2) = "简易记账单"
        End Select
        ' Links are created only for permitted rows, and PAutoDispose, run inside this call,
        ' records the first link's name in sCtrlName.
        Call PAddTitleMenu(sText)
        ' PAddTitleMenu always adds the heading label and lblLine, so a count above 2 means at
        ' least one link passed the checks. Otherwise the text box gets a notice instead of an
        ' entry.
        If pnlTitel.Controls.Count > 2 Then
            ' sCtrlName names the first link after the heading, provided the first row held at
            ' least two controls, so this marks it and shows its row as the default entry.
            CType(pnlTitel.Controls(sCtrlName), LinkLabel).LinkVisited = True
            Call PShowText(sText, pnlTitel.Controls(sCtrlName).Tag)
        Else : rtbManual.Text = "由于你没有该模块的其中某种单据的新增权限，所以没相应的业务指南。"
        End If
    End Sub
    ''' <summary>
    ''' Renders the first row of sTxt whose key column equals sTag. It hides every pnlManual control
    ''' except rtbManual, shows and places that row's image label if one is named, rewrites the body
    ''' with indentation and bolds the title. If no row matches, the controls are still hidden and
    ''' the text stays as it was.
    ''' </summary>
    Private Sub PShowText(ByVal sTxt(,) As String, ByVal sTag As String)
        Dim j As Integer = 0
        Dim i As Integer
        Dim ctrl As Control
        ' Hiding every other child first keeps the image of a previously shown row from staying
        ' visible next to the new text.
        For Each ctrl In pnlManual.Controls
            Dim strCtrlName As String = ctrl.Name
            Select Case strCtrlName
                Case "rtbManual"
                Case Else : ctrl.Visible = False
            End Select
        Next
        For i = 0 To sTxt.GetLength(0) - 1
            If sTxt(i, 1) = sTag Then
                ' pnlManual.Controls is indexed by name here, so column 3 must match an existing
                ' child's Name exactly.
                If Not sTxt(i, 3) = "" Then pnlManual.Controls(sTxt(i, 3)).Visible = True
                rtbManual.Text = sTxt(i, 0)
                Dim s() As String
                ' Reading Lines splits the body at its line breaks; the text is then cleared and
                ' rebuilt from these pieces.
                ReDim s(rtbManual.Lines.Length - 1)
                s = rtbManual.Lines ''得到sname的所有行
                rtbManual.Text = ""

                ''把表格内的文本快设为空，为后面重新加入做准备
                For j = 0 To s.Length - 1
                    ' Example: a body of "采购订单：", two vbCrLf and "X" gives the lines ["采购订单：", "",
                    ' "X"]. These are rebuilt as a leading blank line, the title, the empty line
                    ' and then "    X", so only lines from index 2 on get the four-space indent.
                    Select Case j
                        Case 0
                            rtbManual.Text = vbCrLf & s(j)
                        Case 1
                            rtbManual.Text = rtbManual.Text & vbCrLf & s(j)
                        Case Else : rtbManual.Text = rtbManual.Text & vbCrLf & "    " & s(j)
                    End Select
                Next
                If Not sTxt(i, 3) = "" Then
                    Dim op As Integer
                    ' Example: a rebuilt body of 10 lines gives (10 + 3) * 14 = 182, so the label
                    ' goes to (46, 182), about 14 pixels per line plus three lines of margin.
                    op = (rtbManual.Lines.Length + 3) * 14 ''自动根据主文本里的行数定位图片的位置
                    CType(pnlManual.Controls(sTxt(i, 3)), Label).Location = New Point(46, op)
                End If
                ' Find selects the first occurrence of the title text, and the next statement
                ' bolds that selection. Bodies here begin with their title, so the bolded text is
                ' normally the heading line.
                Call rtbManual.Find(sTxt(i, 2))
                ''加粗
                rtbManual.SelectionFont = New Font("宋体", 10, FontStyle.Bold)
                ' Returning at the first match means a later row with the same key is never shown.
                Return
            End If
        Next
    End Sub
    ''' <summary>
    ''' Builds the link row in pnlTitel from sTxt: one LinkLabel per row that passes the checks,
    ''' then the heading label and the separator, then a horizontal layout pass.
    ''' </summary>
    Private Sub PAddTitleMenu(ByVal sTxt(,) As String)
        '到时用循环
        Dim i As Integer = 0
        Dim lb As Label
        Dim TitleBak As String = ""
        ' Slots for rows that fail a check stay Nothing and are never added, so link names and
        ' TabIndex values follow the row index and may have gaps.
        Dim TitleMenu(sTxt.GetLength(0) - 1) As LinkLabel
        For i = 0 To sTxt.GetLength(0) - 1
            Dim stmp As String = sTxt(i, 1)
            ' Mid(stmp, 1, 1) is the key's first character. Any key not starting with "T" must
            ' pass the menu lookup (when oMenuDs is set) and the permission call.
            If Mid(stmp, 1, 1) <> "T" Then '去除所有子系统
                ' Stripping the "R" gives the numeric key the checks need, for example "R1201"
                ' becomes "1201"; the link's Tag still keeps the prefix.
                If Mid(stmp, 1, 1) = "R" Then '调拨转仓单的处理
                    stmp = Mid(stmp, 2)
                End If
                If Not oMenuDs Is Nothing Then ''如果主窗口没有传入菜单表则不处理
                    ' CInt needs the remaining key to be numeric. JID is matched against the first
                    ' table of oMenuDs, and a key with no matching row gets no link.
                    Dim drs() As DataRow = oMenuDs.Tables(0).Select("JID=" & CInt(stmp))
                    If drs.Length = 0 Then Continue For ''如果没有菜单则不处理
                End If
                ' Continue For skips creating the link when the permission call returns False.
                If Not oPopedomForm.PPassByPopedom(stmp) Then Continue For
            End If
            TitleMenu(i) = New LinkLabel
            ' & binds more loosely than +, so row 0 is named "lbl2". Its TabIndex of 2 places
            ' links after the heading label, which has TabIndex 1, in PAutoDispose's ordering.
            TitleMenu(i).Name = "lbl" & i + 2
            TitleMenu(i).TabIndex = i + 2
            ' The Tag carries the full key, which lbltitle_Click hands to PShowText to find this
            ' row again.
            TitleMenu(i).Tag = sTxt(i, 1)
            TitleMenu(i).Text = sTxt(i, 2)
            TitleMenu(i).LinkColor = Color.FromArgb(38, 5, 51)
            TitleMenu(i).AutoSize = True
            TitleMenu(i).LinkBehavior = LinkBehavior.NeverUnderline
            TitleMenu(i).Cursor = Cursors.Hand
            Me.pnlTitel.Controls.Add(TitleMenu(i))
            ' All links share lbltitle_Click. They are recreated on each call, after PAddLblText
            ' has disposed the previous ones.
            AddHandler TitleMenu(i).Click, AddressOf lbltitle_Click
        Next

        ' With TabIndex 1 the heading is laid out first in the row, and the later rows of links
        ' start just after it.
        lb = New Label
        lb.Text = "单据类型："
        lb.Name = "lbl1"
        lb.AutoSize = True
        lb.TabIndex = 1
        lb.Tag = "T001"
        Me.pnlTitel.Controls.Add(lb)

        ' TabIndex 55 is above PAutoDispose's limit of 30, so the layout loop leaves lblLine
        ' alone; its final position is set at the end of PAutoDispose from pnlTitel's height.
        lblLine = New Label
        lblLine.BorderStyle = BorderStyle.Fixed3D
        lblLine.Name = "lblTerm"
        lblLine.Size = New System.Drawing.Size(pnlTermExplain.Width, 2)
        lblLine.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        lblLine.TabIndex = 55
        Me.pnlTitel.Controls.Add(lblLine)
        lblLine.Location = New Point(0, 60)

        ' Horizontal flow starting at (10, 15) with 20 pixels between items and the default iNum
        ' of 6.
        PAutoDispose(Me.pnlTitel, 10, 15, 20, 1)

        ''生成文本类型加入panel 并定位

    End Sub
    Private Sub PSetLbl(ByVal olbl As Label)
 
    End Sub
    ''' <summary>
    ''' Moves the visited mark from the link named in sCtrlName to the clicked one and shows its
    ''' row. It then restacks pnlManual vertically so the text box and any image label now visible
    ''' are placed one below the other.
    ''' </summary>
    Private Sub lbltitle_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ''鼠标双击相应的子标题时应该相应改变其状态，显示不同色调，当再单击其他的子标题时，对应的相应子标题色调恢复 
        If Not sCtrlName = "" Then CType(pnlTitel.Controls(sCtrlName), LinkLabel).LinkVisited = False
        ' sender.tag is read late-bound; it holds the row key assigned in PAddTitleMenu.
        Call PShowText(sText, sender.tag)
        CType(pnlTitel.Controls(sender.name), LinkLabel).LinkVisited = True
        sCtrlName = sender.name
        ' Vertical layout from (20, 20) with a 10-pixel gap. It can override the position
        ' PShowText just gave the image label when that label's TabIndex is 30 or less.
        Call PAutoDispose(pnlManual, 20, 20, 10, 0)
    End Sub

    ''' <summary>
    ''' Positions the visible children of oPanel in TabIndex order, either stacked vertically (iWay
    ''' 0) or flowed into rows (iWay 1), using iHeight as the gap in both modes. It first makes
    ''' TabIndex values unique and skips any above 30. As side effects it records sCtrlName, and for
    ''' pnlTitel it resizes pnlTitel and pnlManual. In flow mode the first row holds iNum + 1 items
    ''' and every later row holds iNum.
    ''' </summary>
    Private Sub PAutoDispose(ByVal oPanel As Panel, ByVal iLocationX As Integer, ByVal iLocationY As Integer, ByVal iHeight As Integer, ByVal iWay As Integer, Optional ByVal iNum As Integer = 6)
        ''iLocationX panel的左边距的距离 iLocationY panel上边边距 iHeight 控件之间的间距
        '''用于自动定位控件,对图片lbllinkLable也有效，只是参数有所改变，对于图片能否把图片包含在Lablel里是个关键，下面函数只是添加自动的横向排列

        Dim temp As Integer
        Dim num As Integer
        Dim i As Integer
        ' An empty panel is left untouched, and in that case pnlManual is not resized either.
        If Not oPanel.Controls.Count > 0 Then Return
        ' Wrapped rows start at iNewLocationX. On the first row it becomes the x just after the
        ' first item, so later rows line up after the heading label.
        Dim iNewLocationX As Integer = iLocationX  ''记录第一列的x坐标
        Dim arr(oPanel.Controls.Count - 1) As Integer
        Dim tmeArr(oPanel.Controls.Count - 1) As Integer
        Dim x As Integer, z As Integer
        ' TabIndex 0 is raised to 1 so it cannot collide with the still-empty zero slots of arr.
        For z = 0 To oPanel.Controls.Count - 1
            If oPanel.Controls(z).TabIndex = 0 Then oPanel.Controls(z).TabIndex = 1
            ' Example of the duplicate branch: for TabIndex values 1, 2, 2, the 2 is found at z =
            ' 2. tmeArr becomes [1, 2, 0], which sorts to [0, 1, 2], so the third control is given
            ' TabIndex 3.
            x = Array.IndexOf(arr, oPanel.Controls(z).TabIndex)
            If x < 0 Then
                arr(z) = oPanel.Controls(z).TabIndex
            Else
                Array.Copy(arr, tmeArr, oPanel.Controls.Count - 1)
                Array.Sort(tmeArr)
                arr(z) = tmeArr(oPanel.Controls.Count - 1) + 1
                oPanel.Controls(z).TabIndex = arr(z)
            End If
        Next
        ' After sorting, the loop below visits the keys in ascending TabIndex, which is the
        ' display order.
        Array.Sort(arr)
        Dim iTemp As Integer = 0
        Dim iNewNum As Integer = 0
        For Each i In arr
            ' Skipping keys above 30 is what lets the separator labels (TabIndex 45 and 55) keep
            ' the positions their builders gave them.
            If i > 30 Then Continue For ''限制排序的控件的TaBIndex不能大于30
            For j As Integer = 0 To oPanel.Controls.Count - 1
                ' Controls whose Visible reads False keep their old Location, and the inner loop
                ' stops at the first visible control with the matching TabIndex.
                If oPanel.Controls(j).Visible Then ''隐藏的不管
                    If oPanel.Controls(j).TabIndex = i Then
                        Select Case iWay  ''定位方式 0是纵向 1是横向
                            ' Vertical mode places each control at the running y, then moves y
                            ' down by that control's height plus the gap.
                            Case 0
                                oPanel.Controls(j).Location = New Point(iLocationX, iLocationY)
                                iLocationY += iHeight + oPanel.Controls(j).Height
                            Case 1
                                ''控件超出panel的宽度时则换行
                                If iLocationX + iHeight + oPanel.Controls(j).Width > oPanel.Width Then
                                    ' On width overflow the row restarts at iNewLocationX, 20
                                    ' pixels lower. If this is the first wrap, iNum drops by one,
                                    ' just as with the count-based wrap.
                                    iLocationX = iNewLocationX
                                    iLocationY += 20
                                    iNewNum = 0
                                    If iTemp = 0 Then iNum = iNum - 1
                                    iTemp += 1
                                End If
                                oPanel.Controls(j).Location = New Point(iLocationX, iLocationY)
                                iLocationX += iHeight + oPanel.Controls(j).Width
                                iNewNum += 1
                                Select Case iNewNum
                                    ' iNewNum 1 is the first item of a row. On the first row it
                                    ' fixes iNewLocationX and sets pnlTitel to 37 pixels; every
                                    ' later row adds 20, so three rows give 37 + 20 + 20 = 77.
                                    Case 1
                                        If iTemp = 0 Then
                                            iNewLocationX = iLocationX
                                            If oPanel.Name = "pnlTitel" Then
                                                oPanel.Height = 37
                                            End If
                                        Else
                                            If oPanel.Name = "pnlTitel" Then
                                                oPanel.Height = oPanel.Height + 20
                                            End If
                                        End If
                                    Case 2
                                        If iTemp = 0 Then
                                            ' The second item of the first row is the first link
                                            ' after the heading, and its name becomes the default
                                            ' selection. This also runs when pnlTermExplain is
                                            ' laid out during Load, but the later pnlTitel layout
                                            ' overwrites it.
                                            sCtrlName = oPanel.Controls(j).Name
                                        End If
                                        If iNewNum = iNum + 1 Then '一行有3个控件
                                            iLocationX = iNewLocationX
                                            iLocationY += 20
                                            iNewNum = 0
                                            If iTemp = 0 Then iNum = iNum - 1  ''加0，只调一次，第一行多加一个控件
                                            iTemp += 1 ''用于记录行数
                                        End If

                                    Case Else
                                        ' Example with iNum 6: the first row wraps after its 7th
                                        ' item (the heading plus six links), iNum becomes 5, and
                                        ' each later row wraps after 6 items.
                                        If iNewNum = iNum + 1 Then
                                            iLocationX = iNewLocationX
                                            iLocationY += 20
                                            iNewNum = 0
                                            If iTemp = 0 Then iNum = iNum - 1  ''加0，只调一次，第一行多加一个控件
                                            iTemp += 1 ''用于记录行数
                                        End If
                                End Select
                        End Select
                        Exit For
                    End If
                End If
            Next
        Next
        iLine = 1
        ' For pnlTitel, pnlManual starts at pnlTitel's bottom and takes the height left above
        ' pnlTermExplain, for example 500 - 57 - 60 = 383. lblLine is placed 3 pixels above
        ' pnlTitel's bottom edge.
        If oPanel.Name = "pnlTitel" Then
            pnlManual.Height = Me.Height - pnlTitel.Height - pnlTermExplain.Height
            pnlManual.Location = New Point(pnlManual.Location.X, pnlTitel.Height)
            lblLine.Location = New Point(lblLine.Location.X, pnlTitel.Height - 3)
        End If
    End Sub


    ''' <summary>
    ''' Fills the glossary arrays, then adds one clickable label per term to pnlTermExplain,
    ''' followed by a heading label and a separator line. Finally it shows the panel and flows the
    ''' labels horizontally.
    ''' </summary>
    Private Sub PTermExplain()
        Call PTremAndExpail()
        ' With no terms the panel is left as designed and stays in its initial visibility.
        If Not sTermText.Length > 0 Then Return
        Dim lblTerm(sTermText.Length - 1) As Label
        Dim lblTermName As Label
        'lblTerm 词语解释
        Dim num As Integer
        For num = 0 To sTermText.Length - 1
            lblTerm(num) = New Label
            lblTerm(num).Name = "lblTerm" & (num + 1)
            lblTerm(num).Text = sTermText(num)
            lblTerm(num).ForeColor = Color.FromArgb(38, 5, 51)
            ' Tag holds the 1-based term index, and lbl_Cilck subtracts 1 to read sExpailText, so
            ' both arrays must keep the same order.
            lblTerm(num).Tag = num + 1
            ' Starting at TabIndex 2 orders the terms after the heading label, which has TabIndex
            ' 1.
            lblTerm(num).TabIndex = 2 + num
            lblTerm(num).AutoSize = True
            lblTerm(num).Cursor = Cursors.Hand
            Me.pnlTermExplain.Controls.Add(lblTerm(num))
            AddHandler lblTerm(num).Click, AddressOf lbl_Cilck
            AddHandler lblTerm(num).MouseLeave, AddressOf lbl_MouseLeave
        Next
        lblTermName = New Label
        lblTermName.Text = "词语解释："
        lblTermName.Name = "lblTerm"
        lblTermName.AutoSize = True
        lblTermName.TabIndex = 1
        lblTermName.Tag = "T002"
        Me.pnlTermExplain.Controls.Add(lblTermName)

        Dim lblterm1 As New Label
        lblterm1.BorderStyle = BorderStyle.Fixed3D
        lblterm1.Name = "lblTerm"
        lblterm1.Size = New System.Drawing.Size(pnlTermExplain.Width, 2)
        lblterm1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        ' TabIndex 45 is beyond the layout limit, so this separator stays at (0, 2) across the
        ' panel's top and stretches with it through its anchors.
        lblterm1.TabIndex = 45
        Me.pnlTermExplain.Controls.Add(lblterm1)
        lblterm1.Location = New Point(0, 2)

        Me.pnlTermExplain.Visible = True ''在有词语解释的时候才显示
        ' Horizontal flow from (20, 15) with 10 pixels between terms.
        PAutoDispose(Me.pnlTermExplain, 20, 15, 10, 1)
    End Sub
    ''' <summary>
    ''' Sets the clicked term's tooltip to its definition, found through the label's Tag (Tag 1
    ''' reads sExpailText(0)). The label itself is found in pnlTermExplain by its lblTermN name.
    ''' </summary>
    Private Sub lbl_Cilck(ByVal sender As Object, ByVal e As System.EventArgs)
        ''鼠标点击上的放到那词语解释的tooltip中去
        Me.tipManual.SetToolTip(pnlTermExplain.Controls(sender.name), sExpailText(sender.tag - 1))
    End Sub
    ''' <summary>
    ''' Clearing the tooltip when the pointer leaves means a definition appears only after a click,
    ''' not on plain hover.
    ''' </summary>
    Private Sub lbl_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        ''鼠标放开词语解释时，把tooltip赋为空
        Me.tipManual.SetToolTip(pnlTermExplain.Controls(sender.name), "")
    End Sub

    ''' <summary>
    ''' Handing focus to pnlTermExplain keeps the caret out of the rich text box.
    ''' </summary>
    Private Sub rtbManual_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles rtbManual.GotFocus
        ''进入光标时禁止进入文本
        pnlTermExplain.Focus()
    End Sub
    ''' <summary>
    ''' Fills the two parallel arrays. Index n of sTermText is a term label's text, and index n of
    ''' sExpailText is that label's tooltip.
    ''' </summary>
    Private Sub PTremAndExpail()
        ' An upper bound of 3 gives four slots (0 to 3), and PTermExplain creates one label per
        ' slot, so each slot here becomes a visible term.
        ReDim sTermText(3) ''定义几个词语
        ReDim sExpailText(3) ''定义对词语解释
        sTermText(0) = "机构、机构内部门"
        sExpailText(0) = "本系统的机构是指参与业务运作且需要进行数据统计的机构,如销售部、采购部、分公司、零售店等，" & vbCrLf & "分独立核算机构和非独立核算机构。" & vbCrLf & _
        "机构内部门指从属于某一机构下某个部门，并且不参与业务运作的，如财务部、行政部。" & vbCrLf & "在本系统中，独立核算机构和非独立核算机构可用于全部的单据；机构内部门只用于收入单、支出单。"

        sTermText(1) = "长流程"
        sExpailText(1) = "◆业务特点：" & vbCrLf & "在业务上表现为货品经过仓库流转，其销售部门和货物存放一般不在同一地点。" & vbCrLf & "销售时通常是由销售部门开单后，客户凭单到指定的仓库提货，" & vbCrLf & "仓管员根据销售开票选单生成出库单记库存账；" & vbCrLf & "采购时通常是仓库开入库单，采购部门根据入库单生成采购开票。" & vbCrLf & "◆核算要求：" & vbCrLf & "要求以销售部(采购部)开出的单据只记应收(付)账款，不记库存账；" & vbCrLf & "仓管员开的出(入)库单只记库存账，不记应收账款。" & vbCrLf & "◆设置方法：" & vbCrLf & "在机构参数'销售(采购)开票是否由出(入)库单生成(长短流程)'打勾，开单后该项将不能修改。"

        sTermText(2) = "短流程"
        sExpailText(2) = "◆业务特点：" & vbCrLf & "在业务上表现为货品不经过仓库流转，其销售部门和货物存放一般在同一地点，如门市、专卖店等。" & vbCrLf & "销售时通常是即开单即提货。" & vbCrLf & "◆核算要求：" & vbCrLf & "要求以销售部(采购部)开出的单据既记应收(付)账款，又记库存账。" & vbCrLf & "◆设置方法：" & vbCrLf & "在机构参数'销售(采购)开票是否由出(入)库单生成(长短流程)'不打勾，开单后该项将不能修改。"
        sTermText(3) = "单据类型"
        sExpailText(3) = "分收据、普通票和增值税票。" & vbCrLf & "收据表示单据上的单价不含税，据其计算所得的金额也不含税。" & vbCrLf & "普通票表示单据上的单价含税，据其计算所得的金额也含税，在报表计算毛利时减去税额。" & vbCrLf & "增值税票表示单据上的单价不含税，显示不含税金额、税额、价税合计等列。"
    End Sub
End Class
