' Upgrades an existing SQL Server schema in a fixed sequence. It first adds a goods attribute text
' column to TGoods and fills it. It then redefines goods, stock, purchase, sale, order and
' stock-count views, plus several reporting procedures, so that their colour-name columns read
' that text column. PAfterCreate2011_01_20110115 builds each batch as a string in one local
' variable and hands it to PRunTransCmd before building the next. The column therefore exists and
' holds data before any view that selects TGoods.JGoodsAttribute is altered. Every ALTER needs its
' target view or procedure to exist already in the database.
Partial Public Class AccountSet

#Region "别的版本需要执行的语句-放在这"

    ''' <summary>
    ''' Sends nineteen batches to PRunTransCmd in source order, with no branching or error handling
    ''' of its own. Whether a failed batch stops the later ones depends only on PRunTransCmd. The
    ''' column steps must stay first: SQL Server rejects an ALTER VIEW that names a column the table
    ''' does not have. So moving any view or procedure batch above the ALTER TABLE batch would break
    ''' the run on a database that lacks JGoodsAttribute.
    ''' </summary>
    Private Sub PAfterCreate2011_01_20110115()
        ' Reused for every batch. Each assignment replaces the previous text completely, so no
        ' batch carries over fragments of the one before it. The empty initial value is never
        ' sent.
        Dim m_sTransSQL As String = ""

        ' Adds the column only when TGoods exists and has no JGoodsAttribute column yet. It finds
        ' the column by joining syscolumns to the table's id in sysobjects. Because of this guard,
        ' the batch can run again on an already upgraded database without error. The DEFAULT ''
        ' applies only to rows inserted later that omit the column. The existing rows are cleared
        ' by the next batch.
        m_sTransSQL = "if exists (Select * From sysobjects where name ='TGoods') " & _
                      " If Not Exists (SELECT * FROM syscolumns WHERE name = 'JGoodsAttribute'" & _
                      " and id = (Select id From sysobjects  " & _
                      " where name ='TGoods'))" & _
                      " ALTER TABLE TGoods ADD JGoodsAttribute varchar(50) DEFAULT ''"
        PRunTransCmd(m_sTransSQL)

        ' Sets every existing row to the empty string, so goods with no matching attribute row end
        ' up with '' rather than NULL. This runs before the fill below, so a rerun first wipes
        ' older values and then recomputes them from the current colour ids.
        m_sTransSQL = "UPDATE TGoods SET JGoodsAttribute=''"
        PRunTransCmd(m_sTransSQL)

        ' Copies the attribute class name into JGoodsAttribute for each goods whose JColorID
        ' matches a TGoodsAuxAtt.JID. The WHERE clause repeats the join condition, so rows without
        ' a match are not touched and keep the '' set above. If several TGoodsAuxAtt rows shared
        ' one JID, SQL Server would pick one of them for the update. This join does not filter on
        ' JFunctionID, unlike the lookups in the views below.
        m_sTransSQL = "UPDATE TGoods SET  " & _
                      "  JGoodsAttribute = TGoodsAuxAtt.JClassName" & _
                      " FROM   TGoods " & _
                      " LEFT OUTER JOIN TGoodsAuxAtt " & _
                      " ON  TGoods.JColorID = TGoodsAuxAtt.JID" & _
                      " WHERE  TGoods.JColorID = TGoodsAuxAtt.JID"
        PRunTransCmd(m_sTransSQL)


        ' Redefines the goods picker procedure. It assembles one dynamic batch in @Sql and runs it
        ' with EXEC. @iUseCode = 0 leaves @sSqlcon1 empty; any other value adds a WHERE that drops
        ' goods owning a TMultiUnit row with JDefaultunit = 1. The batch unions base-unit goods
        ' rows (JMultiUnitID = 0, JTransRate = 1) with VMultiUnit rows into temp table #b.
        ' @sVSelectCondition1 is spliced in right after the derived-table alias, so callers pass
        ' it as a full WHERE clause or as an empty string. Each '''' in this VB text becomes ''
        ' inside the stored literal, which is an empty string literal once @Sql executes.
        m_sTransSQL = "ALTER PROC CSelectGoodsByCon                 " & _
                  vbTab & vbTab & "    @sVSelectCondition1 VARCHAR(5000),                 " & _
                  vbTab & vbTab & "    @bDisplayStockQty VARCHAR(20),                 " & _
                  vbTab & vbTab & "    @sVSelectCondition2 VARCHAR(500) = '',                 " & _
                  vbTab & vbTab & "    @iUseCode INT = 0                 " & _
                  vbTab & vbTab & "AS                 " & _
                  vbTab & vbTab & "SET NOCOUNT OFF                 " & _
                  vbTab & vbTab & "DECLARE @sSqlcon1  VARCHAR(5000)                 " & _
                  vbTab & vbTab & "DECLARE @sSqlcon2  VARCHAR(5000)               " & _
                  vbTab & vbTab & "DECLARE @Sql  VARCHAR(8000)               " & _
                  vbTab & vbTab & "IF @iUseCode = 0                 " & _
                  vbTab & vbTab & "    SET @sSqlcon1 = ''                 " & _
                  vbTab & vbTab & "ELSE                 " & _
                  vbTab & vbTab & vbTab & "BEGIN               " & _
                  vbTab & vbTab & vbTab & vbTab & "SET @sSqlcon1 = ' where TGoods.jid not in(select JGoodsID from TMultiUnit where JDefaultunit=1)'                 " & _
                  vbTab & vbTab & vbTab & "END               " & _
                  vbTab & vbTab & "    SET @Sql = 'select * into #b from ( select TGoods.JID,JMultiUnitID=0,JGoodsMarkCode=JGoodsCode,JGoodsCode,                 " & _
                  vbTab & vbTab & "JGoodsName,JModel,JUnit,TGoods.JMemo,TGoods.JPlace,JClassID,JSupClientID,jbrandid,                 " & _
                  vbTab & vbTab & "JEditDeptID,JBarCode,JPointSalePrice,JSale3Price,                 " & _
                  vbTab & vbTab & "JClassName = CASE JClassID WHEN 0 THEN '''' ELSE TBasicsort.JClassName END,                 " & _
                  vbTab & vbTab & "JPriceAttID=isnull(TBasicSort.JPriceAttID,0),JNoUse,JDrawingNumber,TGoods.JPYCode,                 " & _
                  vbTab & vbTab & "JRetailDiscRate,JMinInPrice,JWholeSalePrice,JSale4Price,JRefCostPrice,                " & _
                  vbTab & vbTab & "JSale5Price,JSale6Price,JSale7Price,JMainProductsMark,JShareUse,              " & _
                  vbTab & vbTab & "tgoods.JAuthorisationCode,JTransRate=1,JColorName = ISNULL(JGoodsAttribute, '''')                 " & _
                  vbTab & vbTab & "from TGoods                 " & _
                  vbTab & vbTab & "left outer join TBasicSort on TBasicSort.JID=TGoods.JClassID                 " & _
                  vbTab & vbTab & "LEFT OUTER JOIN (SELECT JID, JClassName FROM TGoodsAuxAtt WHERE JFunctionID = 30020) TGoodsAuxAtt                " & _
                  vbTab & vbTab & "ON TGoodsAuxAtt.JID = TGoods.JColorID                 " & _
                  vbTab & vbTab & "' + @sSqlcon1 + '                 " & _
                  vbTab & vbTab & "union all                 " & _
                  vbTab & vbTab & "select                 " & _
                  vbTab & vbTab & "JID=VMultiUnit.JGoodsID,JMultiUnitID=VMultiUnit.JID,JGoodsMarkCode=VMultiUnit.JBarCode,JGoodsCode,            " & _
                  vbTab & vbTab & "JGoodsName,JModel,JUnit,VMultiUnit.JMemo, VMultiUnit.JPlace,                " & _
                  vbTab & vbTab & "JClassID,JSupClientID,jbrandid,                 " & _
                  vbTab & vbTab & "JEditDeptID,JBarCode,JPointSalePrice,JSale3Price,                 " & _
                  vbTab & vbTab & "JClassName = CASE VMultiUnit.JClassID WHEN 0 THEN '''' ELSE TBasicsort.JClassName END,                 " & _
                  vbTab & vbTab & "JPriceAttID=isnull(TBasicSort.JPriceAttID,0),JNoUse,JDrawingNumber,VMultiUnit.JPYCode,                 " & _
                  vbTab & vbTab & "JRetailDiscRate,JMinInPrice,JWholeSalePrice,JSale4Price,JRefCostPrice,               " & _
                  vbTab & vbTab & "JSale5Price,JSale6Price,JSale7Price ,JMainProductsMark,JShareUse,          " & _
                  vbTab & vbTab & "JAuthorisationCode,JTransRate,JColorName = ISNULL(TGoodsAuxAtt.JClassName, '''')                 " & _
                  vbTab & vbTab & "from VMultiUnit                 " & _
                  vbTab & vbTab & "left outer join TBasicSort on TBasicSort.JID=VMultiUnit.JClassID               " & _
                  vbTab & vbTab & "LEFT OUTER JOIN (SELECT * FROM TGoodsAuxAtt WHERE JFunctionID = 30020) TGoodsAuxAtt                " & _
                  vbTab & vbTab & "ON TGoodsAuxAtt.JID = VMultiUnit.JColorID                 " & _
                  vbTab & vbTab & ") as TGoodsMuilt ' + @sVSelectCondition1 + '                 " & _
                  vbTab & vbTab & "if ' + @bDisplayStockQty + ' = 0                 " & _
                  vbTab & vbTab & "begin select JIsSelected=0,* from #b end                 " & _
                  vbTab & vbTab & "else                 " & _
                  vbTab & vbTab & "select JIsSelected=0,TGoodStockQty.JID,TGoodStockQty.JMultiUnitID,JGoodsMarkCode,JGoodsCode,TGoodStockQty.jplace,              " & _
                  vbTab & vbTab & "JGoodsName,JModel,JUnit,JStockQty =case when JTransRate <>1 then isnull(VGoodsStock.JNowQty, 0)/JTransRate else isnull(VGoodsStock.JNowQty, 0) end,                " & _
                  vbTab & vbTab & "JCanOutQty=case when JTransRate <>1 then isnull(VGoodsStock.JEnsendQty,0)/JTransRate else isnull(VGoodsStock.JEnsendQty,0) end,                 " & _
                  vbTab & vbTab & "TGoodStockQty.JMemo,TGoodStockQty.JClassID,JSupClientID,JPointSalePrice,                 " & _
                  vbTab & vbTab & "JSupClientName = CASE TGoodStockQty.JSupClientID WHEN 0 THEN '''' ELSE TSupClient.JSupClientName END,JBarCode,          " & _
                  vbTab & vbTab & "TGoodStockQty.JClassName,JSale3Price,JPriceAttID,TGoodStockQty.JNoUse,JDrawingNumber,TGoodStockQty.JPYCode,                " & _
                  vbTab & vbTab & "JRetailDiscRate,JMinInPrice,JSale4Price,JWholeSalePrice,JRefCostPrice,jbrandid,               " & _
                  vbTab & vbTab & "JSale5Price,JSale6Price,JSale7Price ,JMainProductsMark,JShareUse,JAuthorisationCode,               " & _
                  vbTab & vbTab & "JTransRate,TGoodStockQty.JStockID, JColorName from               " & _
                  vbTab & vbTab & "(select #b.*,TStock.jid as JStockID from #b,TStock) as TGoodStockQty            " & _
                  vbTab & vbTab & "left outer join TSupClient               " & _
                  vbTab & vbTab & "ON TGoodStockQty.JSupClientID = TSupClient.JID               " & _
                  vbTab & vbTab & "left outer join VGoodsStock                 " & _
                  vbTab & vbTab & "on TGoodStockQty.JID =JGoodsID and TGoodStockQty.JStockID=VGoodsStock.JStockID               " & _
                  vbTab & vbTab & "' + @sVSelectCondition2           " & _
                  vbTab & vbTab & "EXEC (@Sql)  "
        ' @bDisplayStockQty is pasted into the generated IF as raw text, so a caller passing '0'
        ' gets #b unchanged. Any other value cross-joins #b with every TStock row, giving one row
        ' per goods per stock (for example 50 goods and 3 stocks give 150 rows). Each row is then
        ' left-joined to VGoodsStock for that goods and stock. Quantities are divided by
        ' JTransRate when it differs from 1: a JNowQty of 36 at rate 12 shows 3.
        ' @sVSelectCondition2 is appended last, so it must be empty or a complete trailing clause.
        PRunTransCmd(m_sTransSQL)
        ' Redefines the per-goods-per-stock view. The inner FROM tgoods, tstock has no join
        ' condition, so it pairs every goods with every stock. VGoodsStock is then joined on both
        ' stock and goods, and ISNULL turns a missing stock record into 0. JColorName now comes
        ' from JGoodsAttribute, which is why that column is also selected in the inner query.
        ' TMultiunit is joined only on rows with JDefaultUnit = 1. If a goods has two such rows,
        ' it appears twice per stock. If it has none, JMultiunitID is 0, the text falls back to
        ' the goods unit, and JDefaultTransRate is 1.
        m_sTransSQL = "ALTER VIEW VGoodsStockQty    " & _
                vbTab & vbTab & "AS   " & _
                vbTab & vbTab & "SELECT TGoodsStockQty.JID,   " & _
                vbTab & vbTab & "       TGoodsStockQty.JGoodsCode,   " & _
                vbTab & vbTab & "       TGoodsStockQty.JGoodsName,   " & _
                vbTab & vbTab & "       JColorName = ISNULL(TGoodsStockQty.JGoodsAttribute, ''),   " & _
                vbTab & vbTab & "       TGoodsStockQty.JPyCode,   " & _
                vbTab & vbTab & "       TGoodsStockQty.JModel,   " & _
                vbTab & vbTab & "       TGoodsStockQty.JUnit,   " & _
                vbTab & vbTab & "       TGoodsStockQty.JSupplyType,   " & _
                vbTab & vbTab & "       JUseState = CASE TGoodsStockQty.JNoUse   " & _
                vbTab & vbTab & "                        WHEN 0 THEN ''   " & _
                vbTab & vbTab & "                        ELSE '停用'   " & _
                vbTab & vbTab & "                   END,   " & _
                vbTab & vbTab & "       JDeptID = ISNULL(VGoodsStock.JDeptID, 0),   " & _
                vbTab & vbTab & "       JStockID = ISNULL(TStock.JID, 0),   " & _
                vbTab & vbTab & "       JStockQty = ISNULL(VGoodsStock.JNowQty, 0),   " & _
                vbTab & vbTab & "       JCanOutQty = ISNULL(VGoodsStock.JEnsendQty, 0),   " & _
                vbTab & vbTab & "       TGoodsStockQty.JSupClientID,   " & _
                vbTab & vbTab & "       JSupClientName = CASE TGoodsStockQty.JSupClientID   " & _
                vbTab & vbTab & "                             WHEN 0 THEN ''   " & _
                vbTab & vbTab & "                             ELSE TSupClient.JSupClientName   " & _
                vbTab & vbTab & "                        END,   " & _
                vbTab & vbTab & "       TGoodsStockQty.JClassID,   " & _
                vbTab & vbTab & "       JClassName = CASE TGoodsStockQty.JClassID   " & _
                vbTab & vbTab & "                         WHEN 0 THEN ''   " & _
                vbTab & vbTab & "                         ELSE TBasicsort.JClassName   " & _
                vbTab & vbTab & "                    END,   " & _
                vbTab & vbTab & "       TGoodsStockQty.JBarCode,   " & _
                vbTab & vbTab & "       TGoodsStockQty.JPointSalePrice,   " & _
                vbTab & vbTab & "       TGoodsStockQty.JSale3Price,   " & _
                vbTab & vbTab & "       TGoodsStockQty.JSale4Price,   " & _
                vbTab & vbTab & "       TGoodsStockQty.JSale5Price,   " & _
                vbTab & vbTab & "       TGoodsStockQty.JWholesaleprice,   " & _
                vbTab & vbTab & "       TGoodsStockQty.JRefCostPrice,   " & _
                vbTab & vbTab & "       TGoodsStockQty.JMinInPrice,   " & _
                vbTab & vbTab & "       TGoodsStockQty.JMaxInPrice,   " & _
                vbTab & vbTab & "       TGoodsStockQty.JMainProductsMark,   " & _
                vbTab & vbTab & "       TGoodsStockQty.JNoUse,   " & _
                vbTab & vbTab & "       TGoodsStockQty.JQualityPeriod,   " & _
                vbTab & vbTab & "       TGoodsStockQty.JAuthorisationCode,   " & _
                vbTab & vbTab & "       TGoodsStockQty.JDrawingNumber,   " & _
                vbTab & vbTab & "       TGoodsStockQty.JSexID,   " & _
                vbTab & vbTab & "       TGoodsStockQty.JBrandID,   " & _
                vbTab & vbTab & "       JBrandName = ISNULL(TBrand.JClassName, ''),   " & _
                vbTab & vbTab & "       TGoodsStockQty.JSeasonID,   " & _
                vbTab & vbTab & "       JMultiunitID = CASE    " & _
                vbTab & vbTab & "                           WHEN TMultiunit.JGoodsID > 0 THEN TMultiunit.JID  " & _
                vbTab & vbTab & "                           ELSE 0   " & _
                vbTab & vbTab & "                      END,   " & _
                vbTab & vbTab & "       JMultiunitText = CASE    " & _
                vbTab & vbTab & "                             WHEN TMultiunit.JGoodsID > 0 THEN TMultiunit.JUnit   " & _
                vbTab & vbTab & "                             ELSE TGoodsStockQty.JUnit   " & _
                vbTab & vbTab & "                        END,   " & _
                vbTab & vbTab & "       JDefaultTransRate = CASE    " & _
                vbTab & vbTab & "                                WHEN TMultiunit.JDefaultUnit = 1 THEN TMultiunit.JTransRate   " & _
                vbTab & vbTab & "                                ELSE 1   " & _
                vbTab & vbTab & "                           END,   " & _
                vbTab & vbTab & "       TGoodsStockQty.JShareUse,   " & _
                vbTab & vbTab & "       TGoodsStockQty.JEditDeptID, " & _
                vbTab & vbTab & "       TGoodsStockQty.JPlace, " & _
                vbTab & vbTab & "       TGoodsStockQty.JMemo, " & _
                vbTab & vbTab & "       JUseArea = CASE TGoodsStockQty.JShareUse   " & _
                vbTab & vbTab & "                       WHEN 0 THEN '共用货品'   " & _
                vbTab & vbTab & "                       ELSE '指定机构'   " & _
                vbTab & vbTab & "                  END,   " & _
                vbTab & vbTab & "       JEditDeptName = CASE TGoodsStockQty.JEditDeptID   " & _
                vbTab & vbTab & "                            WHEN 0 THEN ''   " & _
                vbTab & vbTab & "                            ELSE a.JClassName   " & _
                vbTab & vbTab & "                       END   " & _
                vbTab & vbTab & "FROM   (   " & _
                vbTab & vbTab & "           SELECT TGoods.JID,   " & _
                vbTab & vbTab & "                  TGoods.JGoodsCode,   " & _
                vbTab & vbTab & "                  TGoods.JGoodsName,   " & _
                vbTab & vbTab & "                  TGoods.JPyCode,   " & _
                vbTab & vbTab & "                  TGoods.JModel,   " & _
                vbTab & vbTab & "                  TGoods.JUnit,   " & _
                vbTab & vbTab & "                  TGoods.JSupClientID,   " & _
                vbTab & vbTab & "                  TGoods.JClassID,   " & _
                vbTab & vbTab & "                  TGoods.JBarCode,   " & _
                vbTab & vbTab & "                  TGoods.JPointSalePrice,   " & _
                vbTab & vbTab & "                  TGoods.JSale3Price,   " & _
                vbTab & vbTab & "                  TGoods.JSale4Price,   " & _
                vbTab & vbTab & "                  TGoods.JSale5Price,   " & _
                vbTab & vbTab & "                  TGoods.JWholesaleprice,   " & _
                vbTab & vbTab & "                  TGoods.JRefCostPrice,   " & _
                vbTab & vbTab & "                  TGoods.JMinInPrice,   " & _
                vbTab & vbTab & "                  TGoods.JMaxInPrice,   " & _
                vbTab & vbTab & "                  TGoods.JMainProductsMark,   " & _
                vbTab & vbTab & "                  TGoods.JSupplyType,   " & _
                vbTab & vbTab & "                  TGoods.JNoUse,   " & _
                vbTab & vbTab & "                  TGoods.JQualityPeriod,   " & _
                vbTab & vbTab & "                  TGoods.JAuthorisationCode,   " & _
                vbTab & vbTab & "                  TGoods.JSex AS JSexID,   " & _
                vbTab & vbTab & "                  TGoods.JBrandID,   " & _
                vbTab & vbTab & "                  TGoods.JSeasonID,   " & _
                vbTab & vbTab & "                  TStock.JID AS JStockID,   " & _
                vbTab & vbTab & "                  TGoods.JDrawingNumber,   " & _
                vbTab & vbTab & "                  TGoods.JShareUse,   " & _
                vbTab & vbTab & "                  TGoods.JEditDeptID,   " & _
                vbTab & vbTab & "                  TGoods.JColorID, " & _
                vbTab & vbTab & "                  TGoods.JPlace, " & _
                vbTab & vbTab & "                  TGoods.JMemo, " & _
                vbTab & vbTab & "                  TGoods.JGoodsAttribute " & _
                vbTab & vbTab & "           FROM   tgoods,   " & _
                vbTab & vbTab & "                  tstock   " & _
                vbTab & vbTab & "       ) AS TGoodsStockQty   " & _
                vbTab & vbTab & "       LEFT OUTER JOIN TBasicsort   " & _
                vbTab & vbTab & "            ON  TGoodsStockQty.JClassID = TBasicsort.JID   " & _
                vbTab & vbTab & "       LEFT OUTER JOIN TStock   " & _
                vbTab & vbTab & "            ON  TGoodsStockQty.JStockID = TStock.JID   " & _
                vbTab & vbTab & "       LEFT OUTER JOIN TSupClient   " & _
                vbTab & vbTab & "            ON  TGoodsStockQty.JSupClientID = TSupClient.JID   " & _
                vbTab & vbTab & "       LEFT OUTER JOIN VGoodsStock   " & _
                vbTab & vbTab & "            ON  TGoodsStockQty.JStockID = VGoodsStock.JStockID   " & _
                vbTab & vbTab & "            AND TGoodsStockQty.JID = VGoodsStock.JGoodsID   " & _
                vbTab & vbTab & "       LEFT OUTER JOIN TBrand   " & _
                vbTab & vbTab & "            ON  TGoodsStockQty.JBrandID = TBrand.JID   " & _
                vbTab & vbTab & "       LEFT OUTER JOIN TMultiunit   " & _
                vbTab & vbTab & "            ON  TGoodsStockQty.JID = TMultiunit.JGoodsID   " & _
                vbTab & vbTab & "            AND JDefaultUnit = 1   " & _
                vbTab & vbTab & "       LEFT OUTER JOIN TDepartment a   " & _
                vbTab & vbTab & "            ON  a.JID = TGoodsStockQty.JEditDeptID   "
        ' The comparison TMultiunit.JGoodsID > 0 is unknown when the left join found no row, so
        ' the CASE expressions above take their ELSE branch. That is how goods without a default
        ' multi-unit get a 0 id and their own JUnit.
        PRunTransCmd(m_sTransSQL)

        ' Redefines the goods master view. JSupClientName depends on JSupplyType. For 0 it takes
        ' the TSupClient name; for 1 it takes the TDepartment name joined on the same
        ' JSupClientID. Any other type gives NULL, because the inner CASE has no ELSE, while a
        ' JSupClientID of 0 gives ''. JColorName is ISNULL(JGoodsAttribute, ''). The TGoodsAuxAtt
        ' subquery filtered on JFunctionID = 30020 is still joined but no longer feeds that
        ' column. JSex, JWeigh, JChangePrice, JNoUse and JShareUse are each turned into fixed
        ' display texts by value. JPriceAttID defaults to 0 when the goods has no class row.
        m_sTransSQL = "ALTER VIEW VGoods AS SELECT TGoods.JID,        TGoods.JGoodsCode,        TGoods.JGoodsName,        TGoods.JPyCode,        TGoods.JModel,        TGoods.JUnit,        TGoods.JSupClientID," & _
                "        JSupClientName = CASE TGoods.JSupClientID                              WHEN 0 THEN ''                              ELSE CASE                                         WHEN TGoods.JSupplyType = 0 THEN TSupClient.JSupClientName                                        WHEN TGoods.JSupplyType = 1 THEN TDepartment.JClassName                                   END                         END," & _
                "        TGoods.JClassID,        JClassName = CASE TGoods.JClassID                          WHEN 0 THEN ''                          ELSE TBasicsort.JClassName                     END,        JPriceAttID = ISNULL(TBasicsort.JPriceAttID, 0)," & _
                "        TGoods.JBarCode,        JColorName = ISNULL(TGoods.JGoodsAttribute, ''),        TGoods.JPointSalePrice,        TGoods.JSale3Price,        TGoods.JSale4Price,        TGoods.JSale5Price,        TGoods.JSale6Price,        TGoods.JSale7Price," & _
                "        TGoods.JWholeSalePrice,        TGoods.JRefCostPrice,        TGoods.JMinInPrice,        TGoods.JClrPrice,        TGoods.JMaxInPrice,        TGoods.JMainProductsMark,        TGoods.JNoUse,        TGoods.JSupplyType,        TGoods.JPurchPeriod," & _
                "        TGoods.JAuxClassID1,        JAuxClassName1 = ISNULL(TAuxClass1.JClassName, ''),        TGoods.JAuxClassID2,        JAuxClassName2 = ISNULL(TAuxClass2.JClassName, ''),        TGoods.JPlace,        TGoods.JMemo,        TGoods.JBrandID," & _
                "        JBrandName = ISNULL(TBrand.JClassName, ''),        TGoods.JSeasonID,        JSeasonName = ISNULL(TClothingSeason.JClassName, ''),        JSexID = TGoods.JSex," & _
                "        JSex = CASE TGoods.JSex                    WHEN 0 THEN '男'                    WHEN 1 THEN '女'                    ELSE '不区分'               END," & _
                "        JUseState = CASE TGoods.JNoUse                         WHEN 0 THEN ''                         ELSE '停用'                    END,        TGoods.JQualityPeriod,        TGoods.JAuthorisationCode,        TGoods.JUseAuxID,        TGoods.JTaxRate,        TGoods.JDrawingNumber,        TGoods.JWeigh," & _
                "        JWeighName = CASE TGoods.JWeigh                          WHEN 0 THEN '否'                          WHEN 1 THEN '是'                          ELSE ''                     END,        TGoods.JChangePrice," & _
                "        JChangePriceName = CASE TGoods.JChangePrice                                WHEN 0 THEN '否'                                WHEN 1 THEN '是'                                ELSE ''                           END,        TGoods.JRetailDiscRate,        TGoods.JTotalUseQty," & _
                "        JMultiunitID = CASE                             WHEN TMultiunit.JGoodsID > 0 THEN TMultiunit.JID                            ELSE 0                       END," & _
                "        JMultiunitText = CASE                               WHEN TMultiunit.JGoodsID > 0 THEN TMultiunit.JUnit                              ELSE TGoods.JUnit                         END," & _
                "        JDefaultTransRate = CASE                                  WHEN TMultiunit.JDefaultUnit = 1 THEN TMultiunit.JTransRate                                 ELSE 1                            END,        TGoods.JPosIntegral,        TGoods.JShareUse,        TGoods.JEditDeptID," & _
                "        JUseArea = CASE TGoods.JShareUse                        WHEN 0 THEN '共用货品'                        ELSE '指定机构'                   END," & _
                "        JEditDeptName = CASE TGoods.JEditDeptID                             WHEN 0 THEN ''                             ELSE a.JClassName                        END FROM   TGoods" & _
                "        LEFT OUTER JOIN TBasicsort             ON  TGoods.JClassID = TBasicsort.JID        LEFT OUTER JOIN TSupClient             ON  TGoods.JSupClientID = TSupClient.JID        LEFT OUTER JOIN TDepartment             ON  TGoods.JSupClientID = TDepartment.JID" & _
                "        LEFT OUTER JOIN TBrand             ON  TGoods.JBrandID = TBrand.JID        LEFT OUTER JOIN TClothingSeason             ON  TGoods.JSeasonID = TClothingSeason.JID        LEFT OUTER JOIN TAuxClass AS TAuxClass1             ON  TGoods.JAuxClassID1 = TAuxClass1.JID" & _
                "        LEFT OUTER JOIN (                 SELECT JID,                        JClassName                 FROM   TGoodsAuxAtt                 WHERE  JFunctionID = 30020             ) AS TGoodsAuxAtt             ON  TGoods.JColorID = TGoodsAuxAtt.JID" & _
                "        LEFT OUTER JOIN TAuxClass AS TAuxClass2             ON  TGoods.JAuxClassID2 = TAuxClass2.JID        LEFT OUTER JOIN TMultiunit             ON  TGoods.JID = TMultiunit.JGoodsID             AND JDefaultUnit = 1        LEFT OUTER JOIN TDepartment a             ON  a.JID = TGoods.JEditDeptID "
        ' VGoods is altered after VGoodsStockQty, and neither definition reads the other, so the
        ' order of these two batches can be swapped. Both must still come after the column is
        ' added.
        PRunTransCmd(m_sTransSQL)

        ' Redefines the purchase detail view as a UNION ALL of two row sources. The first is stock
        ' bill lines of types 1101, 1299, 1106 and 1109 with JUseID >= 0. The second is adjustment
        ' bill lines of type 1404, which bring an amount but zero quantity and zero tax. A
        ' multi-unit line converts quantity to base units: 3 at JTransRate 12 gives JGridQty 36,
        ' while JMultiQty keeps 3. Tax is split out of the gross amount. A JGridAmt of 117 at rate
        ' 0.17 rounds to 100 net, so JPurchaseTax is 17. A shared fee of 5 then makes JPurchaseAmt
        ' 105.
        m_sTransSQL = "ALTER VIEW VPurchaseStatus AS SELECT TPurchaseStatus.JID,        TPurchaseStatus.JBillDate,        TPurchaseStatus.JBillCode,        TPurchaseStatus.JBillType,        TPurchaseStatus.JGridType,        TPurchaseStatus.JRedkey,        TPurchaseStatus.JDeptID," & _
                "        TGoods.JBarCode,        ISNULL(TGoods.JPointSalePrice, 0) AS JPointSalePrice,        ISNULL(TGoodsPrice.JPointSalePrice, 0) AS JDeptPrice," & _
                "        JDeptCode = CASE TPurchaseStatus.JDeptID                         WHEN 0 THEN ''                         ELSE TDepartment.JClassCode                    END," & _
                "        JDeptName = CASE TPurchaseStatus.JDeptID                         WHEN 0 THEN ''                         ELSE TDepartment.JClassName                    END,        TPurchaseStatus.JSecondDeptID," & _
                "        JSecondDeptCode = CASE TPurchaseStatus.JSecondDeptID                               WHEN 0 THEN ''                               ELSE TSecondDepartment.JClassCode                          END," & _
                "        JSecondDeptName = CASE TPurchaseStatus.JSecondDeptID                               WHEN 0 THEN ''                               ELSE TSecondDepartment.JClassName                          END,        JHandleID = ISNULL(TPurchaseStatus.JHandleID, 0)," & _
                "        JHandleCode = CASE ISNULL(TPurchaseStatus.JHandleID, 0)                           WHEN 0 THEN ''                           ELSE TEmployee.JEmpCode                      END," & _
                "        JHandleName = CASE ISNULL(TPurchaseStatus.JHandleID, 0)                           WHEN 0 THEN ''                           ELSE TEmployee.JEmpName                      END,        JAreaID = ISNULL(TSupClient.JAreaID, 0)," & _
                "        JAreaCode = CASE ISNULL(TSupClient.JAreaID, 0)                         WHEN 0 THEN ''                         ELSE TBasicSort.JClassCode                    END," & _
                "        JAreaName = CASE ISNULL(TSupClient.JAreaID, 0)                         WHEN 0 THEN ''                         ELSE TBasicSort.JClassName                    END,        JSupClientClassID = ISNULL(TSupClient.JClassID, 0),        JSupClientID = ISNULL(TPurchaseStatus.JSupClientID, 0)," & _
                "        JSupClientCode = CASE ISNULL(TPurchaseStatus.JSupClientID, 0)                              WHEN 0 THEN ''                              ELSE TSupClient.JSupClientCode                         END," & _
                "        JSupClientName = CASE ISNULL(TPurchaseStatus.JSupClientID, 0)                              WHEN 0 THEN ''                              ELSE TSupClient.JSupClientName                         END,        JClassID = ISNULL(TGoods.JClassID, 0),        JGoodsID = ISNULL(TPurchaseStatus.JGoodsID, 0)," & _
                "        JGoodsCode = CASE ISNULL(TPurchaseStatus.JGoodsID, 0)                          WHEN 0 THEN ''                          ELSE TGoods.JGoodsCode                     END," & _
                "        JGoodsName = CASE ISNULL(TPurchaseStatus.JGoodsID, 0)                          WHEN 0 THEN ''                          ELSE TGoods.JGoodsName                     END,        JColorID = ISNULL(TGoods.JColorID, 0),        JColorName =  TGoods.JGoodsAttribute ,       JBillColorName," & _
                "        JModel = CASE ISNULL(TPurchaseStatus.JGoodsID, 0)                      WHEN 0 THEN ''                      ELSE TGoods.JModel                 END," & _
                "        JUnit = CASE ISNULL(TPurchaseStatus.JGoodsID, 0)                     WHEN 0 THEN ''                     ELSE TGoods.JUnit                END,        JSupplierID = ISNULL(TGoods.JSupClientID, 0)," & _
                "        JSupplierCode = CASE ISNULL(TGoods.JSupClientID, 0)                             WHEN 0 THEN ''                             ELSE TSupClient2.JSupClientCode                        END," & _
                "        JSupplierName = CASE ISNULL(TGoods.JSupClientID, 0)                             WHEN 0 THEN ''                             ELSE TSupClient2.JSupClientName                        END," & _
                "        JBrandID = CASE ISNULL(TPurchaseStatus.JGoodsID, 0)                        WHEN 0 THEN ''                        ELSE TGoods.JBrandID                   END,        JPurchaseQty = ISNULL(TPurchaseStatus.JGridQty, 0)," & _
                "        JPurchasePrice = CASE JGridQty                              WHEN 0.0 THEN 0.0                              ELSE JPurchaseAmt / JGridQty                         END,        TPurchaseStatus.JMultiQty," & _
                "        JMultiPrice = CASE JMultiQty                           WHEN 0 THEN 0                           ELSE JPurchaseAmt / JMultiQty                      END," & _
                "        JPurchaseAmt = ISNULL(TPurchaseStatus.JPurchaseAmt, 0),        JTaxAmt = ISNULL(TPurchaseStatus.JPurchaseTax, 0),        JGridAmt = ISNULL(TPurchaseStatus.JGridAmt, 0),        JPurchaseTax,        TPurchaseStatus.JMemo,        JStockID,        JPurchSaleMethod,        JPurchSaleMethodName FROM   (" & _
                "            SELECT TStockIOBill.JID,                   TStockIOBill.JBillDate,                   TStockIOBill.JBillCode,                   TStockIOBill.JBillType,                   JGridType,                   TStockIOBill.JRedkey,                   TStockIOBill.JDeptID," & _
                "                   TStockIOBill.JSecondDeptID,                   TStockIOBill.JHandleID,                   TStockIOBill.JSupClientID,                   TStockIOGrid.JGoodsID,                   JBillColorName=JColorName," & _
                "                   JGridQty = CASE                                    WHEN JMultiUnitID > 0 THEN JGridQty * JTransRate                                   ELSE JGridQty                              END," & _
                "                   JMultiQty = JGridQty,                   TStockIOGrid.JMultiUnitText,                   JGridAmt = TStockIOGrid.JGridAmt + TStockIOGrid.JSharedFeeAmt," & _
                "                   JPurchaseAmt = ROUND(TStockIOGrid.JGridAmt / (1 + TStockIOGrid.JTaxRate), 2) + TStockIOGrid.JSharedFeeAmt,                   JPurchaseTax = TStockIOGrid.JGridAmt - ROUND(TStockIOGrid.JGridAmt / (1 + TStockIOGrid.JTaxRate), 2)," & _
                "                   TStockIOGrid.JMemo,                   TStockIOBill.JStockID,                   TStockIOBill.JPurchSaleMethod,                   JPurchSaleMethodName = ISNULL(TPurchSaleMethod.JClassName, '')            FROM   TStockIOBill" & _
                "                   LEFT OUTER JOIN TPurchSaleMethod                        ON  TPurchSaleMethod.JID = TStockIOBill.JPurchSaleMethod                   LEFT OUTER JOIN TStockIOGrid                        ON  TStockIOGrid.JBillID = TStockIOBill.JID" & _
                "            WHERE  TStockIOBill.JUseID >= 0                   AND TStockIOBill.JBillType IN (1101, 1299, 1106, 1109)            UNION ALL" & _
                "            SELECT TAdjBill.JID,                   TAdjBill.JBillDate,                   TAdjBill.JBillCode,                   TAdjBill.JBillType,                   JGridType = 0,                   JRedkey = 0,                   TAdjBill.JDeptID,                   JSecondDeptID = 0," & _
                "                   TAdjBill.JHandleID,                   TAdjBill.JSupClientID,                   TAdjGrid.JGoodsID,                   JBillColorName='',                   JGridQty = 0.0,                   JMultiQty = 0.0,                   TAdjGrid.JMultiUnitText,                   JGridAmt," & _
                "                   JGridAmt AS JPurchaseAmt,                   JPurchaseTax = 0.0,                   JMemo = '',                   TAdjBill.JStockID,                   JPurchSaleMethod = 0,                   JPurchSaleMethodName = '采购调价单'            FROM   TAdjBill" & _
                "                   LEFT OUTER JOIN TAdjGrid                        ON  TAdjGrid.JBillID = TAdjBill.JID            WHERE  TAdjBill.JUseID >= 0                   AND TAdjBill.JBillType = 1404        ) AS TPurchaseStatus" & _
                "        LEFT OUTER JOIN TDepartment             ON  TPurchaseStatus.JDeptID = TDepartment.JID        LEFT OUTER JOIN TDepartment AS TSecondDepartment             ON  TPurchaseStatus.JSecondDeptID = TSecondDepartment.JID" & _
                "        LEFT OUTER JOIN TGoods             ON  TPurchaseStatus.JGoodsID = TGoods.JID        LEFT OUTER JOIN (SELECT * FROM TGoodsAuxAtt WHERE JFunctionID = 30020) as TGoodsAuxAtt             ON TGoodsAuxAtt.JID = TGoods.JColorID" & _
                "        LEFT OUTER JOIN TSupClient             ON  TPurchaseStatus.JSupClientID = TSupClient.JID        LEFT OUTER JOIN TSupClient AS TSupClient2             ON  TGoods.JSupClientID = TSupClient2.JID" & _
                "        LEFT OUTER JOIN TEmployee             ON  TPurchaseStatus.JHandleID = TEmployee.JID        LEFT OUTER JOIN TBasicSort             ON  TSupClient.JAreaID = TBasicSort.JID" & _
                "        LEFT OUTER JOIN TGoodsPrice             ON  (                     TPurchaseStatus.JGoodsID = TGoodsPrice.JGoodsID                     AND TPurchaseStatus.JDeptID = TGoodsPrice.JDeptID             ) "
        ' Outer prices divide JPurchaseAmt by the converted quantity, so the example line gives
        ' JPurchasePrice 105/36 and JMultiPrice 105/3. Both CASE expressions return 0 when the
        ' divisor is 0, which covers every adjustment row. JColorName here is
        ' TGoods.JGoodsAttribute without ISNULL, so it is NULL when the goods has no attribute or
        ' no TGoods row. JBillColorName keeps the text stored on the grid line. TGoodsPrice is
        ' matched on goods and department to give JDeptPrice, which is 0 when there is no match.
        PRunTransCmd(m_sTransSQL)

        ' Redefines the sale order detail view over TOrderBill types 1301 and 1302 where JUseID is
        ' not -1. The TOrderGrid subquery converts each multi-unit line to base units before the
        ' outer query sees it. Quantity is multiplied by JTransRate, and price is divided by it
        ' only when the rate is positive. For example, 2 dozen at 24 with rate 12 becomes 24 units
        ' at 2. JTaxOrderPrice then adds tax to that base price: 2 at rate 0.17 gives 2.34, and a
        ' zero rate keeps the plain price.
        m_sTransSQL = "ALTER VIEW VSaleOrderStatus   " & _
                vbTab & vbTab & "AS   " & _
                vbTab & vbTab & "SELECT TmpSaleOrderStatus.JID,   " & _
                vbTab & vbTab & "       TmpSaleOrderStatus.JGridID,   " & _
                vbTab & vbTab & "       TmpSaleOrderStatus.JBillDate,   " & _
                vbTab & vbTab & "       TmpSaleOrderStatus.JBillCode,   " & _
                vbTab & vbTab & "       TmpSaleOrderStatus.JBillType,   " & _
                vbTab & vbTab & "       TmpSaleOrderStatus.JDeptID,   " & _
                vbTab & vbTab & "       TmpSaleOrderStatus.JStockID,   " & _
                vbTab & vbTab & "       JStockCode = ISNULL(TStock.JClassCode, ''),   " & _
                vbTab & vbTab & "       JStockName = ISNULL(TStock.JClassName, ''),   " & _
                vbTab & vbTab & "       JDeptCode = ISNULL(TDepartment.JClassCode, ''),   " & _
                vbTab & vbTab & "       JDeptName = ISNULL(TDepartment.JClassName, ''),   " & _
                vbTab & vbTab & "       TmpSaleOrderStatus.JSecondDeptID,   " & _
                vbTab & vbTab & "       JSecondDeptCode = ISNULL(TSecondDepartment.JClassCode, ''),   " & _
                vbTab & vbTab & "       JSecondDeptName = ISNULL(TSecondDepartment.JClassName, ''),   " & _
                vbTab & vbTab & "       JSecondDeptType = ISNULL(TSecondDepartment.JDeptType, 0),   " & _
                vbTab & vbTab & "       TmpSaleOrderStatus.JHandleID,   " & _
                vbTab & vbTab & "       JHandleCode = ISNULL(TEmployee.JEmpCode, ''),   " & _
                vbTab & vbTab & "       JHandleName = ISNULL(TEmployee.JEmpName, ''),   " & _
                vbTab & vbTab & "       JAreaID = ISNULL(TSupClient.JAreaID, 0),   " & _
                vbTab & vbTab & "       JAreaCode = ISNULL(TBasicSort.JClassCode, ''),   " & _
                vbTab & vbTab & "       JAreaName = ISNULL(TBasicSort.JClassName, ''),   " & _
                vbTab & vbTab & "       JSupClientClassID = ISNULL(TSupClient.JClassID, 0),   " & _
                vbTab & vbTab & "       TmpSaleOrderStatus.JSupClientID,   " & _
                vbTab & vbTab & "       JSupClientCode = ISNULL(TSupClient.JSupClientCode, ''),   " & _
                vbTab & vbTab & "       JSupClientName = ISNULL(TSupClient.JSupClientName, ''),   " & _
                vbTab & vbTab & "       TmpSaleOrderStatus.JMemo,   " & _
                vbTab & vbTab & "       TGoods.JClassID,   " & _
                vbTab & vbTab & "       JClassCode = ISNULL(TGoodsClass.JClassCode, ''),   " & _
                vbTab & vbTab & "       JClassName = ISNULL(TGoodsClass.JClassName, ''),   " & _
                vbTab & vbTab & "       TmpSaleOrderStatus.JGoodsID,   " & _
                vbTab & vbTab & "       TGoods.JGoodsCode,   " & _
                vbTab & vbTab & "       TGoods.JGoodsName,   " & _
                vbTab & vbTab & "       JColorName=ISNULL(TGoods.JGoodsAttribute,''),   " & _
                vbTab & vbTab & "       TmpSaleOrderStatus.JBillColorName,   " & _
                vbTab & vbTab & "       TGoods.JModel,   " & _
                vbTab & vbTab & "       TGoods.JUnit,   " & _
                vbTab & vbTab & "       TGoods.JSeasonID,   " & _
                vbTab & vbTab & "       TGoods.JBrandID,   " & _
                vbTab & vbTab & "       JBrandCode = ISNULL(TBrand.JClassCode, ''),   " & _
                vbTab & vbTab & "       JBrandName = ISNULL(TBrand.JClassName, ''),   " & _
                vbTab & vbTab & "       TGoods.JSex,   " & _
                vbTab & vbTab & "       TGoods.JPlace,   " & _
                vbTab & vbTab & "       JOrderQty = TmpSaleOrderStatus.JGridQty,   " & _
                vbTab & vbTab & "       JOrderPrice = TmpSaleOrderStatus.JGridPrice,   " & _
                vbTab & vbTab & "       TmpSaleOrderStatus.JTaxOrderPrice,   " & _
                vbTab & vbTab & "       TmpSaleOrderStatus.JTaxRate,   " & _
                vbTab & vbTab & "       JDiscRate,   " & _
                vbTab & vbTab & "       TmpSaleOrderStatus.JGridAmt,   " & _
                vbTab & vbTab & "       JSupplierID = TGoods.JSupClientID,   " & _
                vbTab & vbTab & "       TGoods.JSupplyType,   " & _
                vbTab & vbTab & "       JSupplierCode = CASE TGoods.JSupplyType   " & _
                vbTab & vbTab & "                            WHEN 0 THEN ISNULL(TSupplier.JSupClientCode, '') " & _
                vbTab & vbTab & "                            ELSE ISNULL(TInSupplier.JClassCode, '')   " & _
                vbTab & vbTab & "                       END,   " & _
                vbTab & vbTab & "       JSupplierName = CASE TGoods.JSupplyType   " & _
                vbTab & vbTab & "                            WHEN 0 THEN ISNULL(TSupplier.JSupClientName, '')   " & _
                vbTab & vbTab & "                            ELSE ISNULL(TInSupplier.JClassName, '')   " & _
                vbTab & vbTab & "                       END   " & _
                vbTab & vbTab & "FROM   (   " & _
                vbTab & vbTab & "           SELECT TOrderBill.JID,   " & _
                vbTab & vbTab & "                  JGridID = TOrderGrid.JID,   " & _
                vbTab & vbTab & "                  TOrderBill.JBillDate,   " & _
                vbTab & vbTab & "                  TOrderBill.JBillCode,   " & _
                vbTab & vbTab & "                  TOrderBill.JBillType,   " & _
                vbTab & vbTab & "                  TOrderBill.JDeptID,   " & _
                vbTab & vbTab & "                  TOrderBill.JSecondDeptID,   " & _
                vbTab & vbTab & "                  TOrderBill.JStockID,   " & _
                vbTab & vbTab & "                  TOrderBill.JHandleID,   " & _
                vbTab & vbTab & "                  TOrderBill.JSupClientID,   " & _
                vbTab & vbTab & "                  TOrderBill.JMemo,   " & _
                vbTab & vbTab & "                  TOrderGrid.JGoodsID,   " & _
                vbTab & vbTab & "                  TOrderGrid.JGridQty,   " & _
                vbTab & vbTab & "                  TOrderGrid.JGridPrice,   " & _
                vbTab & vbTab & "                  JTaxOrderPrice = CASE TOrderGrid.JTaxRate   " & _
                vbTab & vbTab & "                                        WHEN 0 THEN TOrderGrid.JGridPrice   " & _
                vbTab & vbTab & "                                        ELSE TOrderGrid.JGridPrice * (1 + TOrderGrid.JTaxRate)   " & _
                vbTab & vbTab & "                                   END,   " & _
                vbTab & vbTab & "                  TOrderGrid.JTaxRate,   " & _
                vbTab & vbTab & "                  TOrderGrid.JDiscRate,   " & _
                vbTab & vbTab & "                  TOrderGrid.JGridAmt,   " & _
                vbTab & vbTab & "                  JBillColorName= JColorName   " & _
                vbTab & vbTab & "           FROM   TOrderBill   " & _
                vbTab & vbTab & "                  LEFT OUTER JOIN (   " & _
                vbTab & vbTab & "                           SELECT JID,   " & _
                vbTab & vbTab & "                                  JBillID,   " & _
                vbTab & vbTab & "                                  JGoodsID,   " & _
                vbTab & vbTab & "                                  JGridQty = CASE    " & _
                vbTab & vbTab & "                                                  WHEN JMultiUnitID > 0 THEN JGridQty * JTransRate   " & _
                vbTab & vbTab & "                                                  ELSE JGridQty   " & _
                vbTab & vbTab & "                                             END,   " & _
                vbTab & vbTab & "                                  JChkrQty = CASE    " & _
                vbTab & vbTab & "                                                  WHEN JMultiUnitID > 0 THEN JChkrQty * JTransRate   " & _
                vbTab & vbTab & "                                                  ELSE JChkrQty   " & _
                vbTab & vbTab & "                                             END,   " & _
                vbTab & vbTab & "                                  JGridAmt,   " & _
                vbTab & vbTab & "                                  JGridPrice = CASE    " & _
                vbTab & vbTab & "                                                    WHEN JMultiUnitID > 0   " & _
                vbTab & vbTab & "                           AND JTransRate > 0 THEN JGridPrice / JTransRate ELSE JGridPrice END,   " & _
                vbTab & vbTab & "                           JDiscRate,   " & _
                vbTab & vbTab & "                           JUseID,   " & _
                vbTab & vbTab & "                           JReceivingInform,   " & _
                vbTab & vbTab & "                           JOrderID,   " & _
                vbTab & vbTab & "                           JUseBillType,   " & _
                vbTab & vbTab & "                           JTaxRate,   " & _
                vbTab & vbTab & "                           JMultiUnitID,   " & _
                vbTab & vbTab & "                           JMultiUnitText,   " & _
                vbTab & vbTab & "                           JTransRate,   " & _
                vbTab & vbTab & "                           JColorName FROM TOrderGrid   " & _
                vbTab & vbTab & "                       ) AS TOrderGrid   " & _
                vbTab & vbTab & "                       ON  TOrderGrid.JBillID = TOrderBill.JID   " & _
                vbTab & vbTab & "           WHERE  TOrderBill.JUseID <> -1   " & _
                vbTab & vbTab & "                  AND TOrderBill.JBillType IN (1301, 1302)   " & _
                vbTab & vbTab & "       ) AS TmpSaleOrderStatus   " & _
                vbTab & vbTab & "       LEFT OUTER JOIN TDepartment   " & _
                vbTab & vbTab & "            ON  TDepartment.JID = TmpSaleOrderStatus.JDeptID   " & _
                vbTab & vbTab & "       LEFT OUTER JOIN TDepartment AS TSecondDepartment   " & _
                vbTab & vbTab & "            ON  TSecondDepartment.JID = TmpSaleOrderStatus.JSecondDeptID   " & _
                vbTab & vbTab & "       LEFT OUTER JOIN TGoods   " & _
                vbTab & vbTab & "            ON  TGoods.JID = TmpSaleOrderStatus.JGoodsID   " & _
                vbTab & vbTab & "       LEFT OUTER JOIN (Select JID,JClassName from TGoodsAuxAtt where JFunctionID=30020) as TGoodsAuxAtt    " & _
                vbTab & vbTab & "            ON  TGoodsAuxAtt.JID=TGoods.JColorID   " & _
                vbTab & vbTab & "       LEFT OUTER JOIN TBrand   " & _
                vbTab & vbTab & "            ON  TGoods.JBrandID = TBrand.JID   " & _
                vbTab & vbTab & "       LEFT OUTER JOIN TSupClient AS TSupplier   " & _
                vbTab & vbTab & "            ON  TSupplier.JID = TGoods.JSupClientID   " & _
                vbTab & vbTab & "       LEFT OUTER JOIN TDepartment AS TInSupplier   " & _
                vbTab & vbTab & "            ON  TInSupplier.JID = TGoods.JSupClientID   " & _
                vbTab & vbTab & "       LEFT OUTER JOIN TSupClient   " & _
                vbTab & vbTab & "            ON  TSupClient.JID = TmpSaleOrderStatus.JSupClientID   " & _
                vbTab & vbTab & "       LEFT OUTER JOIN TEmployee   " & _
                vbTab & vbTab & "            ON  TEmployee.JID = TmpSaleOrderStatus.JHandleID   " & _
                vbTab & vbTab & "       LEFT OUTER JOIN TBasicSort   " & _
                vbTab & vbTab & "            ON  TBasicSort.JID = ISNULL(TSupClient.JAreaID, 0)   " & _
                vbTab & vbTab & "       LEFT OUTER JOIN TBasicSort AS TGoodsClass   " & _
                vbTab & vbTab & "            ON  TGoodsClass.JID = TGoods.JClassID   " & _
                vbTab & vbTab & "       LEFT OUTER JOIN TStock AS TStock   " & _
                vbTab & vbTab & "            ON  TStock.JID = TmpSaleOrderStatus.JStockID  "
        ' Supplier code and name follow JSupplyType. For 0 they come from TSupClient, and any
        ' other value takes the TDepartment row joined on the same JSupClientID. ISNULL turns a
        ' missing row into ''. The area lookup joins TBasicSort on ISNULL(JAreaID, 0), so a
        ' customer with no area joins on id 0 rather than being dropped.
        PRunTransCmd(m_sTransSQL)

        ' Redefines the sale detail view. It unions stock bill lines of types 1201, 1199, 1206 and
        ' 1209 with sale adjustment lines of type 1402. UNION ALL takes column names from the
        ' first SELECT and matches the rest by position. So the adjustment branch's JSaleQty
        ' (g.JGridQty - g.JGridQty, zero for any non-null quantity) lands in JGridQty. Net and tax
        ' split as in the purchase view: a gross 234 at rate 0.17 gives JSaleAmt 200 and JSaleTax
        ' 34. JBillColorName falls back to the filtered TGoodsAuxAtt class name only when the
        ' line's own colour text is ''. JColorName reads JGoodsAttribute.
        m_sTransSQL = "ALTER VIEW VSaleStatus   AS    SELECT TmpSaleStatus.JID,       TmpSaleStatus.JGridID,       TmpSaleStatus.JBillDate,       TmpSaleStatus.JBillCode,       JCustomBillCode,       TmpSaleStatus.JBillType,       TmpSaleStatus.JRedkey,       TmpSaleStatus.JDeptID,       TmpSaleStatus.JStockID," & _
                "       JBatchCode = ISNULL(TmpSaleStatus.JBatchCode, ''),       JStockCode = ISNULL(TStock.JClassCode, ''),       JStockName = ISNULL(TStock.JClassName, ''),       JDeptCode = ISNULL(TDepartment.JClassCode, ''),       JDeptName = ISNULL(TDepartment.JClassName, '')," & _
                "       TmpSaleStatus.JSecondDeptID,       JSecondDeptCode = ISNULL(TSecondDepartment.JClassCode, ''),       JSecondDeptName = ISNULL(TSecondDepartment.JClassName, ''),       JSecondDeptType = ISNULL(TSecondDepartment.JDeptType, 0)," & _
                "       TmpSaleStatus.JHandleID,       JHandleCode = ISNULL(TEmployee.JEmpCode, ''),       JHandleName = ISNULL(TEmployee.JEmpName, ''),       JAreaID = ISNULL(TSupClient.JAreaID, 0),       JAreaCode = ISNULL(TBasicSort.JClassCode, ''),       JAreaName = ISNULL(TBasicSort.JClassName, '')," & _
                "       JSupClientClassID = ISNULL(TSupClient.JClassID, 0),       TmpSaleStatus.JSupClientID,       JSupClientCode = ISNULL(TSupClient.JSupClientCode, ''),       JSupClientName = ISNULL(TSupClient.JSupClientName, ''),       JAddress = ISNULL(TSupClient.JAddress, ''),       JTele = ISNULL(TSupClient.JTele, '')," & _
                "       TmpSaleStatus.JPurchSaleMethod,       TmpSaleStatus.JGridType,       TmpSaleStatus.JMemo, TmpSaleStatus.JOrderID,        TGoods.JClassID,       JClassCode = ISNULL(TGoodsClass.JClassCode, ''),       JClassName = ISNULL(TGoodsClass.JClassName, '')," & _
                "       TmpSaleStatus.JGoodsID,       TGoods.JGoodsCode,       TGoods.JGoodsName,       JColorID = TGoods.JColorID,       JColorName = ISNULL(TGoods.JGoodsAttribute, '')," & _
                "       JBillColorName =CASE WHEN JBillColorName = '' THEN ISNULL(TGoodsAuxAtt.JClassName, '')  ELSE JBillColorName end ," & _
                "       TGoods.JModel,       TGoods.JUnit,       TGoods.JSeasonID,       TGoods.JBrandID,       JBrandCode = ISNULL(TBrand.JClassCode, ''),       JBrandName = ISNULL(TBrand.JClassName, ''),       TGoods.JSex,       TGoods.JPlace," & _
                "       JSaleQty = TmpSaleStatus.JGridQty,       JPreDescPrice = TmpSaleStatus.JGridPrice," & _
                "       JSalePrice = CASE JGridQty                         WHEN 0.0 THEN 0.0                         ELSE JSaleAmt / JGridQty                    END,       TmpSaleStatus.JMultiQty," & _
                "       JMultiPrice = CASE JMultiQty                          WHEN 0 THEN 0                          ELSE JSaleAmt / JMultiQty                     END," & _
                "       TmpSaleStatus.JSaleAmt,       TmpSaleStatus.JSaleTax,       TmpSaleStatus.JGridAmt,       TmpSaleStatus.JPreDiscAmt,       JClrAmt = ROUND(TmpSaleStatus.JClrPrice * TmpSaleStatus.JGridQty, 2),       TmpSaleStatus.JCostPrice,       JSupplierID = TGoods.JSupClientID,       TGoods.JSupplyType," & _
                "       JSupplierCode = CASE TGoods.JSupplyType                            WHEN 0 THEN ISNULL(TSupplier.JSupClientCode, '')                            ELSE ISNULL(TInSupplier.JClassCode, '')                       END," & _
                "       JSupplierName = CASE TGoods.JSupplyType                            WHEN 0 THEN ISNULL(TSupplier.JSupClientName, '')                            ELSE ISNULL(TInSupplier.JClassName, '')                       END," & _
                "       TmpSaleStatus.JByRefBillID,       TmpSaleStatus.JByRefBillDate," & _
                "       JByRefGridID = CASE                            WHEN TmpSaleStatus.JByRefBillID > 0 THEN ISNULL(                                    (                                        SELECT TOP 1 JID                                        FROM   TStockIOGrid AS TMoveOutGrid" & _
                "                                        WHERE  TMoveOutGrid.JBillID = TmpSaleStatus.JByRefBillID                                               AND TmpSaleStatus.JGoodsID = TMoveOutGrid.JGoodsID                                    ),                                    0                                )" & _
                "                           ELSE 0                      END,       TmpSaleStatus.JInOutMethodID,       JPurchSaleMethodName   FROM   (" & _
                "           SELECT TStockIOBill.JID,                  JGridID = TStockIOGrid.JID,                  TStockIOBill.JBillDate,                  TStockIOBill.JBillCode,                  TStockIOBill.JBillType,                  TStockIOBill.JRedkey,                  TStockIOBill.JDeptID," & _
                "                  TStockIOBill.JSecondDeptID,                  TStockIOBill.JStockID,                  TStockIOBill.JHandleID,                  TStockIOBill.JSupClientID,                  TStockIOBill.JPurchSaleMethod,                  JGridType," & _
                "                  JMemo = TStockIOBill.JMemo + ' ' + isnull(TStockIOGrid.JMemo,''),                  TStockIOGrid.JGoodsID,                  TStockIOGrid.JBatchCode," & _
                "                  JGridQty = CASE                                   WHEN JMultiUnitID > 0 THEN JGridQty * JTransRate                                  ELSE JGridQty                             END," & _
                "                  JMultiQty = JGridQty,                  JGridPrice,                  JSaleAmt = ROUND(TStockIOGrid.JGridAmt / (1 + TStockIOGrid.JTaxRate),2),                  JSaleTax = TStockIOGrid.JGridAmt -ROUND(TStockIOGrid.JGridAmt / (1 + TStockIOGrid.JTaxRate), 2)," & _
                "                  TStockIOGrid.JGridAmt,                  TStockIOGrid.JGridQty * TStockIOGrid.JGridPrice AS JPreDiscAmt,                  TStockIOGrid.JClrPrice,                  TStockIOGrid.JCostPrice," & _
                "                  JByRefBillID = CASE                                       WHEN TStockIOBill.JBillType IN (1201) THEN ISNULL(                                               (                                                   SELECT TOP 1 JID" & _
                "                                                   FROM   TStockIOBill AS TMoveOutBill                                                 WHERE  TMoveOutBill.JUseID = TStockIOBill.JID                                                          AND TMoveOutBill.JBillType = 1202" & _
                "                                               ),                                               0                                           )                                      WHEN TStockIOBill.JBillType IN (1199) THEN TStockIOBill.JUseID                                      ELSE 0                                 END," & _
                "                  JByRefBillDate = CASE                                         WHEN TStockIOBill.JBillType IN (1201) THEN ISNULL(                                                 (                                                     SELECT TOP 1 JBillDate" & _
                "                                                     FROM   TStockIOBill AS TMoveOutBill                                                     WHERE  TMoveOutBill.JUseID = TStockIOBill.JID                                                            AND TMoveOutBill.JBillType = 1202" & _
                "                                                 ),                                                 TStockIOBill.JBillDate                                             )" & _
                "                                        WHEN TStockIOBill.JBillType IN (1199) THEN ISNULL(                                                 (                                                     SELECT TOP 1 TMoveOutBill.JBillDate" & _
                "                                                     FROM   TStockIOBill AS TMoveOutBill                                                     WHERE  TStockIOBill.JUseID = TMoveOutBill.JID                                                            AND TMoveOutBill.JBillType = 1202" & _
                "                                                 ),                                                 TStockIOBill.JBillDate                                             )                                        ELSE TStockIOBill.JBillDate                                   END," & _
                "                  JInOutMethodID = CASE                                         WHEN TStockIOBill.JBillType IN (1201, 1199) THEN ISNULL(                                                 (                                                     SELECT JPara" & _
                "                                                     FROM   TDeptPara                                                     WHERE  TDeptPara.JParaID = 7007                                                            AND TDeptPara.JDeptID = TStockIOBill.JDeptID" & _
                "                                                 ),                                                 0                                             )                                        ELSE 0                                   END," & _
                "                  JCustomBillCode,JBillColorName=JColorName,JOrderID,                 JPurchSaleMethodName = ISNULL(TPurchSaleMethod.JClassName, '')           FROM   TStockIOBill" & _
                "                  LEFT OUTER JOIN TPurchSaleMethod                       ON  TPurchSaleMethod.JID = TStockIOBill.JPurchSaleMethod                  LEFT OUTER JOIN TStockIOGrid                       ON  TStockIOGrid.JBillID = TStockIOBill.JID" & _
                "           WHERE  TStockIOBill.JUseID >= 0                  AND TStockIOBill.JBillType IN (1201, 1199, 1206, 1209)           UNION ALL" & _
                "           SELECT b.JID,                  JGridID = g.JID,                  b.JBillDate,                  b.JBillCode,                  b.JBillType,                  JRedkey = 0,                  b.JDeptID,                  JSecondDeptID = 0,                  JStockID = 0," & _
                "                  b.JHandleID,                  b.JSupClientID,                  JPurchSaleMethod = 0,                  JGridType = 0,                  b.JMemo,                  g.JGoodsID,                  JBatchCode = ''," & _
                "                  JSaleQty = g.JGridQty -g.JGridQty,                  JMultiQty = 0.0,                  JGridPrice,                  JSaleAmt = g.JGridAmt,                  JSaleTax = 0.0,                  JGridAmt = g.JGridAmt,                  g.JGridQty * g.JGridPrice AS JPreDiscAmt," & _
                "                  JClrPrice = 0.0,                  JCostPrice = 0.0,                  JByRefBillID = 0,                  JByRefBillDate = b.JBillDate,                  JInOutMethodID = 0,                  JCustomBillCode,JBillColorName='',JOrderID,                  JPurchSaleMethodName = '销售调价单'" & _
                "           FROM   TAdjBill b                  LEFT OUTER JOIN TAdjGrid g                       ON  g.JBillID = b.JID           WHERE  b.JUseID >= 0                  AND b.JBillType = 1402       ) AS TmpSaleStatus" & _
                "       LEFT OUTER JOIN TDepartment            ON  TDepartment.JID = TmpSaleStatus.JDeptID       LEFT OUTER JOIN TDepartment AS TSecondDepartment            ON  TSecondDepartment.JID = TmpSaleStatus.JSecondDeptID" & _
                "       LEFT OUTER JOIN TGoods            ON  TGoods.JID = TmpSaleStatus.JGoodsID       LEFT OUTER JOIN (SELECT * FROM TGoodsAuxAtt WHERE JFunctionID = 30020) TGoodsAuxAtt            ON  TGoodsAuxAtt.JID = TGoods.JColorID" & _
                "       LEFT OUTER JOIN TBrand            ON  TGoods.JBrandID = TBrand.JID       LEFT OUTER JOIN TSupClient AS TSupplier            ON  TSupplier.JID = TGoods.JSupClientID       LEFT OUTER JOIN TDepartment AS TInSupplier            ON  TInSupplier.JID = TGoods.JSupClientID" & _
                "       LEFT OUTER JOIN TSupClient            ON  TSupClient.JID = TmpSaleStatus.JSupClientID       LEFT OUTER JOIN TEmployee            ON  TEmployee.JID = TmpSaleStatus.JHandleID       LEFT OUTER JOIN TBasicSort            ON  TBasicSort.JID = ISNULL(TSupClient.JAreaID, 0)" & _
                "       LEFT OUTER JOIN TBasicSort AS TGoodsClass            ON  TGoodsClass.JID = TGoods.JClassID       LEFT OUTER JOIN TStock AS TStock            ON  TStock.JID = TmpSaleStatus.JStockID   "
        ' JByRefBillID links related bills. For type 1201 it takes the first type 1202 bill whose
        ' JUseID equals this bill's JID, or 0 when there is none. For type 1199 it takes this
        ' bill's own JUseID. JByRefBillDate uses that bill's date and falls back to the bill's own
        ' date. JByRefGridID then takes a grid id from the referenced bill for the same goods. For
        ' types 1201 and 1199, JInOutMethodID reads the department's TDeptPara value for JParaID
        ' 7007, defaulting to 0. JMemo joins bill and line memos with a space. JClrAmt is
        ' ROUND(JClrPrice * JGridQty, 2) on converted quantity.
        PRunTransCmd(m_sTransSQL)

        ' Redefines the order list view for TOrderBill type 1303 with JUseID >= 0. The INNER JOIN
        ' to TDepartment drops any bill whose JDeptID has no department row. JChkrAmt multiplies
        ' checked quantity by price and discount rate: 10 × 5 × 0.9 gives 45. JBillStatus is the
        ' approved text whenever JChkrID > 0, and the unapproved text otherwise, because the WHERE
        ' clause already excludes negative JUseID. Quantities here are raw grid values, with no
        ' multi-unit conversion.
        m_sTransSQL = "ALTER VIEW VOrderInList AS SELECT TOrderBill.JID,        TOrderBill.JBillType,        TOrderBill.JBillDate,        TOrderBill.JBillCode,        TOrderBill.JDeptID,        JDeptCode = TDepartment.JClassCode,        JDeptName = TDepartment.JClassName," & _
                "        TOrderBill.JStockID,        TOrderBill.JSupClientID,        TOrderBill.JInputrID,        TOrderBill.JChkrID,        TOrderBill.JHandleID,        TGoods.JClassID,        TOrderGrid.JGoodsID,        TGoods.JGoodsCode,        TGoods.JGoodsName,        TGoods.JColorID," & _
                "        JColorName = isnull(TGoods.JGoodsAttribute,''),        JBillColorName=TOrderGrid.JColorName,        TGoods.JModel,        TGoods.JUnit,        TOrderGrid.JGridQty,        JGridPrice = TOrderGrid.JGridPrice,        JDiscRate = TOrderGrid.JDiscRate,        JGridAmt = TOrderGrid.JGridAmt," & _
                "        TOrderGrid.JChkrQty,        JChkrAmt = TOrderGrid.JChkrQty * TOrderGrid.JGridPrice * TOrderGrid.JDiscRate,        TOrderBill.JMemo,        TOrderBill.JUseID," & _
                "        JBillStatus = CASE                            WHEN TOrderBill.JChkrID > 0 THEN '已审批'                           ELSE CASE                                      WHEN TOrderBill.JUseID >= 0 THEN '未审批'                                     ELSE '已作废'                                END                      END FROM   TOrderBill" & _
                "        LEFT OUTER JOIN TOrderGrid             ON  TOrderGrid.JBillID = TOrderBill.JID        LEFT OUTER JOIN TGoods             ON  TGoods.JID = TOrderGrid.JGoodsID        LEFT OUTER JOIN TSupClient             ON  TSupClient.JID = TOrderBill.JSupClientID" & _
                "        LEFT OUTER JOIN (SELECT * FROM TGoodsAuxAtt WHERE JFunctionID = 30020) TGoodsAuxAtt             ON  TGoodsAuxAtt.JID = TGoods.JColorID        INNER JOIN TDepartment             ON  TOrderBill.JDeptID = TDepartment.JID WHERE  TOrderBill.JBillType IN (1303)        AND TOrderBill.JUseID >= 0  "
        ' Both JColorName and JBillColorName are exposed. The first comes from the goods master
        ' attribute text, and the second is the colour text saved on the order line.
        PRunTransCmd(m_sTransSQL)

        ' Redefines the stock distribution procedure. It names two per-caller tables from
        ' @sMachineCode, for example '1' gives tmp1DistributFor4578 and tmp1CoreGoodsStock, so
        ' callers with different codes do not overwrite each other's results. It drops the build
        ' table if present and calls CCoreGoodsStockCost to fill the source table. It then
        ' aggregates that table per department, stock and goods into the build table with SELECT
        ' INTO. When @iNeedCostPrice is 1, it adds JStockPrice as the summed cost amount over the
        ' summed quantity, rounded to six places and 0 when the quantity sums to 0. Lines of 4 and
        ' 6 units costing 40 and 66 give 106/10 = 10.6.
        m_sTransSQL = "ALTER PROC CStockDistributFor4578     @sMachineCode VARCHAR(100) = '1',     @sDeptID VARCHAR(200) = '',     @sStockID VARCHAR(200) = '',     @sGoodsID VARCHAR(500) = '',     @sFields VARCHAR(1000) = '',     @sGroupByFields VARCHAR(1000) = ''," & _
                "     @SeleCondition VARCHAR(1000) = '',     @bSelect INT = 0,     @sGoodsPrice VARCHAR(200) = '',     @iNeedCostPrice INT = 1 AS SET NOCOUNT ON DECLARE @sSQL         VARCHAR(3000) DECLARE @sBuildTable  VARCHAR(200) DECLARE @sFromTable   VARCHAR(200)" & _
                " SET @sBuildTable = 'tmp' + @sMachineCode + 'DistributFor4578' SET @sFromTable = 'tmp' + @sMachineCode + 'CoreGoodsStock' SET @sSQL = 'if exists(select * from sysobjects where name =''' + @sBuildTable + ''') drop table ' + @sBuildTable EXEC (@sSQL)" & _
                " EXEC CCoreGoodsStockCost @sMachineCode,      @sDeptID,      @sStockID,      @sGoodsID,      @sFromTable,      @iNeedCostPrice DECLARE @sPriceAmt VARCHAR(500) SET @sPriceAmt = '' IF @iNeedCostPrice = 1 BEGIN" & _
                "     SET @sPriceAmt = 'JStockPrice=case sum(' + @sFromTable + '.jstockqty) when 0 then 0 else round(sum(' + @sFromTable +          '.jcostamt)/sum(' + @sFromTable + '.jstockqty),6) end, JStockAmt=sum(' + @sFromTable + '.jcostamt),' END" & _
                " SET @sSQL = 'select ' + @sFromTable + '.JDeptID,' + @sFromTable + '.JStockID,JStockName=TStock.JClassName,g.JClassID, ' + @sFromTable +" & _
                "      '.JGoodsID,g.JGoodsCode,g.JBarCode,g.JGoodsName,JColorName = ISNULL(g.JGoodsAttribute,''''),g.JModel, g.JUnit,JSupplierID=g.JSupClientID,g.JSupplyType,g.JSeasonID, g.JBrandID,g.JSex,g.JPlace,g.JAuxClassID1,g.JAuxClassID2,g.JUseAuxID, g.JNoUse, JStockQty=sum(' + @sFromTable + '.jstockqty), ' + @sPriceAmt +" & _
                "     'g.JPointSalePrice,JPointSaleAmt=round(sum(' + @sFromTable + '.JStockQty*g.JPointSalePrice),2) ' + @sGoodsPrice +     ' into ' + @sBuildTable +     ' from ' + @sFromTable +" & _
                "     ' left outer join TGoods g on g.JID=' + @sFromTable + '.JGoodsID       left outer join (select * from TGoodsAuxAtt where JFunctionID = 30020) TGoodsAuxAtt on g.JColorID = TGoodsAuxAtt.JID left outer join TStock on TStock.JID=' + @sFromTable + '.JStockID where ' + @sFromTable + '.JStockID <> 0 and g.JMainProductsMark not between 10 and 19 group by ' + @sFromTable + '.JDeptID,' + @sFromTable + '.JStockID,TStock.JClassName, ' + @sFromTable +" & _
                "      '.JGoodsID,g.JGoodsCode,g.JBarCode,g.JGoodsName,g.JGoodsAttribute, g.JModel,g.JUnit,g.JSupClientID,g.JSupplyType,g.JSeasonID, g.JBrandID,g.JSex,g.JPlace,g.JAuxClassID1,g.JAuxClassID2,g.JUseAuxID, g.JNoUse,g.JClassID,g.JPointSalePrice' + @sGoodsPrice EXEC (@sSQL)" & _
                " IF @bSelect = 1     EXEC (              'select ' + @sFields + ' from ' + @sBuildTable + @SeleCondition + @sGroupByFields          )  "
        ' Rows with JStockID 0 and goods whose JMainProductsMark is between 10 and 19 are left
        ' out. @sGoodsPrice is appended both after the select list and after the GROUP BY list. It
        ' must therefore be empty, or start with a comma and contain only grouped columns.
        ' g.JGoodsAttribute is in the GROUP BY because JColorName is built from it. Only when
        ' @bSelect is 1 does the procedure return rows, using caller text for the fields, the
        ' condition and the trailing grouping.
        PRunTransCmd(m_sTransSQL)


        ' Redefines the monthly stock ledger view as closed history from TStockAccHist unioned
        ' with VCurStockAcc. SELECT * from VCurStockAcc is matched by position to the fourteen
        ' columns listed for the history table, so the two column orders must agree. INNER JOINs
        ' to TDepartment and TStock drop ledger rows whose department or stock has no master row.
        ' TGoods and the attribute subquery are left joins, so missing goods still appear with
        ' NULL goods fields and '' as the colour name.
        m_sTransSQL = "ALTER VIEW VStockAccGather AS SELECT TStockAccGather.JYear,        TStockAccGather.JMonth,        TStockAccGather.JDeptID,        JDeptCode = TDepartment.JClassCode,        JDeptName = TDepartment.JClassName,        TStockAccGather.JStockID,        JStockName = TStock.JClassname," & _
                "        TGoods.JClassID,        TStockAccGather.JGoodsID,        TGoods.JGoodsCode,        TGoods.JGoodsName,        JColorName = ISNULL(TGoods.JGoodsAttribute,''),        TGoods.JModel,        TGoods.JUnit,        TGoods.JNoUse,        TStockAccGather.JOpenQty," & _
                "        JOpenAmt = TStockAccGather.JOpenAmt,        JCurrentInQty = TStockAccGather.JCurrentInQty,        JCurrentInAmt = TStockAccGather.JCurrentInAmt,        JCurrentOutQty = TStockAccGather.JCurrentOutQty,        JCurrentOutAmt = TStockAccGather.JCurrentOutAmt," & _
                "        JStockQty = TStockAccGather.JStockQty,        TStockAccGather.JStockPrice,        JStockAmt = TStockAccGather.JStockAmt FROM   (" & _
                "            SELECT JYear,                   JMonth,                   JDeptID,                   JStockID,                   JGoodsID,                   JOpenQty,                   JOpenAmt,                   JCurrentInQty,                   JCurrentInAmt," & _
                "                   JCurrentOutQty,                   JCurrentOutAmt,                   JStockQty,                   JStockPrice,                   JStockAmt            FROM   TStockAccHist            UNION ALL            SELECT *            FROM   VCurStockAcc        ) AS TStockAccGather" & _
                "        LEFT OUTER JOIN TGoods             ON  TGoods.JID = TStockAccGather.JGoodsID        LEFT OUTER JOIN (select * from TGoodsAuxAtt where JFunctionID = 30020) TGoodsAuxAtt             ON  TGoodsAuxAtt.JID = TGoods.JColorID" & _
                "        INNER JOIN TDepartment             ON  TStockAccGather.JDeptID = TDepartment.JID        INNER JOIN TStock             ON  TStockAccGather.JStockID = TStock.JID "
        ' After this batch the view reads JColorName from JGoodsAttribute instead of the attribute
        ' lookup table.
        PRunTransCmd(m_sTransSQL)

        ' Sends the same SELECT again, differing only in spacing before the alias TGoodsAuxAtt.
        ' Once it runs, the view holds this text, and the column list, join rules and results are
        ' the same as for the batch above.
        m_sTransSQL = "ALTER VIEW VStockAccGather AS SELECT TStockAccGather.JYear,        TStockAccGather.JMonth,        TStockAccGather.JDeptID,        JDeptCode = TDepartment.JClassCode,        JDeptName = TDepartment.JClassName,        TStockAccGather.JStockID,        JStockName = TStock.JClassname," & _
                "        TGoods.JClassID,        TStockAccGather.JGoodsID,        TGoods.JGoodsCode,        TGoods.JGoodsName,        JColorName = ISNULL(TGoods.JGoodsAttribute,''),        TGoods.JModel,        TGoods.JUnit,        TGoods.JNoUse,        TStockAccGather.JOpenQty," & _
                "        JOpenAmt = TStockAccGather.JOpenAmt,        JCurrentInQty = TStockAccGather.JCurrentInQty,        JCurrentInAmt = TStockAccGather.JCurrentInAmt,        JCurrentOutQty = TStockAccGather.JCurrentOutQty,        JCurrentOutAmt = TStockAccGather.JCurrentOutAmt," & _
                "        JStockQty = TStockAccGather.JStockQty,        TStockAccGather.JStockPrice,        JStockAmt = TStockAccGather.JStockAmt FROM   (" & _
                "            SELECT JYear,                   JMonth,                   JDeptID,                   JStockID,                   JGoodsID,                   JOpenQty,                   JOpenAmt,                   JCurrentInQty,                   JCurrentInAmt," & _
                "                   JCurrentOutQty,                   JCurrentOutAmt,                   JStockQty,                   JStockPrice,                   JStockAmt            FROM   TStockAccHist            UNION ALL            SELECT *            FROM   VCurStockAcc        ) AS TStockAccGather" & _
                "        LEFT OUTER JOIN TGoods             ON  TGoods.JID = TStockAccGather.JGoodsID        LEFT OUTER JOIN (select * from TGoodsAuxAtt where JFunctionID = 30020)TGoodsAuxAtt             ON  TGoodsAuxAtt.JID = TGoods.JColorID" & _
                "        INNER JOIN TDepartment             ON  TStockAccGather.JDeptID = TDepartment.JID        INNER JOIN TStock             ON  TStockAccGather.JStockID = TStock.JID "
        PRunTransCmd(m_sTransSQL)

        ' Redefines the goods in/out movement list as a union of six branches. Stock bill lines
        ' give inbound figures for types 1102, 1104, 1108, 1101, 1299 and 1106, and outbound
        ' figures for the listed 12xx types and 1199. Type 1401 uses the grid's stock and
        ' contributes only an inbound amount. Types 1101, 1299, 1199 and 1201 are included only
        ' for departments whose 7007 parameter is 0. Purchase/sale methods 4002 and 5002 are
        ' excluded. Inbound unit price is net of tax, discounted, plus shared fee per unit. Price
        ' 11.7 at tax 0.17 and discount 0.9 gives 9, and a fee of 20 over 10 units adds 2, for 11.
        m_sTransSQL = "ALTER VIEW VGoodsIOSList AS  SELECT TGoodsIOSList.JID,        TGoodsIOSList.JBillDate,        TGoodsIOSList.JBillCode,        TGoodsIOSList.JBillType,        TStock.JDeptID,        TGoodsIOSList.JStockID,        TGoods.JClassID,        TGoodsIOSList.JGoodsID," & _
                "        TGoods.JGoodsCode,        TGoods.JGoodsName,        JColorName = ISNULL(TGoods.JGoodsAttribute, ''),        TGoods.JModel,        TGoods.JUnit,        TGoodsIOSList.JCurrentInQty,        TGoodsIOSList.JCurrentInPrice,        TGoodsIOSList.JCurrentInAmt," & _
                "        TGoodsIOSList.JCurrentOutQty,        TGoodsIOSList.JCurrentOutPrice,        TGoodsIOSList.JCurrentOutAmt,        TGoodsIOSList.JUseID,        TGoodsIOSList.JChkrID,        TGoodsIOSList.JSupClientID,        JMemo = TGoodsIOSList.JMemo,        TGoodsIOSList.JOperType,        TGoods.JNoUse," & _
                "        JSummary = '[' + CASE TGoodsIOSList.JBillType                              WHEN 1207 THEN '零售单据'                              WHEN 1107 THEN '转仓单'                              WHEN 1116 THEN '变价调拨单'                              WHEN 1111 THEN '拆卸单'                              WHEN 1211 THEN '组装单'                              ELSE TBillInfo.JName                         END + ']'" & _
                "        + CASE                WHEN TGoodsIOSList.JBillType IN (1101, 1102, 1299, 1108, 1201, 1202,1199, 1208) THEN CASE TGoodsIOSList.JSupClientID     WHEN 0 THEN ''     ELSE '[' +     TSupClient.JSupClientName   + ']' END" & _
                "               WHEN TGoodsIOSList.JBillType IN (1106, 1206) THEN CASE TGoodsIOSList.JSupClientID                                                                      WHEN 0 THEN ''                                                                      ELSE '[' + TDepartment.JClassName + ']'                                                                 END" & _
                "               WHEN TGoodsIOSList.JBillType = 1103 THEN CASE TGoodsIOSList.JSecondDeptID                                                             WHEN 0 THEN ''                                                             ELSE '[从' + TSecondDept.JClassName + '调入]'                                                        END" & _
                "               WHEN TGoodsIOSList.JBillType = 1203 THEN CASE TGoodsIOSList.JSecondDeptID                                                             WHEN 0 THEN ''                                                             ELSE '[调出到' + TSecondDept.JClassName + ']'                                                        END" & _
                "               WHEN TGoodsIOSList.JBillType IN (1107, 1116) THEN '[从' + TSecondStock.JClassName + '转入' + TStock.JClassName                    + ']'" & _
                "               WHEN TGoodsIOSList.JBillType = 1205 THEN '[从' + TStock.JClassName + '转入' + TSecondStock.JClassName +                     ']'               ELSE ''          END + CASE TGoodsIOSList.JHandleID                     WHEN 0 THEN ''                     ELSE '[' + TEmployee.JEmpName + ']'                END" & _
                "        + TGoodsIOSList.JMemo FROM   (            SELECT TStockIOBill.JID,                   TStockIOBill.JBillDate,                   TStockIOBill.JBillCode,                   TStockIOBill.JBillType,                   TStockIOBill.JDeptID," & _
                "                   JStockID = CASE                                    WHEN JBillType = 1401 THEN JGridStockID                                   ELSE TStockIOBill.JStockID                              END," & _
                "                   TStockIOBill.JSecondDeptID,                   JSecondStockID = TStockIOBill.JMoveInStockID,                   TStockIOGrid.JGoodsID," & _
                "                   JCurrentInQty = CASE                                         WHEN TStockIOBill.JBillType IN (1102, 1104,1108, 1101, 1299, 1106) THEN                                              TStockIOGrid.JGridQty                                        ELSE 0.0                                   END," & _
                "                   JCurrentInPrice = CASE                                           WHEN TStockIOBill.JBillType IN (1102, 1104,1108, 1101, 1299, 1106) THEN                                                TStockIOGrid.JGridPrice / (1 + TStockIOGrid.JTaxRate) * TStockIOGrid.JDiscRate" & _
                "                                                +                                               CASE TStockIOGrid.JGridQty                                                    WHEN 0 THEN 0.0                                                    ELSE TStockIOGrid.JSharedFeeAmt / TStockIOGrid.JGridQty                                               END" & _
                "                                          ELSE 0.0                                     END," & _
                "                   JCurrentInAmt = CASE                                         WHEN TStockIOBill.JBillType IN (1102, 1104, 1108, 1101, 1299, 1106, 1401) THEN                                              ROUND(TStockIOGrid.JGridAmt / (1 +TStockIOGrid.JTaxRate), 2) + TStockIOGrid.JSharedFeeAmt                                        ELSE 0.0                                   END," & _
                "                   JCurrentOutQty = CASE                                          WHEN TStockIOBill.JBillType IN (1202, 1203,1204, 1205, 1208, 1199, 1201, 1206, 1216) THEN                                               TStockIOGrid.JGridQty                                         ELSE 0.0                                    END," & _
                "                   JCurrentOutPrice = CASE                                            WHEN TStockIOBill.JBillType IN (1202, 1203, 1204, 1205, 1208, 1199, 1201, 1206, 1216) THEN                                                 TStockIOGrid.JGridPrice / (1 + TStockIOGrid.JTaxRate) * TStockIOGrid.JDiscRate                                           ELSE 0.0                                      END," & _
                "                   JCurrentOutAmt = CASE                                          WHEN TStockIOBill.JBillType IN (1202, 1203, 1204, 1205, 1208, 1199, 1201, 1206, 1216) THEN                                               ROUND(TStockIOGrid.JGridAmt / (1 + TStockIOGrid.JTaxRate), 2)                                         ELSE 0.0                                    END," & _
                "                   JUseID = TStockIOBill.JUseID,                   TStockIOBill.JChkrID," & _
                "                   JSupClientID = CASE                                        WHEN TStockIOBill.JBillType IN (1106, 1206)THEN TStockIOBill.JSecondDeptID                                       ELSE TStockIOBill.JSupClientID                                  END," & _
                "                   TStockIOBill.JHandleID,                   TStockIOBill.JMemo,                   TStockIOBill.JOperType            FROM   TStockIOBill" & _
                "                   LEFT OUTER JOIN (                            SELECT JID,                                   JGridStockID,                                   JBillID,                                   JGoodsID," & _
                "                                   JGridQty = CASE                                                    WHEN JMultiUnitID > 0 THEN JGridQty * JTransRate                                                   ELSE JGridQty                                              END,                                   JGridAmt," & _
                "                                   JGridPrice = CASE                                                      WHEN JMultiUnitID > 0                            AND JTransRate > 0 THEN JGridPrice / JTransRate ELSE JGridPrice END," & _
                "                            JOldPrice,                            JCostPrice,                            JTaxRate,                            JDiscRate,                            JUseID,                            JUseBillType,                            JMemo,                            JClrPrice,                            JOrderID," & _
                "                            JBatchCode,                            JProductiveDaten,                            JExpirationDaten,                            JSharedFeeAmt,                            JStockOutQty,                            JIsPresent,                            JSetID,                            JExchangeRate," & _
                "                            JFCurrencyPrice,                            JFCurrencyAmt,                            JPointSalePrice,                            JMultiUnitID,                            JMultiUnitText,                            JTransRate FROM TStockIOGrid                        ) AS TStockIOGrid" & _
                "                        ON  TStockIOGrid.JBillID = TStockIOBill.JID            WHERE  TStockIOBill.JUseID >= 0" & _
                "                   AND (                           TStockIOBill.JBillType IN (1102, 1104, 1106, 1401, 1108, 1202, 1203, 1204, 1205, 1206, 1208,                                                      1216)" & _
                "                           OR (                                  TStockIOBill.JBillType IN (1101, 1299, 1199, 1201)                                  AND TStockIOBill.JDeptID IN (SELECT JDeptID                                                               FROM   TDeptPara" & _
                "                                                               WHERE  JParaID = 7007                                                                      AND JPara = 0)                              )                       )" & _
                "                   AND TStockIOBill.JPurchSaleMethod NOT IN (4002, 5002)            UNION ALL            SELECT TStockIOBill.JID,                   TStockIOBill.JBillDate,                   TStockIOBill.JBillCode," & _
                "                   JBillType = CASE TStockIOBill.JBillType                                    WHEN 1205 THEN 1107                                    WHEN 1216 THEN 1116                                    ELSE TStockIOBill.JBillType                               END," & _
                "                   JDeptID = CASE TStockIOBill.JBillType                                  WHEN 1103 THEN TStockIOBill.JDeptID                                  ELSE TStockIOBill.JSecondDeptID                             END," & _
                "                   JStockID = CASE TStockIOBill.JBillType                                   WHEN 1103 THEN TStockIOBill.JStockID                                   ELSE TStockIOBill.JMoveInStockID                              END," & _
                "                   JSecondDeptID = CASE TStockIOBill.JBillType                                        WHEN 1103 THEN TStockIOBill.JSecondDeptID                                        ELSE TStockIOBill.JDeptID                                   END," & _
                "                   JSecondStockID = CASE TStockIOBill.JBillType                                         WHEN 1103 THEN TStockIOBill.JMoveInStockID                                         ELSE TStockIOBill.JStockID                                    END," & _
                "                   TStockIOGrid.JGoodsID,                   JCurrentInQty = TStockIOGrid.JGridQty," & _
                "                   JCurrentInPrice = CASE TStockIOBill.JBillType                                          WHEN 1216 THEN TStockIOGrid.JGridPrice                                          ELSE ISNULL(VSaleCostPrice.JCostPrice, 0)                                     END," & _
                "                   JCurrentInAmt = CASE TStockIOBill.JBillType                                        WHEN 1216 THEN TStockIOGrid.JGridAmt                                        ELSE ROUND(                                                 TStockIOGrid.JGridQty * ISNULL(VSaleCostPrice.JCostPrice, 0),                                                 2                                             )                                   END," & _
                "                   JCurrentOutQty = 0.0,                   JCurrentOutPrice = 0.0,                   JCurrentOutAmt = 0.0,                   JUseID = TStockIOBill.JUseID,                   TStockIOBill.JChkrID,                   TStockIOBill.JSupClientID,                   TStockIOBill.JHandleID," & _
                "                   TStockIOBill.JMemo,                   TStockIOBill.JOperType            FROM   TStockIOBill                   LEFT OUTER JOIN (                            SELECT JID,                                   JBillID,                                   JGoodsID," & _
                "                                   JGridQty = CASE                                                    WHEN JMultiUnitID > 0 THEN JGridQty * JTransRate                                                   ELSE JGridQty                                              END,                                   JGridAmt," & _
                "                                   JGridPrice = CASE                                                      WHEN JMultiUnitID > 0 AND JTransRate > 0 THEN JGridPrice / JTransRate                                                     ELSE JGridPrice                                                END," & _
                "                            JOldPrice,                            JCostPrice,                            JTaxRate,                            JDiscRate,                            JUseID,                            JUseBillType,                            JMemo,                            JClrPrice,                            JOrderID," & _
                "                            JBatchCode,                            JProductiveDaten,                            JExpirationDaten,                            JSharedFeeAmt,                            JStockOutQty,                            JIsPresent,                            JSetID,                            JExchangeRate," & _
                "                            JFCurrencyPrice,                            JFCurrencyAmt,                            JPointSalePrice,                            JMultiUnitID,                            JMultiUnitText,                            JTransRate FROM TStockIOGrid                        ) AS TStockIOGrid" & _
                "                        ON  TStockIOGrid.JBillID = TStockIOBill.JID                   LEFT OUTER JOIN VSaleCostPrice                        ON  VSaleCostPrice.JYear = YEAR(TStockIOBill.JBillDate)                        AND VSaleCostPrice.JMonth = MONTH(TStockIOBill.JBillDate)" & _
                "                        AND VSaleCostPrice.JDeptID = CASE TStockIOBill.JBillType                                                          WHEN 1103 THEN TStockIOBill.JSecondDeptID                                                          ELSE TStockIOBill.JDeptID                                                     END" & _
                "                        AND VSaleCostPrice.JGoodsID = TStockIOGrid.JGoodsID            WHERE  TStockIOBill.JUseID >= 0                   AND JBillType IN (1103, 1205, 1216)            UNION ALL" & _
                "            SELECT TConstructionBill.JID,                   TConstructionBill.JBillDate,                   TConstructionBill.JBillCode,                   TConstructionBill.JBillType,                   TConstructionBill.JDeptID,                   TConstructionBill.JStockID," & _
                "                   JSecondDeptID = 0,                   JSecondStockID = 0,                   TConstructionBill.JGoodsID," & _
                "                   JCurrentInQty = CASE TConstructionBill.JBillType                                        WHEN 1110 THEN TConstructionBill.JStrucQty                                        ELSE 0.0                                   END," & _
                "                   JCurrentInPrice = CASE TConstructionBill.JBillType                                          WHEN 1110 THEN CASE                                            WHEN TConstructionBill.JStrucQty <> 0 THEN TConstructionBill.JBillAmt / TConstructionBill.JStrucQty" & _
                "                                                              ELSE 0.0                                                         END                                          ELSE 0.0                                     END," & _
                "                   JCurrentInAmt = CASE TConstructionBill.JBillType                                        WHEN 1110 THEN TConstructionBill.JBillAmt                                        ELSE 0.0                                   END," & _
                "                   JCurrentOutQty = CASE TConstructionBill.JBillType                                         WHEN 1210 THEN TConstructionBill.JStrucQty                                         ELSE 0.0                                    END," & _
                "                   JCurrentOutPrice = CASE TConstructionBill.JBillType                                           WHEN 1210 THEN CASE                                        WHEN TConstructionBill.JStrucQty <> 0 THEN TConstructionBill.JBillAmt / TConstructionBill.JStrucQty" & _
                "                                                               ELSE 0.0                                                          END                                           ELSE 0.0                                      END," & _
                "                   JCurrentOutAmt = CASE TConstructionBill.JBillType                                         WHEN 1210 THEN TConstructionBill.JBillAmt                                         ELSE 0.0                                    END," & _
                "                   TConstructionBill.JUseID,                   TConstructionBill.JChkrID,                   JSupClientID = 0,                   TConstructionBill.JHandleID,                   TConstructionBill.JMemo,                   JOperType = 0            FROM   TConstructionBill" & _
                "            WHERE  TConstructionBill.JUseID >= 0                   AND TConstructionBill.JBillType IN (1110, 1210)            UNION ALL            SELECT TConstructionBill.JID,                   TConstructionBill.JBillDate,                   TConstructionBill.JBillCode," & _
                "                   JBillType = CASE TConstructionBill.JBillType                                    WHEN 1110 THEN 1211                                    WHEN 1210 THEN 1111                                    ELSE 0                               END," & _
                "                   TStock.JDeptID,                   TConstructionGrid.JStockID,                   JSecondDeptID = 0,                   JSecondStockID = 0,                   TConstructionGrid.JGoodsID," & _
                "                   JCurrentInQty = CASE TConstructionBill.JBillType                                        WHEN 1210 THEN TConstructionGrid.JGridQty                                        ELSE 0.0                                   END," & _
                "                   JCurrentInPrice = CASE TConstructionBill.JBillType                                          WHEN 1210 THEN TConstructionGrid.JGridPrice                                          ELSE 0.0                                     END," & _
                "                   JCurrentInAmt = CASE TConstructionBill.JBillType                                        WHEN 1210 THEN TConstructionGrid.JGridAmt                                        ELSE 0.0                                   END," & _
                "                   JCurrentOutQty = CASE TConstructionBill.JBillType                                         WHEN 1110 THEN TConstructionGrid.JGridQty                                         ELSE 0.0                                    END," & _
                "                   JCurrentOutPrice = CASE TConstructionBill.JBillType                                           WHEN 1110 THEN TConstructionGrid.JGridPrice                                           ELSE 0.0                                      END," & _
                "                   JCurrentOutAmt = CASE TConstructionBill.JBillType                                         WHEN 1110 THEN TConstructionGrid.JGridAmt                                         ELSE 0.0                                    END," & _
                "                   TConstructionBill.JUseID,                   TConstructionBill.JChkrID,                   JSupClientID = 0,                   TConstructionBill.JHandleID,                   TConstructionGrid.JMemo,                   JOperType = 0            FROM   TConstructionGrid" & _
                "                   LEFT OUTER JOIN TConstructionBill                        ON  TConstructionGrid.JBillID = TConstructionBill.JID                   LEFT OUTER JOIN TStock                        ON  TStock.JID = TConstructionGrid.JStockID" & _
                "            WHERE  TConstructionBill.JUseID >= 0                   AND TConstructionBill.JBillType IN (1110, 1210)            UNION ALL            SELECT JID = 0,                   JBillDate = CONVERT(CHAR(20), JBillDate, 120),                   JBillCode = ''," & _
                "                   JBillType = 1207,                   JDeptID,                   JStockID,                   JSecondDeptID = 0,                   JSecondStockID = 0,                   JGoodsID,                   JCurrentInQty = 0.0,                   JCurrentInPrice = 0.0,                   JCurrentInAmt = 0.0," & _
                "                   JCurrentOutQty = SUM(JGridQty),                   JCurrentOutPrice = CASE SUM(JGridQty)                                           WHEN 0 THEN 0                                           ELSE SUM(JGridAmt) / SUM(JGridQty)                                      END," & _
                "                   JCurrentOutAmt = SUM(JGridAmt),                   JUseID = 0,                   JChkrID = 0,                   JSupClientID = 0,                   JHandleID = 0,                   JMemo = '',                   JOperType = 0            FROM   VPosBillList" & _
                "            GROUP BY                   CONVERT(CHAR(20), JBillDate, 120),                   JDeptID,                   JStockID,                   JGoodsID            UNION ALL" & _
                "            SELECT TAdjBill.JID,                   TAdjBill.JBillDate,                   TAdjBill.JBillCode,                   TAdjBill.JBillType,                   TAdjBill.JDeptID,                   TAdjBill.JStockID,                   JSecondDeptID = 0,                   JSecondStockID = 0," & _
                "                   TAdjGrid.JGoodsID,                   JCurrentInQty = 0.0,                   JCurrentInPrice = 0.0,                   JCurrentInAmt = TAdjGrid.JGridAmt,                   JCurrentOutQty = 0.0,                   JCurrentOutPrice = 0.0,                   JCurrentOutAmt = 0.0," & _
                "                   JUseID = TAdjBill.JUseID,                   TAdjBill.JChkrID,                   TAdjBill.JSupClientID,                   TAdjBill.JHandleID,                   TAdjBill.JMemo,                   JOperType = 0            FROM   TAdjBill" & _
                "                   LEFT OUTER JOIN (                            SELECT JID,                                   JBillID,                                   JGoodsID,                                   JSaleQty," & _
                "                                   JGridQty = CASE                                                    WHEN JMultiUnitID > 0 THEN JGridQty * JTransRate                                                   ELSE JGridQty                                              END,                                   JGridAmt," & _
                "                                   JGridPrice = CASE                                                      WHEN JMultiUnitID > 0                            AND JTransRate > 0 THEN JGridPrice / JTransRate ELSE JGridPrice END," & _
                "                            JOldPrice,                            JUseID,                            JOrderID,                            JMultiUnitID,                            JMultiUnitText,                            JTransRate                            FROM TAdjGrid                        ) AS TAdjGrid" & _
                "                        ON  TAdjGrid.JBillID = TAdjBill.JID            WHERE  TAdjBill.JUseID >= 0                   AND TAdjBill.JBillType = 1404                   AND TAdjBill.JInventType = 1        ) AS TGoodsIOSList" & _
                "        LEFT OUTER JOIN TGoods             ON  TGoods.JID = TGoodsIOSList.JGoodsID        LEFT OUTER JOIN TBillInfo             ON  TGoodsIOSList.JBillType = TBillInfo.JID        LEFT OUTER JOIN TSupClient             ON  TSupClient.JID = TGoodsIOSList.JSupClientID" & _
                "        LEFT OUTER JOIN TDepartment             ON  TDepartment.JID = TGoodsIOSList.JSupClientID        LEFT OUTER JOIN TEmployee             ON  TEmployee.JID = TGoodsIOSList.JHandleID        LEFT OUTER JOIN TDepartment AS TSecondDept             ON  TSecondDept.JID = TGoodsIOSList.JSecondDeptID" & _
                "        LEFT OUTER JOIN TStock             ON  TStock.JID = TGoodsIOSList.JStockID        LEFT OUTER JOIN TStock AS TSecondStock             ON  TSecondStock.JID = TGoodsIOSList.JSecondStockID" & _
                "        LEFT OUTER JOIN (SELECT * FROM TGoodsAuxAtt WHERE JFunctionID = 30020) TGoodsAuxAtt             ON  TGoodsAuxAtt.JID = TGoods.JColorID WHERE  TGoods.JMainProductsMark BETWEEN 0 AND 9 "
        ' Later branches add the following rows. Transfer receipts for types 1103, 1205 and 1216
        ' swap to the receiving department and stock, except for 1103, and relabel 1205 as 1107
        ' and 1216 as 1116. Except for 1216, they are priced from VSaleCostPrice for the bill's
        ' year, month, department and goods. Construction heads give inbound rows for 1110 and
        ' outbound rows for 1210. Their grid lines run the opposite way under labels 1211 and
        ' 1111. VPosBillList sales are summed per date text, department, stock and goods as type
        ' 1207. Adjustments of type 1404 with JInventType 1 add inbound amount only. JDeptID comes
        ' from the stock row. The final filter keeps goods marked 0 to 9, which also drops rows
        ' with no TGoods match.
        PRunTransCmd(m_sTransSQL)

        ' Redefines the purchase order progress view. Order lines of type 1301 with JUseID not -1
        ' are matched to summed receipt lines of types 1101, 1102 and 1108 that point at order
        ' type 1301. The match is on grid id, bill type, goods and multi-unit id. A positive
        ' receipt JUseID is used as is; otherwise abs(JUseID/10) is used, so an integer -1230 maps
        ' to 123. Receipts are grouped by receiving bill type as well. An order line received
        ' under two different types therefore joins two rows and is listed twice.
        m_sTransSQL = "alter VIEW VPOrderCarryOutStatus  as  select OB.JID,OB.JGridID,OB.JBillType,OB.JBillDate,          " & _
                vbTab & "OB.JBillCode,OB.JDeptID,JDeptCode=isnull(TDepartment.JClassCode,''),          " & _
                vbTab & "JDeptName=isnull(TDepartment.JClassName,''),OB.JStockID,            JStockCode=TStock.JClassCode,JStockName=TStock.JClassName,OB.JHandleID,           JHandleName=isnull(TEmployee.JEmpName,''),OB.JChkrID," & _
                vbTab & "  " & _
                vbTab & "OB.JSupClientID,JSupClientCode=isnull(TSupClient.JSupClientCode,''),          " & _
                vbTab & "JSupClientName=isnull(TSupClient.JSupClientName,''),JUseBillType=isnull(S_B.JBillType,0),  " & _
                vbTab & "TGoods.JClassID,OB.JGoodsID,TGoods.JGoodsCode,TGoods.JGoodsName, TGoods.JBarCode,         " & _
                vbTab & "TGoods.JModel, " & _
                vbTab & "JUnit=case OB.JMultiUnitID when 0 then TGoods.JUnit else ISNULL(TMultiUnit.JUnit,'') end, " & _
                vbTab & "OB.JMultiUnitID,  " & _
                vbTab & "OB.JMultiUnitText, " & _
                vbTab & "ob.JTransRate, " & _
                vbTab & "JBillColorName ,  " & _
                vbTab & "JColorName=case when TGoods.JColorID=0 then '' else TGoods.JGoodsAttribute end ,       OB.JGridQty,          " & _
                "JGridPrice=convert(DECIMAL(18,6), case OB.JGridQty when 0 then 0 else round (OB.JGridAmt/OB.JGridQty,6) end),     OB.JDiscRate,       OB.JTaxRate,        OB.JGridAmt,          " & _
                "JCarryOutQty=isnull(S_B.JGridQty,0.0),              JCarryOut1Amt= isnull(S_B.JGridQty,0.0) * isnull(round(OB.JGridAmt/nullif(OB.JGridQty,0),6),0),           " & _
                "JBalanceQty=case when OB.JGridQty>isnull(S_B.JGridQty,0.0) then OB.JGridQty-isnull(S_B.JGridQty,0.0) ELSE 0 end,              " & _
                "JBalanceAmt=CASE when OB.JGridQty>isnull(S_B.JGridQty,0.0)                       THEN OB.JGridAmt-isnull(S_B.JGridQty,0.0) * isnull(round(OB.JGridAmt/OB.JGridQty,6),0)                 ELSE 0                  END ,         " & _
                "JCarryOutID=case when OB.JGridQty>isnull(S_B.JGridQty,0) then 0 else 1 end,          " & _
                vbTab & "JCarryOutStatus=case when OB.JGridQty>isnull(S_B.JGridQty,0) then 0 else 1 end, " & _
                vbTab & "JCarryOutStatusTxt=case when OB.JGridQty>isnull(S_B.JGridQty,0) then '未完成' else '完成'end,            " & _
                vbTab & "JUseAuxID=case when (JAuxClassID1 > 0 or JAuxClassID2 > 0 or JUseAuxID > 0) then 1 else 0 END from           " & _
                vbTab & "(select b.JID,b.JBillType,b.JBillDate,          " & _
                vbTab & "b.JBillCode,b.JDeptID,b.JStockID,JHandleID,b.JChkrID,b.JSupClientID,          " & _
                vbTab & "g.JID as JGridID,g.JGoodsID,g.JGridQty,JGridPrice,g.JGridAmt,JBillColorName = JColorName, " & _
                vbTab & "g.JMultiUnitID,g.JMultiUnitText,g.JTransRate,JDiscRate,g.JTaxRate            " & _
                vbTab & "from TOrderBill b            " & _
                vbTab & "left outer join TOrderGrid g on g.JBillID=b.JID          " & _
                vbTab & "where b.JBillType=1301 and b.JUseID<>-1 )          as OB          left outer join           " & _
                vbTab & "(select b.JBillType,g.JUseBillType, " & _
                vbTab & "JUseID=case when g.JUseID>0 then g.JUseID else abs(g.JUseID/10) end, " & _
                vbTab & "g.JGoodsID,g.JMultiUnitID,          " & _
                vbTab & "JGridQty=sum(g.JGridQty)          " & _
                vbTab & "from TStockIOBill b           " & _
                vbTab & "left outer join TStockIOGrid g on g.JBillID=b.JID          " & _
                vbTab & "where b.JBillType in (1101,1102,1108) and g.JUseBillType=1301 and b.JUseID<>-1          " & _
                vbTab & "group by b.JBillType,g.JUseBillType,case when g.JUseID>0 then g.JUseID else abs(g.JUseID/10) end, " & _
                vbTab & "g.JGoodsID,g.JMultiUnitID)          " & _
                vbTab & "as S_B          on S_B.JUseID=OB.JGridID and  S_B.JUseBillType=OB.JBillType and  " & _
                vbTab & "S_B.JGoodsID=OB.JGoodsID AND S_B.JMultiUnitID=OB.JMultiUnitID           left outer join TDepartment on TDepartment.JID=OB.JDeptID          left outer join TSupClient on TSupClient.JID=OB.JSupClientID          " & _
                "left outer join TGoods on TGoods.JID=OB.JGoodsID    left outer join TGoodsAuxAtt on TGoodsAuxAtt.JID=TGoods.JColorID   left outer join TStock on TStock.JID=OB.JStockID       left outer join TEmployee on TEmployee.JID=OB.JHandleID     LEFT outer join TMultiUnit on TMultiUnit.JID=OB.JMultiUnitID  "
        ' For an order of 10 worth 50 with 4 received, the unit price is 5, JCarryOut1Amt is 20,
        ' JBalanceQty is 6 and JBalanceAmt is 30. JCarryOutStatus is then 0 with the unfinished
        ' text. Once receipts reach or pass 10, the balances become 0 and the status is 1. NULLIF
        ' stops a zero ordered quantity from dividing in JCarryOut1Amt. JBalanceAmt divides only
        ' when the ordered quantity exceeds the received one. JColorName is '' when the goods has
        ' colour id 0, and the goods attribute text otherwise.
        PRunTransCmd(m_sTransSQL)

        ' Builds the same progress logic for sales orders. Order type 1302 is matched against
        ' summed lines of delivery type 1201 whose JUseBillType is 1302. The JUseID normalisation,
        ' the four-part match and the balance and status rules are the same as in the purchase
        ' view. For example, 10 ordered with 10 delivered gives balance 0 and status 1. This
        ' definition has no JTaxRate column, in the order subquery or in the output. A caller that
        ' reads both progress views cannot expect identical column lists.
        m_sTransSQL = "alter VIEW VSOrderCarryOutStatus          as  select OB.JID,OB.JGridID,OB.JBillType,OB.JBillDate,          " & _
                vbTab & "OB.JBillCode,OB.JDeptID,JDeptCode=isnull(TDepartment.JClassCode,''),          " & _
                vbTab & "JDeptName=isnull(TDepartment.JClassName,''),OB.JStockID,            JStockCode=TStock.JClassCode,JStockName=TStock.JClassName,OB.JHandleID,           JHandleName=isnull(TEmployee.JEmpName,''),OB.JChkrID," & _
                vbTab & "  " & _
                vbTab & "OB.JSupClientID,JSupClientCode=isnull(TSupClient.JSupClientCode,''),          " & _
                vbTab & "JSupClientName=isnull(TSupClient.JSupClientName,''),JUseBillType=isnull(S_B.JBillType,0),          " & _
                vbTab & "TGoods.JClassID,OB.JGoodsID,TGoods.JGoodsCode,TGoods.JGoodsName, TGoods.JBarCode,    " & _
                vbTab & "TGoods.JModel, " & _
                vbTab & "JUnit=case OB.JMultiUnitID when 0 then TGoods.JUnit else ISNULL(TMultiUnit.JUnit,'') end, " & _
                vbTab & "OB.JMultiUnitID,  " & _
                vbTab & "OB.JMultiUnitText, " & _
                vbTab & "ob.JTransRate, " & _
                vbTab & "JBillColorName ,  " & _
                vbTab & "JColorName=case when TGoods.JColorID=0 then '' else TGoods.JGoodsAttribute end ,       OB.JGridQty,          " & _
                "JGridPrice=convert(DECIMAL(18,6), case OB.JGridQty when 0 then 0 else round(OB.JGridAmt/OB.JGridQty,6) end),     OB.JDiscRate,          OB.JGridAmt,          " & _
                "JCarryOutQty=isnull(S_B.JGridQty,0.0),              JCarryOut1Amt= isnull(S_B.JGridQty,0.0) * isnull(round(OB.JGridAmt/nullif(OB.JGridQty,0),6),0),        " & _
                "JBalanceQty=case when OB.JGridQty>isnull(S_B.JGridQty,0.0) then OB.JGridQty-isnull(S_B.JGridQty,0.0) ELSE 0 end,              " & _
                "JBalanceAmt=CASE when OB.JGridQty>isnull(S_B.JGridQty,0.0)                       THEN OB.JGridAmt-isnull(S_B.JGridQty,0.0) * isnull(round(OB.JGridAmt/OB.JGridQty,6),0)                 ELSE 0                  END ,          " & _
                "JCarryOutID=case when OB.JGridQty>isnull(S_B.JGridQty,0) then 0 else 1 end,          " & _
                vbTab & "JCarryOutStatus=case when OB.JGridQty>isnull(S_B.JGridQty,0) then 0 else 1 end, " & _
                vbTab & "JCarryOutStatusTxt=case when OB.JGridQty>isnull(S_B.JGridQty,0) then '未完成' else '完成'end,            " & _
                vbTab & "JUseAuxID=case when (JAuxClassID1 > 0 or JAuxClassID2 > 0 or JUseAuxID > 0) then 1 else 0 END from           " & _
                vbTab & "(select b.JID,b.JBillType,b.JBillDate,          " & _
                vbTab & "b.JBillCode,b.JDeptID,b.JStockID,JHandleID,b.JChkrID,b.JSupClientID,          " & _
                vbTab & "g.JID as JGridID,g.JGoodsID,g.JGridQty,JGridPrice,g.JGridAmt,JBillColorName = JColorName, " & _
                vbTab & "g.JMultiUnitID,g.JMultiUnitText,g.JTransRate,JDiscRate           " & _
                vbTab & "from TOrderBill b            " & _
                vbTab & "left outer join TOrderGrid g on g.JBillID=b.JID          " & _
                vbTab & "where b.JBillType=1302 and b.JUseID<>-1 )          as OB          left outer join           " & _
                vbTab & "(select b.JBillType,g.JUseBillType, " & _
                vbTab & "JUseID=case when g.JUseID>0 then g.JUseID else abs(g.JUseID/10) end, " & _
                vbTab & "g.JGoodsID,g.JMultiUnitID,          " & _
                vbTab & "JGridQty=sum(g.JGridQty)          " & _
                vbTab & "from TStockIOBill b           " & _
                vbTab & "left outer join TStockIOGrid g on g.JBillID=b.JID          " & _
                vbTab & "where b.JBillType = 1201 and g.JUseBillType=1302 and b.JUseID<>-1          " & _
                vbTab & "group by b.JBillType,g.JUseBillType,case when g.JUseID>0 then g.JUseID else abs(g.JUseID/10) end, " & _
                vbTab & "g.JGoodsID,g.JMultiUnitID)          " & _
                vbTab & "as S_B          on S_B.JUseID=OB.JGridID and  S_B.JUseBillType=OB.JBillType and  " & _
                vbTab & "S_B.JGoodsID=OB.JGoodsID AND S_B.JMultiUnitID=OB.JMultiUnitID           left outer join TDepartment on TDepartment.JID=OB.JDeptID          left outer join TSupClient on TSupClient.JID=OB.JSupClientID          " & _
                "left outer join TGoods on TGoods.JID=OB.JGoodsID    left outer join TGoodsAuxAtt on TGoodsAuxAtt.JID=TGoods.JColorID   left outer join TStock on TStock.JID=OB.JStockID       left outer join TEmployee on TEmployee.JID=OB.JHandleID     LEFT outer join TMultiUnit on TMultiUnit.JID=OB.JMultiUnitID  "
        ' Quantities compared here are raw grid quantities on both sides, with no JTransRate
        ' conversion. The comparison is meaningful only when the order line and the delivery line
        ' use the same unit. The JMultiUnitID equality in the join keeps lines in different units
        ' from matching each other.
        PRunTransCmd(m_sTransSQL)


        ' Redefines the stock count comparison view. A FULL OUTER JOIN pairs book lines of type
        ' 1403 (JUseID >= 0) with counted quantities of type 1407 (JUseID > 0). The counted
        ' quantities are summed per referenced book bill, goods and both attribute ids. Quantities
        ' are converted by JTransRate unless it is 0. JOverOrShortQty is counted minus book. With
        ' a book quantity of 20 and a count of 18 it is -2, and JPointSaleAmt is that difference
        ' times the point-of-sale price. A goods counted but not on the book still appears, with
        ' its ids taken from the counted side through ISNULL.
        m_sTransSQL = "alter view VInventCompare as          SELECT ISNULL(TBookBill.JID, TFirmBill.JUseID) AS JBillID, ISNULL(TBookBill.JGoodsID,       TFirmBill.JGoodsID) AS JGoodsID, TGoods.JGoodsCode,              TGoods.JGoodsName, TGoods.JModel,            JUnit= TGoods.JUnit,             " & _
                "JBrandName =isnull(TBrand.JClassName,''),JColorName=isnull(TGoods.JGoodsAttribute,''),         " & _
                "JMultiUnitID=case when isnull(TBookBill.JMultiUnitID,0)=0 then case when isnull(JFirmMulID,0)=0 then 0 else isnull(JFirmMulID,0)end                        else isnull(TBookBill.JMultiUnitID,0) end,          " & _
                "JTransRate=case when isnull(TBookBill.JTransRate,1)=1 then case when isnull(JFirmTransRate,1)=1 then 1 else isnull(JFirmTransRate,1)end                        else isnull(TBookBill.JTransRate,1) end,          " & _
                "JMultiUnitText=isnull(JMultiUnitText,''),JBookMulText=isnull(JMultiUnitText,''), JFirmMulText=isnull(JFirmMulText,''),                      " & _
                "TGoods.JBarCode, ISNULL(TBookBill.JAuxAttID1, TFirmBill.JAuxAttID1)              AS JAuxAttID1, ISNULL(TGoodsAuxAtt1.JClassCode, '') AS JAuxAttCode1,              ISNULL(TGoodsAuxAtt1.JClassName, '') AS JAuxAttName1,              " & _
                "ISNULL(TGoodsAuxAtt2.JClassCode, '') AS JAuxAttCode2,              ISNULL(TGoodsAuxAtt2.JClassName, '') AS JAuxAttName2,              ISNULL(TBookBill.JAuxAttID2, TFirmBill.JAuxAttID2) AS JAuxAttID2,            " & _
                "JStockQty=isnull(JStockQty,0),JGridQty=isnull(JGridQty,0), JOverOrShortQty=isnull(JGridQty,0)-isnull(JStockQty,0),        " & _
                "isnull(TBookBill.JPointSalePrice,TFirmBill.JPointSalePrice) as JPointSalePrice,         " & _
                "JPointSaleAmt=isnull(TBookBill.JPointSalePrice,TFirmBill.JPointSalePrice)*           (ISNULL(TFirmBill.JGridQty, 0) - ISNULL(TBookBill.JStockQty, 0))           FROM (      " & _
                vbTab & vbTab & "SELECT TInventTableBill.JID, TInventTableGrid.JGoodsID,JMultiUnitID=0,                       JTransRate=1,JMultiUnitText,           " & _
                vbTab & vbTab & vbTab & "   TInventTableGrid.JAuxAttID1, TInventTableGrid.JAuxAttID2, " & _
                vbTab & vbTab & vbTab & "   JStockQty=case when JTransRate=0 then JStockQty else JStockQty * JTransRate end,                    TInventTableGrid.JPointSalePrice         " & _
                vbTab & vbTab & "FROM TInventTableBill LEFT OUTER JOIN         " & _
                vbTab & vbTab & vbTab & "  TInventTableGrid ON TInventTableGrid.JBillID = TInventTableBill.JID        " & _
                vbTab & vbTab & "WHERE TInventTableBill.JBillType = 1403 AND TInventTableBill.JUseID >= 0               )            TBookBill           " & _
                "FULL OUTER JOIN                 (                SELECT TInventTableBill.JUseID, TInventTableGrid.JGoodsID,JFirmMulID=0,                   JFirmTransRate=1,JFirmMulText='',                   " & _
                "TInventTableGrid.JAuxAttID1, TInventTableGrid.JAuxAttID2,                       JGridQty = SUM(case when JTransRate=0 then JGridQty else JGridQty * JTransRate end),                    " & _
                "max(TInventTableGrid.JPointSalePrice) as JPointSalePrice                FROM TInventTableBill                 LEFT OUTER JOIN TInventTableGrid ON TInventTableGrid.JBillID = TInventTableBill.JID                  " & _
                "WHERE TInventTableBill.JBillType = 1407 AND                       TInventTableBill.JUseID > 0               " & _
                "GROUP BY TInventTableBill.JUseID, TInventTableGrid.JGoodsID,                   TInventTableGrid.JAuxAttID1, TInventTableGrid.JAuxAttID2            )            " & _
                "TFirmBill ON  TFirmBill.JUseID = TBookBill.JID AND TFirmBill.JGoodsID = TBookBill.JGoodsID AND              TFirmBill.JAuxAttID1 = TBookBill.JAuxAttID1 AND              TFirmBill.JAuxAttID2 = TBookBill.JAuxAttID2          " & _
                "LEFT OUTER JOIN TGoods ON TGoods.JID = ISNULL(TBookBill.JGoodsID, TFirmBill.JGoodsID)    " & _
                "LEFT OUTER JOIN TGoodsAuxAtt TGoodsAuxAtt1 ON TGoodsAuxAtt1.JID = ISNULL(TBookBill.JAuxAttID1, TFirmBill.JAuxAttID1)         " & _
                "LEFT OUTER JOIN TGoodsAuxAtt TGoodsAuxAtt2 ON TGoodsAuxAtt2.JID = ISNULL(TBookBill.JAuxAttID2, TFirmBill.JAuxAttID2)       " & _
                "LEFT OUTER JOIN TBrand ON TGoods.JBrandID = TBrand.JID    "
        ' Both subqueries set the multi-unit id to the literal 0 and the rate to the literal 1. So
        ' the CASE chains yield JMultiUnitID 0 and JTransRate 1 on every row. Pairing uses plain
        ' equality on the attribute ids, so a row whose attribute id is NULL on either side does
        ' not pair and is listed separately.
        PRunTransCmd(m_sTransSQL)

        ' Redefines the single-stock balance procedure. @iPara6 is the 41006 system value times
        ' 100, and @iPara7 is the 41007 value. Together they form a year-month key compared with
        ' year(JBillDate)*100+month(JBillDate). If 41006 holds 2010 and 41007 holds 7, the keys
        ' are 201007 and its successor 201008. When 41007 is 12, the successor is @iPara6+101, for
        ' example 201101. Opening quantities come from TStockAcc. Bill lines in those two months
        ' before @sEndDate add to JNowQty and JEnsendQty with a sign: positive for the listed
        ' receipt types, negative otherwise. JStockQty and JCurOutQty count only the first month.
        m_sTransSQL = "alter  PROCEDURE CGoodsStock2            (" & _
                vbTab & "@sEndDate varchar(30)='2007-12-31',                     @sFields varchar(1000)='* ',                    @sCon varchar(1000)='',               @iStockID int =0          )            as             " & _
                "DECLARE @SQL     VARCHAR(7000)           declare @iPara6  int       declare @iPara7  int               IF EXISTS (SELECT name FROM sysobjects                WHERE name = 'tmpGoodsStock')             DROP table tmpGoodsStock            begin        " & _
                "set @iPara6= (select JPara from TSystemPara where JID=41006 )*100          set @iPara7= (select JPara from TSystemPara where JID=41007)               " & _
                "select JDeptID,JStockID,JGoodsID,JCurOutQty=sum(JCurOutQty),JStockQty=sum(JStockQty),                      JNowQty=sum(JNowQty),JKeepQty=sum(JKeepQty),JEnsendQty=sum(JEnsendQty)   into #tmpGoodsStock                       from (                     " & _
                "select JDeptID,JStockID,JGoodsID,JCurOutQty=0.0,JStockQty=JOpenQty,JNowQty=JOpenQty,                          JKeepQty=0.0,JEnsendQty=JOpenQty                          from TStockAcc     where JStockID=@iStockID                union all                          " & _
                "select TStockIOBill.JDeptID,TStockIOBill.JStockID,TStockIOGrid.JGoodsID,                    " & _
                "JCurOutQty=case year(JBillDate)*100+month(JBillDate) when (select JPara                      from TSystemPara where JID=41006)*100+@iPara7                          then case when TStockIOBill.JBillType in (1101,1102,1103,1104,1299,1106,1108)                          then 0.0 else case when JMultiunitID >0 then TStockIOGrid.JGridQty*JTransRate else tStockIOGrid.JGridQty end end else 0.0 end,                          " & _
                "JStockQty=case year(JBillDate)*100+month(JBillDate) when (select JPara                    from TSystemPara where JID=41006)*100+@iPara7                          then case when TStockIOBill.JBillType in (1101,1102,1103,1104,1299,1106,1108)                          then case when JMultiunitID >0 then TStockIOGrid.JGridQty*JTransRate else tStockIOGrid.JGridQty end                    else -case when JMultiunitID >0 then TStockIOGrid.JGridQty*JTransRate else tStockIOGrid.JGridQty end end else 0.0 end,                          " & _
                "JNowQty=case when TStockIOBill.JBillType in (1101,1102,1103,1104,1299,1106,1108)                          then case when JMultiunitID >0 then TStockIOGrid.JGridQty*JTransRate else tStockIOGrid.JGridQty end                    else -case when JMultiunitID >0 then TStockIOGrid.JGridQty*JTransRate else tStockIOGrid.JGridQty end end,                          JKeepQty=0.0,                          " & _
                "JEnsendQty=case when TStockIOBill.JBillType in (1101,1102,1103,1104,1299,1106,1108)                          then case when JMultiunitID >0 then TStockIOGrid.JGridQty*JTransRate else tStockIOGrid.JGridQty end                    else -case when JMultiunitID >0 then TStockIOGrid.JGridQty*JTransRate else tStockIOGrid.JGridQty end end                          " & _
                "from TStockIOBill                           left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID                   where TStockIOBill.JUseID>=0 and (TStockIOBill.JBillType                           in (1102,1103,1104,1106,1108,1202,1203,1204,1205,1216,1206,1208)                       " & _
                "or (TStockIOBill.JBillType in (1101,1199,1201,1299) and TStockIOBill.JDeptID                           in (select JDeptID from TDeptPara where JParaID=7007 and JPara=0)))                 " & _
                "and year(TStockIOBill.JBillDate)*100+month(TStockIOBill.JBillDate)                  in (@iPara6                          +@iPara7,                          case when @iPara7=12 then @iPara6+101 else @iPara6                          +@iPara7+1 end)                           " & _
                "and TStockIOBill.JPurchSaleMethod not in (4002,5002) and TStockIOBill.JBillDate<@sEndDate                        and JStockID=@iStockID                    union all                          " & _
                "select JDeptID=TStockIOBill.JSecondDeptID,JStockID=TStockIOBill.JMoveInStockID,                          TStockIOGrid.JGoodsID,JCurOutQty=0.0,                          " & _
                "JStockQty=case year(JBillDate)*100+month(JBillDate)                           when @iPara6                          +@iPara7                          then case when JMultiunitID >0 then TStockIOGrid.JGridQty*JTransRate else tStockIOGrid.JGridQty end else 0.0 end,                          " & _
                "JNowQty=case when JMultiunitID >0 then TStockIOGrid.JGridQty*JTransRate else tStockIOGrid.JGridQty end,                   JKeepQty=0.0,JEnsendQty=case when JMultiunitID >0 then TStockIOGrid.JGridQty*JTransRate else tStockIOGrid.JGridQty end                          " & _
                "from TStockIOBill                           left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID                  where TStockIOBill.JBillType in (1205,1216) and TStockIOBill.JUseID>=0                   " & _
                "and year(TStockIOBill.JBillDate)*100+month(TStockIOBill.JBillDate)                 in (@iPara6                          +@iPara7,                          case when @iPara7=12 then @iPara6+101 else @iPara6                          +@iPara7+1 end)                         " & _
                "and TStockIOBill.JBillDate<@sEndDate                            and JMoveInStockID=@iStockID                   union all                        " & _
                "select TConstructionBill.JDeptID,TConstructionBill.JStockID,TConstructionBill.JGoodsID,                          " & _
                "JCurOutQty=case year(JBillDate)*100+month(JBillDate) when (select JPara                      from TSystemPara where JID=41006)*100+@iPara7                          then case when TConstructionBill.JBillType in (1110) then 0.0                           else TConstructionBill.JStrucQty end else 0.0 end,                          " & _
                "JStockQty=case year(JBillDate)*100+month(JBillDate) when (select JPara                     from TSystemPara where JID=41006)*100+@iPara7                          then case when TConstructionBill.JBillType in (1110) then TConstructionBill.JStrucQty                           else -TConstructionBill.JStrucQty end else 0.0 end,                          " & _
                "JNowQty=case when TConstructionBill.JBillType in (1110) then TConstructionBill.JStrucQty                           else -TConstructionBill.JStrucQty end,                          JKeepQty=0.0,                          " & _
                "JEnsendQty=case when TConstructionBill.JBillType in (1110) then TConstructionBill.JStrucQty                           else -TConstructionBill.JStrucQty end                          from TConstructionBill                           " & _
                "where TConstructionBill.JUseID>=0 and TConstructionBill.JBillType in (1110,1210)                           and year(TConstructionBill.JBillDate)*100+month(TConstructionBill.JBillDate)                           " & _
                "in (@iPara6                          +@iPara7,                          case when @iPara7=12 then @iPara6+101 else @iPara6                          +@iPara7+1 end)                         and TConstructionBill.JBillDate<@sEndDate                              and JStockID=@iStockID                  union all                         " & _
                "select TStock.JDeptID,TConstructionGrid.JStockID,TConstructionGrid.JGoodsID,                        " & _
                "JCurOutQty=case year(JBillDate)*100+month(JBillDate) when (select JPara from TSystemPara                           where JID=41006)*100+@iPara7                          then case when TConstructionBill.JBillType in (1210) then 0.0                           else TConstructionGrid.JGridQty end else 0.0 end,                          " & _
                "JStockQty=case year(JBillDate)*100+month(JBillDate) when (select JPara from TSystemPara                           where JID=41006)*100+@iPara7                          then case when TConstructionBill.JBillType in (1210) then TConstructionGrid.JGridQty                           else -TConstructionGrid.JGridQty end else 0.0 end,                          " & _
                "JNowQty=case when TConstructionBill.JBillType in (1210) then TConstructionGrid.JGridQty                           else -TConstructionGrid.JGridQty end,                          JKeepQty=0.0,                          " & _
                "JEnsendQty=case when TConstructionBill.JBillType in (1210) then TConstructionGrid.JGridQty                           else -TConstructionGrid.JGridQty end                          from TConstructionGrid                          " & _
                "left outer join TConstructionBill on TConstructionBill.JID=TConstructionGrid.JBillID                          left outer join TStock on TStock.JID=TConstructionGrid.JStockID                          " & _
                "where TConstructionBill.JUseID>=0 and TConstructionBill.JBillType in (1110,1210)                           and year(TConstructionBill.JBillDate)*100+month(TConstructionBill.JBillDate)                         " & _
                "in (@iPara6                          +@iPara7,                          case when @iPara7=12 then @iPara6+101 else @iPara6                          +@iPara7+1 end)                        and TConstructionBill.JBillDate<@sEndDate                             and TConstructionGrid.JStockID=@iStockID                       union all                       " & _
                "select TStockIOBill.JDeptID,TStockIOBill.JStockID,TStockIOGrid.JGoodsID,                    JCurOutQty=0.0,JStockQty=0.0,JNowQty=0.0,JKeepQty=0.0,                          " & _
                "JEnsendQty=-case when case when JMultiunitID >0 then TStockIOGrid.JGridQty*JTransRate                    else tStockIOGrid.JGridQty end-isnull(VStockOutBill.JGridQty,0)<0 then 0                      " & _
                "else case when JMultiunitID >0 then TStockIOGrid.JGridQty*JTransRate                    else tStockIOGrid.JGridQty end-isnull(VStockOutBill.JGridQty,0) end                  from TStockIOBill                           " & _
                "left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID                    left outer join (select TStockIOBill.JUseID,TStockIOGrid.JGoodsID,                  " & _
                "JGridQty=sum(case when JMultiunitID >0 then TStockIOGrid.JGridQty*JTransRate else tStockIOGrid.JGridQty end)                          from TStockIOBill left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID                          " & _
                "group by TStockIOBill.JUseID,TStockIOGrid.JGoodsID,TStockIOBill.JBillType                        Having TStockIOBill.JBillType=1202)                          as VStockOutBill                          " & _
                "on VStockOutBill.JUseID=TStockIOBill.JID and VStockOutBill.JGoodsID=TStockIOGrid.JGoodsID                          where TStockIOBill.JBillType in (1201) and TStockIOBill.JUseID>=0                          " & _
                "and TStockIOBill.JDeptID in (select JDeptID from TDeptPara where JParaID=7007 and JPara=1)                         and TStockIOBill.JBillDate<@sEndDate                           and JStockID=@iStockID                       union all                          " & _
                "select TStock.JDeptID,TPosBill.JStockID,TPosGrid.JGoodsID,                          " & _
                "JCurOutQty=case year(JBillDate)*100+month(JBillDate) when (select JPara                       from TSystemPara where JID=41006)*100+@iPara7                          then case TPosGrid.JMultiUnitID when 0 then TPosGrid.JGridQty                           else TPosGrid.JGridQty*TPosGrid.JTransRate end else 0.0 end,                          " & _
                "JStockQty=case year(JBillDate)*100+month(JBillDate) when (select JPara                    from TSystemPara where JID=41006)*100+@iPara7                          then case TPosGrid.JMultiUnitID when 0 then -TPosGrid.JGridQty                           else -TPosGrid.JGridQty*TPosGrid.JTransRate end else 0.0 end,                          " & _
                "JNowQty=case TPosGrid.JMultiUnitID when 0 then -TPosGrid.JGridQty                           else -TPosGrid.JGridQty*TPosGrid.JTransRate end,                          JKeepQty=0.0,                          " & _
                "JEnsendQty=case TPosGrid.JMultiUnitID when 0 then -TPosGrid.JGridQty                   else -TPosGrid.JGridQty*TPosGrid.JTransRate end                          from TPosBill                          " & _
                "left outer join TPosGrid on TPosGrid.JBillID=TPosBill.JID                          left outer join TStock on TPosBill.JStockID=TStock.JID                          " & _
                "where year(TPosBill.JBillDate)*100+month(TPosBill.JBillDate)                           >=@iPara6                          +@iPara7 and TPosBill.JBillDate<@sEndDate                         and JStockID=@iStockID                       union all                          " & _
                "select TStock.JDeptID,TPosBillHist.JStockID,TPosGridHist.JGoodsID,                          " & _
                "JCurOutQty=case year(JBillDate)*100+month(JBillDate) when (select JPara                      from TSystemPara where JID=41006)*100+@iPara7                          then case TPosGridHist.JMultiUnitID when 0 then TPosGridHist.JGridQty                   else TPosGridHist.JGridQty*TPosGridHist.JTransRate end else 0.0 end,                  " & _
                "JStockQty=case year(JBillDate)*100+month(JBillDate) when (select JPara                     from TSystemPara where JID=41006)*100+@iPara7                          then case TPosGridHist.JMultiUnitID when 0 then -TPosGridHist.JGridQty                     else -TPosGridHist.JGridQty*TPosGridHist.JTransRate end else 0.0 end,                  " & _
                "JNowQty=case TPosGridHist.JMultiUnitID when 0 then -TPosGridHist.JGridQty                        else -TPosGridHist.JGridQty*TPosGridHist.JTransRate end,                          JKeepQty=0.0,                          " & _
                "JEnsendQty=case TPosGridHist.JMultiUnitID when 0 then -TPosGridHist.JGridQty                          else -TPosGridHist.JGridQty*TPosGridHist.JTransRate end                          from TPosBillHist                          " & _
                "left outer join TPosGridHist on TPosGridHist.JBillID=TPosBillHist.JBillID                        left outer join TStock on TPosBillHist.JStockID=TStock.JID                          " & _
                "where year(TPosBillHist.JBillDate)*100+month(TPosBillHist.JBillDate)                   >=@iPara6                          +@iPara7                          and TPosBillHist.JBillDate<@sEndDate                          and JStockID=@iStockID                         union all                       " & _
                "select TOrderBill.JDeptID,TOrderBill.JStockID,TOrderGrid.JGoodsID,JCurOutQty=0.0,                          JStockQty=0.0,JNowQty=0.0,JKeepQty=case when JMultiunitID >0 then TOrderGrid.JGridQty*JTransRate else TOrderGrid.JGridQty end,                   " & _
                "JEnsendQty=-case when JMultiunitID >0 then TOrderGrid.JGridQty*JTransRate else TOrderGrid.JGridQty end                          from TOrderBill                           left outer join TOrderGrid on TOrderGrid.JBillID=TOrderBill.JID                          " & _
                "where TOrderBill.JUseID>=0 and TOrderBill.JBillType=1310 and TOrderBill.JKeepID=1                          and TOrderBill.JBillDate<@sEndDate                           and JStockID=@iStockID                       union all                          " & _
                "select VSaleContractBill.JDeptID,JStockID=0,VSaleContractBill.JGoodsID,                    JCurOutQty=0.0,JStockQty=0.0,JNowQty=0.0,JKeepQty=0.0,                          " & _
                "JEnsendQty=case when VSaleContractBill.JGridQty<isnull(VSaleBill.JGridQty,0.0) then 0.0                          else -(VSaleContractBill.JGridQty-isnull(VSaleBill.JGridQty,0.0)) end                    from                               " & _
                "(select TContractBill.JID,TContractBill.JBillType,TContractBill.JDeptID,                            TContractGrid.JGoodsID,JGridQty=sum(case when JMultiunitID >0 then TContractGrid.JGridQty*JTransRate else TContractGrid.JGridQty end)                              " & _
                "from TContractBill                               left outer join TContractGrid on TContractGrid.JBillID=TContractBill.JID                              " & _
                "where TContractBill.JBillType=1309 and TContractBill.JUseID>=0 and TContractBill.JChkrID>0                              and TContractBill.JBillDate<@sEndDate                               " & _
                "group by TContractBill.JID,TContractBill.JBillType,TContractBill.JDeptID,TContractGrid.JGoodsID)                         as VSaleContractBill                          left outer join                               " & _
                "(select TStockIOBill.JUseBillType,TStockIOBill.JUseID,TStockIOGrid.JGoodsID,                              JGridQty=sum(case when JMultiunitID >0 then TStockIOGrid.JGridQty*JTransRate else TStockIOGrid.JGridQty end)                              " & _
                "from TStockIOBill                               left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID                            " & _
                "where TStockIOBill.JBillType = 1201 and TStockIOBill.JUseBillType=1309 and TStockIOBill.JUseID>0                              group by TStockIOBill.JUseBillType,TStockIOBill.JUseID,TStockIOGrid.JGoodsID)                          " & _
                "as VSaleBill                          on VSaleBill.JUseID=VSaleContractBill.JID and VSaleBill.JUseBillType=VSaleContractBill.JBillType                           and VSaleBill.JGoodsID=VSaleContractBill.JGoodsID                 )                      " & _
                "as TGoodsStock                   group by JDeptID,JStockID,JGoodsID                end             " & _
                "set @SQL=   'select' + @sFields +  ' from (select tmpGoodsStock.JDeptID,tmpGoodsStock.JStockID,TGoods.JClassID,JColorName=isnull(TGoods.JGoodsAttribute,''''),              " & _
                "tmpGoodsStock.JGoodsID,TGoods.JBarCode,TGoods.JGoodsCode,TGoods.JGoodsName,TGoods.JModel,TGoods.JUnit,                      tmpGoodsStock.JStockQty,tmpGoodsStock.JNowQty,tmpGoodsStock.JEnsendQty,TGoods.JNoUse ,JMainProductsMark                    " & _
                "from #tmpGoodsStock tmpGoodsStock                      left outer join TGoods on tmpGoodsStock.JGoodsID=TGoods.JID             left outer join (select * from tgoodsauxatt where jfunctionid=30020) b on TGoods.JColorID=b.JID ) as A '+ @sCon            exec(@SQL)  "
        ' Further branches handle the following cases. Transfer receipts of types 1205 and 1216
        ' count into the move-in stock, and construction heads and grids are included. For
        ' departments whose 7007 parameter is 1, type 1201 bills reduce JEnsendQty by the
        ' unshipped remainder: 10 ordered with 7 shipped on 1202 bills gives -3, and 12 shipped
        ' gives 0. Current and historical POS lines from the key month onward are subtracted. Kept
        ' orders of type 1310 add JKeepQty and subtract JEnsendQty. Approved contracts of type
        ' 1309 subtract undelivered quantity under JStockID 0, with no stock filter. Totals are
        ' grouped per department, stock and goods, then selected through @sFields and @sCon.
        PRunTransCmd(m_sTransSQL)

        ' Redefines the sale report procedure. It has two nested IFs without BEGIN. The first ELSE
        ' pairs with IF @iNeedCost = 0, and the last ELSE pairs with IF @iCostMethod = 0. When
        ' @iCostMethod is 0 and @iNeedCost is 0, or when @iCostMethod is nonzero, VSaleStatus plus
        ' TAuxMultiUnit.JMultiUnit is copied into a temp table and filtered with caller text.
        ' Otherwise CCostPriceForAvg fills tmp<machine>CostPrice for the period. Sale lines join
        ' it on year, month, department and goods. @sFields, @sBeginYM and @sEndYM have no
        ' defaults, so every call must pass them.
        m_sTransSQL = "ALTER PROCEDURE CSaleStatus(     @sMachineCode  VARCHAR(100) = '1',     @iGroupID      INT = 1,     @sFields       VARCHAR(8000),     @sCon          VARCHAR(8000) = ' where JStockID=1',     @sOrderCon     VARCHAR(8000) = ''," & _
                "     @iNeedCost     INT = 1,     @iCostMethod   INT = 0,     @sDeptID       VARCHAR(8000) = '',     @sGoodsID      VARCHAR(8000) = '',     @sBeginYM      INT,     @sEndYM        INT ) AS " & _
                vbTab & "SET NOCOUNT ON " & _
                vbTab & "IF @iCostMethod = 0 " & _
                vbTab & "    IF @iNeedCost = 0 " & _
                vbTab & "    BEGIN " & _
                vbTab & "        SELECT * INTO #SaleStatus " & _
                vbTab & "        FROM   ( " & _
                vbTab & "                   SELECT VSaleStatus.*, " & _
                vbTab & "                          TAuxMultiUnit.JMultiUnit " & _
                vbTab & "                   FROM   VSaleStatus " & _
                vbTab & "                          LEFT OUTER JOIN TAuxMultiUnit " & _
                vbTab & "                               ON  TAuxMultiUnit.JGoodsID = VSaleStatus.JGoodsID " & _
                vbTab & "               ) AS a " & _
                vbTab & "         " & _
                vbTab & "        EXEC ( " & _
                vbTab & "                 'select ' + @sFields + ' from #SaleStatus ' + @sCon + @sOrderCon " & _
                vbTab & "             ) " & _
                vbTab & "    END " & _
                vbTab & "    ELSE " & _
                vbTab & "    BEGIN " & _
                vbTab & "        DECLARE @sAuxField  VARCHAR(8000) " & _
                vbTab & "        DECLARE @sAuxTable  VARCHAR(8000) " & _
                vbTab & "        SET @sAuxField = '' " & _
                vbTab & "        SET @sAuxTable = '' " & _
                vbTab & "        DECLARE @sql              VARCHAR(8000) " & _
                vbTab & "        DECLARE @sCostPriceTable  VARCHAR(100) " & _
                vbTab & "        SET @sCostPriceTable = 'tmp' + @sMachineCode + 'CostPrice' " & _
                vbTab & "        EXEC CCostPriceForAvg @sMachineCode = @sMachineCode, " & _
                vbTab & "             @sDeptID = @sDeptID, " & _
                vbTab & "             @sGoodsID = @sGoodsID, " & _
                vbTab & "             @sBeginYM = @sBeginYM, " & _
                vbTab & "             @sEndYM = @sEndYM " & _
                vbTab & "         " & _
                vbTab & "        IF @iGroupID = 6 " & _
                vbTab & "        BEGIN " & _
                vbTab & "            SET @sAuxField =  " & _
                vbTab & "                'JAuxQty=isnull(JAuxQty,JSaleQty), JAuxSaleAmt=(case s.JSaleQty when 0 then 0 else s.JSaleAmt/s.JSaleQty end)* isnull(JAuxQty,JSaleQty) , JAuxGridAmt=isnull(JAuxQty,JSaleQty)*s.JSalePrice, JAuxTaxAmt=(case s.JSaleQty when 0 then 0 else s.JSaleTax/s.JSaleQty end)*isnull(JAuxQty,JSaleQty), JAuxCostAmt=round(case s.JPurchSaleMethod when 5002 then s.JCostPrice else isnull(' + @sCostPriceTable +  " & _
                vbTab & "                '.JCostPrice,0.0) end * isnull(JAuxQty,JSaleQty),2), JAuxGPAmt=(case s.JSaleQty when 0 then 0 else s.JSaleAmt/s.JSaleQty end)* isnull(JAuxQty,JSaleQty) -round(case s.JPurchSaleMethod when 5002 then s.JCostPrice else isnull(' + @sCostPriceTable +  " & _
                vbTab & "                '.JCostPrice,0.0) end * isnull(JAuxQty,JSaleQty),2), JAuxAttID1=isnull(JAuxAttID1,0), JAuxAttID2=isnull(JAuxAttID2,0),JClassName1=isnull(JClassName1,''''),JClassName2=isnull(JClassName2,''''), JClassCode1=isnull(JClassCode1,''''),JClassCode2=isnull(JClassCode2,''''), ' " & _
                vbTab & "             " & _
                vbTab & "            SET @sAuxTable =  " & _
                vbTab & "                ' left outer join vstockiogridaux on vstockiogridaux.jbillid=s.jid and vstockiogridaux.jgoodsid=s.jgoodsid and vstockiogridaux.JGridOrderID=s.JOrderID ' " & _
                vbTab & "        END " & _
                vbTab & "         " & _
                vbTab & "        SET @sql = 'select ' + @sFields +  " & _
                vbTab & "            ' from ( select s.JID,s.JBillDate,s.JBillCode, s.JBillType, s.JRedkey,s.JDeptID, s.JStockID, s.JStockCode, s.JStockName, s.JDeptCode, s.JDeptName, s.JSecondDeptID, s.JSecondDeptCode,s.JSecondDeptName, s.JHandleID,s.JHandleCode,s.JHandleName, s.JAreaID, s.JAreaCode,s.JAreaName, s.JSupClientClassID,s.JSupClientID, s.JSupClientCode,s.JSupClientName, s.JSecondDeptType, s.JMemo, s.JClassID,s.JClassCode,s.JClassName, s.JGoodsID,s.JGoodsCode,s.JGoodsName, s.JColorID,s.JColorName, s.JModel, s.JUnit,s.JSeasonID, s.JBrandID,s.JBrandCode,s.JBrandName,s.JSex, s.JPlace, ' + @sAuxField +  " & _
                vbTab & "            ' s.JSaleQty,JSaleQuantityPercent=0.0, s.JSaleAmt, s.JSaleTax, JSaleAmountPercent=0.0, s.JGridAmt, s.JClrAmt, JCostPrice=case s.JPurchSaleMethod when 5002 then s.JCostPrice else isnull(' + @sCostPriceTable +  " & _
                vbTab & "            '.JCostPrice,0.0) end, JCostAmt=round(case s.JPurchSaleMethod when 5002 then s.JCostPrice else isnull(' + @sCostPriceTable +  " & _
                vbTab & "            '.JCostPrice,0.0) end * s.JSaleQty,2), JGPAmt=s.JSaleAmt-round(case s.JPurchSaleMethod when 5002 then s.JCostPrice else isnull(' + @sCostPriceTable +  " & _
                vbTab & "            '.JCostPrice,0.0) end * s.JSaleQty,2), JGPPercent=0.0,JSingleGPPercent=0.0,s.JSupplierID,s.JSupplyType, s.JSupplierCode,s.JSupplierName,s.JGridType,JMultiUnit from VSaleStatus s left outer join TAuxMultiUnit on TAuxMultiUnit.JGoodsID=s.JGoodsID left outer join ' + @sCostPriceTable + ' on year(s.JBillDate) =' + @sCostPriceTable + '.JYear and month(s.JBillDate) =' + @sCostPriceTable + '.JMonth and s.jdeptid =' + @sCostPriceTable + '.jdeptid and s.jgoodsid =' + " & _
                vbTab & "            @sCostPriceTable + '.jgoodsid ' + @sAuxTable + ' ) as a ' " & _
                vbTab & "            + @sCon + @sOrderCon " & _
                vbTab & "         " & _
                vbTab & "        exec (@sql) " & _
                vbTab & "    END " & _
                vbTab & "ELSE " & _
                vbTab & "BEGIN " & _
                vbTab & "    SELECT * INTO #VSaleStatus " & _
                vbTab & "    FROM   ( " & _
                vbTab & "               SELECT VSaleStatus.*, " & _
                vbTab & "                      TAuxMultiUnit.JMultiUnit " & _
                vbTab & "               FROM   VSaleStatus " & _
                vbTab & "                      LEFT OUTER JOIN TAuxMultiUnit " & _
                vbTab & "                           ON  TAuxMultiUnit.JGoodsID = VSaleStatus.JGoodsID " & _
                vbTab & "           ) AS a " & _
                vbTab & "     " & _
                vbTab & "    EXEC ( " & _
                vbTab & "             'select ' + @sFields + ' from #VSaleStatus ' + @sCon + @sOrderCon " & _
                vbTab & "         ) " & _
                vbTab & "END   "
        ' In the cost path, lines with method 5002 keep their own JCostPrice, and other lines use
        ' the table price or 0. JCostAmt rounds price times quantity to two places, and JGPAmt is
        ' JSaleAmt minus it. Selling 10 for 200 at cost 15 gives 150 and 50. @iGroupID 6 adds
        ' auxiliary columns from vstockiogridaux, matched on bill, goods and order id. In those
        ' columns JAuxQty defaults to JSaleQty and amounts are scaled per unit: 4 auxiliary units
        ' of that line give 80 sale amount and 60 cost. The percent columns are returned as 0.0.
        PRunTransCmd(m_sTransSQL)

    End Sub

#End Region
End Class
