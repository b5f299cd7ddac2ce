Partial Public Class AccountSet

    Private Sub PAfterCreate2010_5_20100520()

        Dim sSql As String = ""

        Dim bIsColorName As Boolean
        bIsColorName = PSelectDSWithTransByCmd("SELECT * FROM syscolumns WHERE NAME = 'JColorName' AND id IN (SELECT id FROM sysobjects WHERE NAME = 'TOrderGrid')").Tables(0).Rows.Count = 0

        If bIsColorName Then
            sSql = "ALTER TABLE TOrderGrid ADD JColorName VARCHAR(20) DEFAULT ''"
            PRunTransCmd(sSql)
            sSql = "UPDATE TOrderGrid SET JColorName = ''"
            PRunTransCmd(sSql)
        End If

        bIsColorName = PSelectDSWithTransByCmd("SELECT * FROM syscolumns WHERE NAME = 'JColorName' AND id IN (SELECT id FROM sysobjects WHERE NAME = 'TSTockIOGrid')").Tables(0).Rows.Count = 0

        If bIsColorName Then
            sSql = "ALTER TABLE TStockIOGrid ADD JColorName VARCHAR(20) DEFAULT ''"
            PRunTransCmd(sSql)
            sSql = "UPDATE TStockIOGrid SET JColorName = ''"
            PRunTransCmd(sSql)
        End If

        Dim myPlan As String = ""
        myPlan = "INSERT TBodyCol " & _
                "    SELECT 1101, 170, 'JColorName', '颜色', '物料属性', 40, 0, 0, 1, 40 " & _
                "    UNION ALL " & _
                "    SELECT 1106, 165, 'JColorName', '颜色', '物料属性', 40, 0, 0, 1, 40 " & _
                "    UNION ALL " & _
                "    SELECT 1199, 165, 'JColorName', '颜色', '物料属性', 40, 0, 0, 1, 40 " & _
                "    UNION ALL " & _
                "    SELECT 1201, 185, 'JColorName', '颜色', '物料属性', 40, 0, 0, 1, 40 " & _
                "    UNION ALL " & _
                "    SELECT 1206, 165, 'JColorName', '颜色', '物料属性', 40, 0, 0, 1, 40 " & _
                "    UNION ALL " & _
                "    SELECT 1299, 165, 'JColorName', '颜色', '物料属性', 40, 0, 0, 1, 40 " & _
                "    UNION ALL " & _
                "    SELECT 1301, 105, 'JColorName', '颜色', '物料属性', 40, 0, 0, 1, 40 " & _
                "    UNION ALL " & _
                "    SELECT 1302, 95, 'JColorName', '颜色', '物料属性', 40, 0, 0, 1, 40 " & _
                "    UNION ALL " & _
                "    SELECT 1303, 100, 'JColorName', '颜色', '物料属性', 40, 0, 0, 1, 40 " & _
                "    UNION ALL " & _
                "    SELECT 61104, 170, 'JColorName', '物料属性', '', 25, 0, 0, 0, 40 " & _
                "    UNION ALL " & _
                "    SELECT 61315, 11, 'JColorName', '物料属性', '', 25, 0, 0, 0, 40 " & _
                "    UNION ALL " & _
                "    SELECT 61204, 100, 'JColorName', '物料属性', '', 25, 0, 0, 0, 40 " & _
                "    UNION ALL " & _
                "    SELECT 61227, 60, 'JColorName', '物料属性', '', 25, 0, 0, 0, 40 " & _
                "    UNION ALL " & _
                "    SELECT 61103, 100, 'JColorName', '物料属性', '', 25, 0, 0, 0, 40 " & _
                "    UNION ALL " & _
                "    SELECT 61228, 50, 'JColorName', '物料属性', '', 25, 0, 0, 0, 40 " & _
                "    UNION ALL " & _
                "    SELECT 62301, 11, 'JColorName', '物料属性', '', 25, 0, 0, 0, 40 " & _
                "    UNION ALL " & _
                "    SELECT 61211, 100, 'JColorName', '物料属性', '', 25, 0, 0, 0, 40 " & _
                "    UNION ALL " & _
                "    SELECT 61105, 70, 'JColorName', '物料属性', '', 25, 0, 0, 0, 40 " & _
                "    UNION ALL " & _
                "    SELECT 61323, 10, 'JColorName', '物料属性', '', 25, 0, 0, 0, 40 " & _
                "    UNION ALL " & _
                "    SELECT 61803, 17, 'JColorName', '物料属性', '', 25, 0, 0, 0, 40 " & _
                "    UNION ALL " & _
                "    SELECT 61804, 370, 'JColorName', '物料属性', '', 25, 0, 0, 0, 40 " & _
                "    UNION ALL " & _
                "    SELECT 61209, 140, 'JColorName', '物料属性', '', 25, 0, 0, 0, 40 " & _
                "    UNION ALL " & _
                "    SELECT 61208, 160, 'JColorName', '物料属性', '', 25, 0, 0, 0, 40 " & _
                "    UNION ALL " & _
                "    SELECT 61214, 90, 'JColorName', '物料属性', '', 25, 0, 0, 0, 40 " & _
                "    UNION ALL " & _
                "    SELECT 61324, 90, 'JColorName', '物料属性', '', 25, 0, 0, 0, 40 " & _
                "    UNION ALL " & _
                "    SELECT 61805, 270, 'JColorName', '物料属性', '', 25, 0, 0, 0, 40 "

        PRunTransCmd(myPlan)

        PRunTransCmd("INSERT INTO TCustomFieldsName " & _
                "            (    JID, " & _
                "                 JFieldName, " & _
                "                 JFieldName2, " & _
                "                 JSystemName," & _
                "                 JCustomName, " & _
                "                 JFunctionID " & _
                "             ) " & _
                "VALUES     (    12453, " & _
                "                 'JColorID', " & _
                "                 'JColorID', " & _
                "                 '颜色',  " & _
                "                 '物料属性', " & _
                "                 30186 " & _
                "             )")

        PRunTransCmd("ALTER VIEW VOrderGrid " & _
            "AS " & _
            "SELECT TGoods.JGoodsCode, " & _
            "       TGoods.JGoodsName, " & _
            "       TGoods.JModel, " & _
            "       JBrandName = CASE TGoods.JBrandID " & _
            "                         WHEN 0 THEN '' " & _
            "                         ELSE TBrand.JClassName " & _
            "                    END, " & _
            "       JUnit = CASE TOrderGrid.JMultiUnitID " & _
            "                    WHEN 0 THEN TGoods.JUnit " & _
            "                    ELSE ISNULL(TMultiUnit.JUnit, '') " & _
            "               END, " & _
            "       TGoods.JBarCode, " & _
            "       TOrderGrid.JID, " & _
            "       TOrderGrid.JBillID, " & _
            "       TOrderGrid.JOrderID, " & _
            "       TOrderGrid.JGoodsID, " & _
            "       TOrderGrid.JColorName, " & _
            "       TOrderGrid.JGridQty, " & _
            "       TOrderGrid.JChkrQty, " & _
            "       TOrderGrid.JGridAmt, " & _
            "       TOrderGrid.JGridPrice, " & _
            "       JTaxGridPrice = CASE TOrderGrid.JTaxRate " & _
            "                            WHEN 0 THEN TOrderGrid.JGridPrice " & _
            "                            ELSE TOrderGrid.JGridPrice * (1 + TOrderGrid.JTaxRate) " & _
            "                       END, " & _
            "       TOrderGrid.JDiscRate, " & _
            "       TOrderGrid.JTaxRate, " & _
            "       TOrderGrid.JUseID, " & _
            "       TOrderGrid.JUseBillType, " & _
            "       TOrderGrid.JReceivingInform, " & _
            "       TOrderGrid.JMultiUnitID, " & _
            "       TOrderGrid.JMultiUnitText, " & _
            "       TOrderGrid.JTransRate, " & _
            "       TOrderGrid.JDifferenceQty, " & _
            "       TOrderGrid.JConsignInfo, " & _
            "       TOrderGrid.JUseID2, " & _
            "       TOrderGrid.JUseBillType2, " & _
            "       TOrderGrid.JUseID3, " & _
            "       TOrderGrid.JUseBillType3 " & _
            "FROM   TOrderGrid " & _
            "       LEFT OUTER JOIN TGoods " & _
            "            ON  TOrderGrid.JGoodsID = TGoods.JID " & _
            "       LEFT OUTER JOIN TBrand " & _
            "            ON  TGoods.JBrandID = TBrand.JID " & _
            "       LEFT OUTER JOIN TMultiUnit " & _
            "            ON  TMultiUnit.JID = TOrderGrid.JmultiUnitID ")

        PRunTransCmd("ALTER VIEW VStockIOGrid " & _
            "AS " & _
            "SELECT JGridStockID, " & _
            "       JStockName = CASE " & _
            "                          WHEN JGridStockID = 0 THEN '' " & _
            "                          ELSE TStock.JClassName " & _
            "                     END, " & _
            "       TGoods.JGoodsCode, " & _
            "       TGoods.JGoodsName, " & _
            "       TGoods.JModel, " & _
            "       JBrandName = CASE TGoods.JBrandID " & _
            "                         WHEN 0 THEN '' " & _
            "                         ELSE TBrand.JClassName " & _
            "                    END, " & _
            "       JUnit = CASE " & _
            "                     WHEN TStockIOGrid.JMultiUnitID = 0 THEN TGoods.JUnit " & _
            "                    ELSE ISNULL(TMultiUnit.JUnit, '') " & _
            "               END, " & _
            "       JBarCode = CASE " & _
            "                        WHEN TStockIOGrid.JMultiUnitID = 0 THEN TGoods.JBarCode " & _
            "                       ELSE ISNULL(TMultiUnit.JBarCode, '') " & _
            "                  END, " & _
            "       TStockIOGrid.JID, " & _
            "       TStockIOGrid.JBillID, " & _
            "       TStockIOGrid.JOrderID, " & _
            "       TStockIOGrid.JGoodsID, " & _
            "       TStockIOGrid.JColorName, " & _
            "       TStockIOGrid.JGridQty, " & _
            "       TStockIOGrid.JGridPrice, " & _
            "       TStockIOGrid.JFCurrencyPrice, " & _
            "       TStockIOGrid.JExchangeRate, " & _
            "       TStockIOGrid.JGridQty * TStockIOGrid.JGridPrice AS JPreDiscAmt, " & _
            "       TStockIOGrid.JDiscRate, " & _
            "       TStockIOGrid.JGridPrice * TStockIOGrid.JDiscRate AS JDiscedPrice, " & _
            "       JTaxGridPrice = CASE TStockIOGrid.JGridQty * TStockIOGrid.JDiscRate " & _
            "                            WHEN 0 THEN 0 " & _
            "                            ELSE ROUND( " & _
            "                                     TStockIOGrid.JGridAmt / TStockIOGrid.JDiscRate / TStockIOGrid.JGridQty, " & _
            "                                     6 " & _
            "                                 ) " & _
            "                       END, " & _
            "       TStockIOGrid.JGridAmt, " & _
            "       TStockIOGrid.JFCurrencyAmt, " & _
            "       TStockIOGrid.JOldPrice, " & _
            "       TStockIOGrid.JCostPrice, " & _
            "       TStockIOGrid.JGridPrice * 0 AS JInPrice, " & _
            "       TStockIOGrid.JClrPrice, " & _
            "       TGoods.JRefCostPrice, " & _
            "       TStockIOGrid.JPointSalePrice, " & _
            "       JPointSaleAmt = TStockIOGrid.JGridQty * ISNULL(TStockIOGrid.JPointSalePrice, 0.0), " & _
            "       TStockIOGrid.JTaxRate, " & _
            "       ROUND(TStockIOGrid.JGridAmt / (1 + TStockIOGrid.JTaxRate), 2) AS JNoTaxAmt, " & _
            "       TStockIOGrid.JGridAmt - ROUND(TStockIOGrid.JGridAmt / (1 + TStockIOGrid.JTaxRate), 2) AS JTaxAmt, " & _
            "       TStockIOGrid.JBatchCode, " & _
            "       TStockIOGrid.JProductiveDaten, " & _
            "       TStockIOGrid.JExpirationDaten, " & _
            "       TGoods.JAuthorisationCode, " & _
            "       TGoods.JQualityPeriod, " & _
            "       TStockIOGrid.JUseID, " & _
            "       TStockIOGrid.JUseBillType, " & _
            "       TStockIOGrid.JMemo, " & _
            "       TStockIOGrid.JSharedFeeAmt, " & _
            "       TStockIOGrid.JStockOutQty, " & _
            "       TStockIOGrid.JIsPresent, " & _
            "       TStockIOGrid.JMultiUnitID, " & _
            "       TStockIOGrid.JMultiUnitText, " & _
            "       TStockIOGrid.JTransRate, " & _
            "       JIsPresentName = CASE TStockIOGrid.JIsPresent " & _
            "                             WHEN 0 THEN '' " & _
            "                             WHEN 1 THEN '' " & _
            "                             WHEN 2 THEN '赠' " & _
            "                        END, " & _
            "       TStockIOGrid.JSetID " & _
            "FROM   TStockIOGrid " & _
            "       LEFT OUTER JOIN TGoods " & _
            "            ON  TStockIOGrid.JGoodsID = TGoods.JID " & _
            "       LEFT OUTER JOIN TBrand " & _
            "            ON  TGoods.JBrandID = TBrand.JID " & _
            "       LEFT OUTER JOIN TMultiUnit " & _
            "            ON  TMultiUnit.JID = TStockIOGrid.JMultiUnitID " & _
            "       LEFT OUTER JOIN TStock " & _
            "            ON  TStock.JID = JGridStockID  ")


        PRunTransCmd("ALTER VIEW VGoods " & _
            "AS " & _
            "SELECT TGoods.JID, " & _
            "       TGoods.JGoodsCode, " & _
            "       TGoods.JGoodsName, " & _
            "       TGoods.JPyCode, " & _
            "       TGoods.JModel, " & _
            "       TGoods.JUnit, " & _
            "       TGoods.JSupClientID, " & _
            "       JSupClientName = CASE TGoods.JSupClientID " & _
            "                             WHEN 0 THEN '' " & _
            "                             ELSE CASE " & _
            "                                        WHEN TGoods.JSupplyType = 0 THEN TSupClient.JSupClientName " & _
            "                                       WHEN TGoods.JSupplyType = 1 THEN TDepartment.JClassName " & _
            "                                  END " & _
            "                        END, " & _
            "       TGoods.JClassID, " & _
            "       JClassName = CASE TGoods.JClassID " & _
            "                         WHEN 0 THEN '' " & _
            "                         ELSE TBasicsort.JClassName " & _
            "                    END, " & _
            "       JPriceAttID = ISNULL(TBasicsort.JPriceAttID, 0), " & _
            "       TGoods.JBarCode, " & _
            "       JColorName = ISNULL(TGoodsAuxAtt.JClassName, ''), " & _
            "       TGoods.JPointSalePrice, " & _
            "       TGoods.JSale3Price, " & _
            "       TGoods.JSale4Price, " & _
            "       TGoods.JSale5Price, " & _
            "       TGoods.JSale6Price, " & _
            "       TGoods.JSale7Price, " & _
            "       TGoods.JWholeSalePrice, " & _
            "       TGoods.JRefCostPrice, " & _
            "       TGoods.JMinInPrice, " & _
            "       TGoods.JClrPrice, " & _
            "       TGoods.JMaxInPrice, " & _
            "       TGoods.JMainProductsMark, " & _
            "       TGoods.JNoUse, " & _
            "       TGoods.JSupplyType, " & _
            "       TGoods.JPurchPeriod, " & _
            "       TGoods.JAuxClassID1, " & _
            "       JAuxClassName1 = ISNULL(TAuxClass1.JClassName, ''), " & _
            "       TGoods.JAuxClassID2, " & _
            "       JAuxClassName2 = ISNULL(TAuxClass2.JClassName, ''), " & _
            "       TGoods.JPlace, " & _
            "       TGoods.JMemo, " & _
            "       TGoods.JBrandID, " & _
            "       JBrandName = ISNULL(TBrand.JClassName, ''), " & _
            "       TGoods.JSeasonID, " & _
            "       JSeasonName = ISNULL(TClothingSeason.JClassName, ''), " & _
            "       JSexID = TGoods.JSex, " & _
            "       JSex = CASE TGoods.JSex " & _
            "                   WHEN 0 THEN '男' " & _
            "                   WHEN 1 THEN '女' " & _
            "                   ELSE '不区分' " & _
            "              END, " & _
            "       JUseState = CASE TGoods.JNoUse " & _
            "                        WHEN 0 THEN '' " & _
            "                        ELSE '停用' " & _
            "                   END, " & _
            "       TGoods.JQualityPeriod, " & _
            "       TGoods.JAuthorisationCode, " & _
            "       TGoods.JUseAuxID, " & _
            "       TGoods.JTaxRate, " & _
            "       TGoods.JDrawingNumber, " & _
            "       TGoods.JWeigh, " & _
            "       JWeighName = CASE TGoods.JWeigh " & _
            "                         WHEN 0 THEN '否' " & _
            "                         WHEN 1 THEN '是' " & _
            "                         ELSE '' " & _
            "                    END, " & _
            "       TGoods.JChangePrice, " & _
            "       JChangePriceName = CASE TGoods.JChangePrice " & _
            "                               WHEN 0 THEN '否' " & _
            "                               WHEN 1 THEN '是' " & _
            "                               ELSE '' " & _
            "                          END, " & _
            "       TGoods.JRetailDiscRate, " & _
            "       TGoods.JTotalUseQty, " & _
            "       JMultiunitID = CASE " & _
            "                            WHEN TMultiunit.JGoodsID > 0 THEN TMultiunit.JID " & _
            "                           ELSE 0 " & _
            "                      END, " & _
            "       JMultiunitText = CASE " & _
            "                              WHEN TMultiunit.JGoodsID > 0 THEN TMultiunit.JUnit " & _
            "                              ELSE TGoods.JUnit " & _
            "                         END, " & _
            "       JDefaultTransRate = CASE " & _
            "                                 WHEN TMultiunit.JDefaultUnit = 1 THEN TMultiunit.JTransRate " & _
            "                                ELSE 1 " & _
            "                           END, " & _
            "       TGoods.JPosIntegral, " & _
            "       TGoods.JShareUse, " & _
            "       TGoods.JEditDeptID, " & _
            "       JUseArea = CASE TGoods.JShareUse " & _
            "                       WHEN 0 THEN '共用货品' " & _
            "                       ELSE '指定机构' " & _
            "                  END, " & _
            "       JEditDeptName = CASE TGoods.JEditDeptID " & _
            "                            WHEN 0 THEN '' " & _
            "                            ELSE a.JClassName " & _
            "                       END " & _
            "FROM   TGoods " & _
            "       LEFT OUTER JOIN TBasicsort " & _
            "            ON  TGoods.JClassID = TBasicsort.JID " & _
            "       LEFT OUTER JOIN TSupClient " & _
            "            ON  TGoods.JSupClientID = TSupClient.JID " & _
            "       LEFT OUTER JOIN TDepartment " & _
            "            ON  TGoods.JSupClientID = TDepartment.JID " & _
            "       LEFT OUTER JOIN TBrand " & _
            "            ON  TGoods.JBrandID = TBrand.JID " & _
            "       LEFT OUTER JOIN TClothingSeason " & _
            "            ON  TGoods.JSeasonID = TClothingSeason.JID " & _
            "       LEFT OUTER JOIN TAuxClass AS TAuxClass1 " & _
            "            ON  TGoods.JAuxClassID1 = TAuxClass1.JID " & _
            "       LEFT OUTER JOIN ( " & _
            "                SELECT JID, " & _
            "                       JClassName " & _
            "                FROM   TGoodsAuxAtt " & _
            "                WHERE  JFunctionID = 30020 " & _
            "            ) AS TGoodsAuxAtt " & _
            "            ON  TGoods.JColorID = TGoodsAuxAtt.JID " & _
            "       LEFT OUTER JOIN TAuxClass AS TAuxClass2 " & _
            "            ON  TGoods.JAuxClassID2 = TAuxClass2.JID " & _
            "       LEFT OUTER JOIN TMultiunit " & _
            "            ON  TGoods.JID = TMultiunit.JGoodsID " & _
            "            AND JDefaultUnit = 1 " & _
            "       LEFT OUTER JOIN TDepartment a " & _
            "            ON  a.JID = TGoods.JEditDeptID ")

        PRunTransCmd("ALTER VIEW VGoodsStockQty  " & _
            "AS " & _
            "SELECT TGoodsStockQty.JID, " & _
            "       TGoodsStockQty.JGoodsCode, " & _
            "       TGoodsStockQty.JGoodsName, " & _
            "       JColorName = ISNULL(TGoodsAuxAtt.JClassName, ''), " & _
            "       TGoodsStockQty.JPyCode, " & _
            "       TGoodsStockQty.JModel, " & _
            "       TGoodsStockQty.JUnit, " & _
            "       TGoodsStockQty.JSupplyType, " & _
            "       JUseState = CASE TGoodsStockQty.JNoUse " & _
            "                        WHEN 0 THEN '' " & _
            "                        ELSE '停用' " & _
            "                   END, " & _
            "       JDeptID = ISNULL(VGoodsStock.JDeptID, 0), " & _
            "       JStockID = ISNULL(TStock.JID, 0), " & _
            "       JStockQty = ISNULL(VGoodsStock.JNowQty, 0), " & _
            "       JCanOutQty = ISNULL(VGoodsStock.JEnsendQty, 0), " & _
            "       TGoodsStockQty.JSupClientID, " & _
            "       JSupClientName = CASE TGoodsStockQty.JSupClientID " & _
            "                             WHEN 0 THEN '' " & _
            "                             ELSE TSupClient.JSupClientName " & _
            "                        END, " & _
            "       TGoodsStockQty.JClassID, " & _
            "       JClassName = CASE TGoodsStockQty.JClassID " & _
            "                         WHEN 0 THEN '' " & _
            "                         ELSE TBasicsort.JClassName " & _
            "                    END, " & _
            "       TGoodsStockQty.JBarCode, " & _
            "       TGoodsStockQty.JPointSalePrice, " & _
            "       TGoodsStockQty.JSale3Price, " & _
            "       TGoodsStockQty.JSale4Price, " & _
            "       TGoodsStockQty.JSale5Price, " & _
            "       TGoodsStockQty.JWholesaleprice, " & _
            "       TGoodsStockQty.JRefCostPrice, " & _
            "       TGoodsStockQty.JMinInPrice, " & _
            "       TGoodsStockQty.JMaxInPrice, " & _
            "       TGoodsStockQty.JMainProductsMark, " & _
            "       TGoodsStockQty.JNoUse, " & _
            "       TGoodsStockQty.JQualityPeriod, " & _
            "       TGoodsStockQty.JAuthorisationCode, " & _
            "       TGoodsStockQty.JDrawingNumber, " & _
            "       TGoodsStockQty.JSexID, " & _
            "       TGoodsStockQty.JBrandID, " & _
            "       JBrandName = ISNULL(TBrand.JClassName, ''), " & _
            "       TGoodsStockQty.JSeasonID, " & _
            "       JMultiunitID = CASE " & _
            "                            WHEN TMultiunit.JGoodsID > 0 THEN TMultiunit.JID " & _
            "                           ELSE 0 " & _
            "                      END, " & _
            "       JMultiunitText = CASE " & _
            "                              WHEN TMultiunit.JGoodsID > 0 THEN TMultiunit.JUnit " & _
            "                              ELSE TGoodsStockQty.JUnit " & _
            "                         END, " & _
            "       JDefaultTransRate = CASE " & _
            "                                 WHEN TMultiunit.JDefaultUnit = 1 THEN TMultiunit.JTransRate " & _
            "                                ELSE 1 " & _
            "                           END, " & _
            "       TGoodsStockQty.JShareUse, " & _
            "       TGoodsStockQty.JEditDeptID, " & _
            "       JUseArea = CASE TGoodsStockQty.JShareUse " & _
            "                       WHEN 0 THEN '共用货品' " & _
            "                       ELSE '指定机构' " & _
            "                  END, " & _
            "       JEditDeptName = CASE TGoodsStockQty.JEditDeptID " & _
            "                            WHEN 0 THEN '' " & _
            "                            ELSE a.JClassName " & _
            "                       END " & _
            "FROM   ( " & _
            "           SELECT TGoods.JID, " & _
            "                  TGoods.JGoodsCode, " & _
            "                  TGoods.JGoodsName, " & _
            "                  TGoods.JPyCode, " & _
            "                  TGoods.JModel, " & _
            "                  TGoods.JUnit, " & _
            "                  TGoods.JSupClientID, " & _
            "                  TGoods.JClassID, " & _
            "                  TGoods.JBarCode, " & _
            "                  TGoods.JPointSalePrice, " & _
            "                  TGoods.JSale3Price, " & _
            "                  TGoods.JSale4Price, " & _
            "                  TGoods.JSale5Price, " & _
            "                  TGoods.JWholesaleprice, " & _
            "                  TGoods.JRefCostPrice, " & _
            "                  TGoods.JMinInPrice, " & _
            "                  TGoods.JMaxInPrice, " & _
            "                  TGoods.JMainProductsMark, " & _
            "                  TGoods.JSupplyType, " & _
            "                  TGoods.JNoUse, " & _
            "                  TGoods.JQualityPeriod, " & _
            "                  TGoods.JAuthorisationCode, " & _
            "                  TGoods.JSex AS JSexID, " & _
            "                  TGoods.JBrandID, " & _
            "                  TGoods.JSeasonID, " & _
            "                  TStock.JID AS JStockID, " & _
            "                  TGoods.JDrawingNumber, " & _
            "                  TGoods.JShareUse, " & _
            "                  TGoods.JEditDeptID, " & _
            "                  TGoods.JColorID " & _
            "           FROM   tgoods, " & _
            "                  tstock " & _
            "       ) AS TGoodsStockQty " & _
            "       LEFT OUTER JOIN TBasicsort " & _
            "            ON  TGoodsStockQty.JClassID = TBasicsort.JID " & _
            "       LEFT OUTER JOIN TStock " & _
            "            ON  TGoodsStockQty.JStockID = TStock.JID " & _
            "       LEFT OUTER JOIN TSupClient " & _
            "            ON  TGoodsStockQty.JSupClientID = TSupClient.JID " & _
            "       LEFT OUTER JOIN VGoodsStock " & _
            "            ON  TGoodsStockQty.JStockID = VGoodsStock.JStockID " & _
            "            AND TGoodsStockQty.JID = VGoodsStock.JGoodsID " & _
            "       LEFT OUTER JOIN TBrand " & _
            "            ON  TGoodsStockQty.JBrandID = TBrand.JID " & _
            "       LEFT OUTER JOIN TMultiunit " & _
            "            ON  TGoodsStockQty.JID = TMultiunit.JGoodsID " & _
            "            AND JDefaultUnit = 1 " & _
            "       LEFT OUTER JOIN (SELECT * FROM TGoodsAuxAtt WHERE JFunctionID = 30020) AS TGoodsAuxAtt " & _
            "            ON  TGoodsStockQty.JColorID = TGoodsAuxAtt.JID " & _
            "       LEFT OUTER JOIN TDepartment a " & _
            "            ON  a.JID = TGoodsStockQty.JEditDeptID  ")

        sSql = "ALTER PROC CSelectGoodsByCon " & _
                "    @sVSelectCondition1 VARCHAR(5000), " & _
                "    @bDisplayStockQty VARCHAR(20), " & _
                "    @sVSelectCondition2 VARCHAR(500) = '', " & _
                "    @iUseCode INT = 0 " & _
                "AS " & _
                "SET NOCOUNT OFF " & _
                "DECLARE @sSqlcon1  VARCHAR(5000) " & _
                "DECLARE @sSqlcon2  VARCHAR(" & iVarLen & ") " & _
                "IF @iUseCode = 0 " & _
                "    SET @sSqlcon1 = '' " & _
                "ELSE " & _
                "    SET @sSqlcon1 = ' where TGoods.jid not in(select JGoodsID from TMultiUnit where JDefaultunit=1)' " & _
                " " & _
                "EXEC ( " & _
                "         'select * into #b from ( select TGoods.JID,JMultiUnitID=0,JGoodsMarkCode=JGoodsCode,JGoodsCode, " & _
                "JGoodsName,JModel,JUnit,TGoods.JMemo,JClassID,JSupClientID,jbrandid, " & _
                "JEditDeptID,JBarCode,JPointSalePrice,JSale3Price, " & _
                "JClassName = CASE JClassID WHEN 0 THEN '''' ELSE TBasicsort.JClassName END, " & _
                "JPriceAttID=isnull(TBasicSort.JPriceAttID,0),JNoUse,JDrawingNumber,TGoods.JPYCode, " & _
                "JRetailDiscRate,JMinInPrice,JWholeSalePrice,JSale4Price,JRefCostPrice, " & _
                "JSale5Price,JSale6Price,JSale7Price,JMainProductsMark,JShareUse,JTransRate=1,JColorName = ISNULL(TGoodsAuxAtt.JClassName, '''') " & _
                "from TGoods " & _
                "left outer join TBasicSort on TBasicSort.JID=TGoods.JClassID " & _
                "LEFT OUTER JOIN (SELECT JID, JClassName FROM TGoodsAuxAtt WHERE JFunctionID = 30020) TGoodsAuxAtt ON TGoodsAuxAtt.JID = TGoods.JColorID " & _
                "' + @sSqlcon1 + ' " & _
                "union all " & _
                "select " & _
                "JID=VMultiUnit.JGoodsID,JMultiUnitID=VMultiUnit.JID,JGoodsMarkCode=VMultiUnit.JBarCode,JGoodsCode, " & _
                "JGoodsName,JModel,JUnit,VMultiUnit.JMemo, " & _
                "JClassID,JSupClientID,jbrandid, " & _
                "JEditDeptID,JBarCode,JPointSalePrice,JSale3Price, " & _
                "JClassName = CASE VMultiUnit.JClassID WHEN 0 THEN '''' ELSE TBasicsort.JClassName END, " & _
                "JPriceAttID=isnull(TBasicSort.JPriceAttID,0),JNoUse,JDrawingNumber,VMultiUnit.JPYCode, " & _
                "JRetailDiscRate,JMinInPrice,JWholeSalePrice,JSale4Price,JRefCostPrice, " & _
                "JSale5Price,JSale6Price,JSale7Price ,JMainProductsMark,JShareUse,JTransRate,JColorName = ISNULL(TGoodsAuxAtt.JClassName, '''') " & _
                "from VMultiUnit " & _
                "left outer join TBasicSort on TBasicSort.JID=VMultiUnit.JClassID " & _
                "LEFT OUTER JOIN (SELECT JID, JColorID FROM TGoods) TGoods ON TGoods.JID = VMultiUnit.JGoodsID " & _
                "LEFT OUTER JOIN (SELECT * FROM TGoodsAuxAtt WHERE JFunctionID = 30020) TGoodsAuxAtt ON TGoodsAuxAtt.JID = TGoods.JColorID " & _
                ") as TGoodsMuilt ' + @sVSelectCondition1 + ' " & _
                "if ' + @bDisplayStockQty + ' = 0 " & _
                "begin select JIsSelected=0,* from #b end " & _
                "else " & _
                "select JIsSelected=0,TGoodStockQty.JID,TGoodStockQty.JMultiUnitID,JGoodsMarkCode,JGoodsCode, " & _
                "JGoodsName,JModel,JUnit,JStockQty =case when JTransRate <>1 then isnull(VGoodsStock.JNowQty, 0)/JTransRate else isnull(VGoodsStock.JNowQty, 0) end, " & _
                "JCanOutQty=case when JTransRate <>1 then isnull(VGoodsStock.JEnsendQty,0)/JTransRate else isnull(VGoodsStock.JEnsendQty,0) end, " & _
                "TGoodStockQty.JMemo,TGoodStockQty.JClassID,JSupClientID,JPointSalePrice, " & _
                "JSupClientName = CASE TGoodStockQty.JSupClientID WHEN 0 THEN '''' ELSE TSupClient.JSupClientName END,JBarCode, " & _
                "TGoodStockQty.JClassName,JSale3Price,JPriceAttID,TGoodStockQty.JNoUse,JDrawingNumber,TGoodStockQty.JPYCode, " & _
                "JRetailDiscRate,JMinInPrice,JSale4Price,JWholeSalePrice,JRefCostPrice,jbrandid, " & _
                "JSale5Price,JSale6Price,JSale7Price ,JMainProductsMark,JShareUse,JTransRate,TGoodStockQty.JStockID, JColorName from " & _
                "(select #b.*,TStock.jid as JStockID from #b,TStock) as TGoodStockQty " & _
                "left outer join TSupClient " & _
                "ON TGoodStockQty.JSupClientID = TSupClient.JID " & _
                "left outer join VGoodsStock " & _
                "on TGoodStockQty.JID =JGoodsID and TGoodStockQty.JStockID=VGoodsStock.JStockID " & _
                "' + @sVSelectCondition2 " & _
                "     )  "

        PRunTransCmd(sSql)

        PRunTransCmd("ALTER VIEW VPurchaseStatus " & _
            "AS " & _
            "SELECT TPurchaseStatus.JID, " & _
            "       TPurchaseStatus.JBillDate, " & _
            "       TPurchaseStatus.JBillCode, " & _
            "       TPurchaseStatus.JBillType, " & _
            "       TPurchaseStatus.JGridType, " & _
            "       TPurchaseStatus.JRedkey, " & _
            "       TPurchaseStatus.JDeptID, " & _
            "       TGoods.JBarCode, " & _
            "       ISNULL(TGoods.JPointSalePrice, 0) AS JPointSalePrice, " & _
            "       ISNULL(TGoodsPrice.JPointSalePrice, 0) AS JDeptPrice, " & _
            "       JDeptCode = CASE TPurchaseStatus.JDeptID " & _
            "                        WHEN 0 THEN '' " & _
            "                        ELSE TDepartment.JClassCode " & _
            "                   END, " & _
            "       JDeptName = CASE TPurchaseStatus.JDeptID " & _
            "                        WHEN 0 THEN '' " & _
            "                        ELSE TDepartment.JClassName " & _
            "                   END, " & _
            "       TPurchaseStatus.JSecondDeptID, " & _
            "       JSecondDeptCode = CASE TPurchaseStatus.JSecondDeptID " & _
            "                              WHEN 0 THEN '' " & _
            "                              ELSE TSecondDepartment.JClassCode " & _
            "                         END, " & _
            "       JSecondDeptName = CASE TPurchaseStatus.JSecondDeptID " & _
            "                              WHEN 0 THEN '' " & _
            "                              ELSE TSecondDepartment.JClassName " & _
            "                         END, " & _
            "       JHandleID = ISNULL(TPurchaseStatus.JHandleID, 0), " & _
            "       JHandleCode = CASE ISNULL(TPurchaseStatus.JHandleID, 0) " & _
            "                          WHEN 0 THEN '' " & _
            "                          ELSE TEmployee.JEmpCode " & _
            "                     END, " & _
            "       JHandleName = CASE ISNULL(TPurchaseStatus.JHandleID, 0) " & _
            "                          WHEN 0 THEN '' " & _
            "                          ELSE TEmployee.JEmpName " & _
            "                     END, " & _
            "       JAreaID = ISNULL(TSupClient.JAreaID, 0), " & _
            "       JAreaCode = CASE ISNULL(TSupClient.JAreaID, 0) " & _
            "                        WHEN 0 THEN '' " & _
            "                        ELSE TBasicSort.JClassCode " & _
            "                   END, " & _
            "       JAreaName = CASE ISNULL(TSupClient.JAreaID, 0) " & _
            "                        WHEN 0 THEN '' " & _
            "                        ELSE TBasicSort.JClassName " & _
            "                   END, " & _
            "       JSupClientClassID = ISNULL(TSupClient.JClassID, 0), " & _
            "       JSupClientID = ISNULL(TPurchaseStatus.JSupClientID, 0), " & _
            "       JSupClientCode = CASE ISNULL(TPurchaseStatus.JSupClientID, 0) " & _
            "                             WHEN 0 THEN '' " & _
            "                             ELSE TSupClient.JSupClientCode " & _
            "                        END, " & _
            "       JSupClientName = CASE ISNULL(TPurchaseStatus.JSupClientID, 0) " & _
            "                             WHEN 0 THEN '' " & _
            "                             ELSE TSupClient.JSupClientName " & _
            "                        END, " & _
            "       JClassID = ISNULL(TGoods.JClassID, 0), " & _
            "       JGoodsID = ISNULL(TPurchaseStatus.JGoodsID, 0), " & _
            "       JGoodsCode = CASE ISNULL(TPurchaseStatus.JGoodsID, 0) " & _
            "                         WHEN 0 THEN '' " & _
            "                         ELSE TGoods.JGoodsCode " & _
            "                    END, " & _
            "       JGoodsName = CASE ISNULL(TPurchaseStatus.JGoodsID, 0) " & _
            "                         WHEN 0 THEN '' " & _
            "                         ELSE TGoods.JGoodsName " & _
            "                    END, " & _
            "       JColorID = ISNULL(TGoods.JColorID, 0), " & _
            "       JColorName = CASE ISNULL(TGoodsAuxAtt.JID, 0) " & _
            "                         WHEN 0 THEN '' " & _
            "                         ELSE TGoodsAuxAtt.JClassName " & _
            "                    END, " & _
            "       JBillColorName, " & _
            "       JModel = CASE ISNULL(TPurchaseStatus.JGoodsID, 0) " & _
            "                     WHEN 0 THEN '' " & _
            "                     ELSE TGoods.JModel " & _
            "                END, " & _
            "       JUnit = CASE ISNULL(TPurchaseStatus.JGoodsID, 0) " & _
            "                    WHEN 0 THEN '' " & _
            "                    ELSE TGoods.JUnit " & _
            "               END, " & _
            "       JSupplierID = ISNULL(TGoods.JSupClientID, 0), " & _
            "       JSupplierCode = CASE ISNULL(TGoods.JSupClientID, 0) " & _
            "                            WHEN 0 THEN '' " & _
            "                            ELSE TSupClient2.JSupClientCode " & _
            "                       END, " & _
            "       JSupplierName = CASE ISNULL(TGoods.JSupClientID, 0) " & _
            "                            WHEN 0 THEN '' " & _
            "                            ELSE TSupClient2.JSupClientName " & _
            "                       END, " & _
            "       JBrandID = CASE ISNULL(TPurchaseStatus.JGoodsID, 0) " & _
            "                       WHEN 0 THEN '' " & _
            "                       ELSE TGoods.JBrandID " & _
            "                  END, " & _
            "       JPurchaseQty = ISNULL(TPurchaseStatus.JGridQty, 0), " & _
            "       JPurchasePrice = CASE JGridQty " & _
            "                             WHEN 0.0 THEN 0.0 " & _
            "                             ELSE JPurchaseAmt / JGridQty " & _
            "                        END, " & _
            "       TPurchaseStatus.JMultiQty, " & _
            "       JMultiPrice = CASE JMultiQty " & _
            "                          WHEN 0 THEN 0 " & _
            "                          ELSE JPurchaseAmt / JMultiQty " & _
            "                     END, " & _
            "       JPurchaseAmt = ISNULL(TPurchaseStatus.JPurchaseAmt, 0), " & _
            "       JTaxAmt = ISNULL(TPurchaseStatus.JPurchaseTax, 0), " & _
            "       JGridAmt = ISNULL(TPurchaseStatus.JGridAmt, 0), " & _
            "       JPurchaseTax, " & _
            "       TPurchaseStatus.JMemo, " & _
            "       JStockID, " & _
            "       JPurchSaleMethod, " & _
            "       JPurchSaleMethodName " & _
            "FROM   ( " & _
            "           SELECT TStockIOBill.JID, " & _
            "                  TStockIOBill.JBillDate, " & _
            "                  TStockIOBill.JBillCode, " & _
            "                  TStockIOBill.JBillType, " & _
            "                  JGridType, " & _
            "                  TStockIOBill.JRedkey, " & _
            "                  TStockIOBill.JDeptID, " & _
            "                  TStockIOBill.JSecondDeptID, " & _
            "                  TStockIOBill.JHandleID, " & _
            "                  TStockIOBill.JSupClientID, " & _
            "                  TStockIOGrid.JGoodsID, " & _
            "                  JBillColorName=JColorName, " & _
            "                  JGridQty = CASE " & _
            "                                   WHEN JMultiUnitID > 0 THEN JGridQty * JTransRate " & _
            "                                  ELSE JGridQty " & _
            "                             END, " & _
            "                  JMultiQty = JGridQty, " & _
            "                  TStockIOGrid.JMultiUnitText, " & _
            "                  JGridAmt = TStockIOGrid.JGridAmt + TStockIOGrid.JSharedFeeAmt, " & _
            "                  JPurchaseAmt = ROUND(TStockIOGrid.JGridAmt / (1 + TStockIOGrid.JTaxRate), 2) + " & _
            "                  TStockIOGrid.JSharedFeeAmt, " & _
            "                  JPurchaseTax = TStockIOGrid.JGridAmt - ROUND(TStockIOGrid.JGridAmt / (1 + TStockIOGrid.JTaxRate), 2), " & _
            "                  TStockIOGrid.JMemo, " & _
            "                  TStockIOBill.JStockID, " & _
            "                  TStockIOBill.JPurchSaleMethod, " & _
            "                  JPurchSaleMethodName = ISNULL(TPurchSaleMethod.JClassName, '') " & _
            "           FROM   TStockIOBill " & _
            "                  LEFT OUTER JOIN TPurchSaleMethod " & _
            "                       ON  TPurchSaleMethod.JID = TStockIOBill.JPurchSaleMethod " & _
            "                  LEFT OUTER JOIN TStockIOGrid " & _
            "                       ON  TStockIOGrid.JBillID = TStockIOBill.JID " & _
            "           WHERE  TStockIOBill.JUseID >= 0 " & _
            "                  AND TStockIOBill.JBillType IN (1101, 1299, 1106, 1109) " & _
            "           UNION ALL " & _
            "           SELECT TAdjBill.JID, " & _
            "                  TAdjBill.JBillDate, " & _
            "                  TAdjBill.JBillCode, " & _
            "                  TAdjBill.JBillType, " & _
            "                  JGridType = 0, " & _
            "                  JRedkey = 0, " & _
            "                  TAdjBill.JDeptID, " & _
            "                  JSecondDeptID = 0, " & _
            "                  TAdjBill.JHandleID, " & _
            "                  TAdjBill.JSupClientID, " & _
            "                  TAdjGrid.JGoodsID, " & _
            "                  JBillColorName='', " & _
            "                  JGridQty = 0.0, " & _
            "                  JMultiQty = 0.0, " & _
            "                  TAdjGrid.JMultiUnitText, " & _
            "                  JGridAmt, " & _
            "                  JGridAmt AS JPurchaseAmt, " & _
            "                  JPurchaseTax = 0.0, " & _
            "                  JMemo = '', " & _
            "                  TAdjBill.JStockID, " & _
            "                  JPurchSaleMethod = 0, " & _
            "                  JPurchSaleMethodName = '采购调价单' " & _
            "           FROM   TAdjBill " & _
            "                  LEFT OUTER JOIN TAdjGrid " & _
            "                       ON  TAdjGrid.JBillID = TAdjBill.JID " & _
            "           WHERE  TAdjBill.JUseID >= 0 " & _
            "                  AND TAdjBill.JBillType = 1404 " & _
            "       ) AS TPurchaseStatus " & _
            "       LEFT OUTER JOIN TDepartment " & _
            "            ON  TPurchaseStatus.JDeptID = TDepartment.JID " & _
            "       LEFT OUTER JOIN TDepartment AS TSecondDepartment " & _
            "            ON  TPurchaseStatus.JSecondDeptID = TSecondDepartment.JID " & _
            "       LEFT OUTER JOIN TGoods " & _
            "            ON  TPurchaseStatus.JGoodsID = TGoods.JID " & _
            "       LEFT OUTER JOIN (SELECT * FROM TGoodsAuxAtt WHERE JFunctionID = 30020) as TGoodsAuxAtt " & _
            "            ON TGoodsAuxAtt.JID = TGoods.JColorID " & _
            "       LEFT OUTER JOIN TSupClient " & _
            "            ON  TPurchaseStatus.JSupClientID = TSupClient.JID " & _
            "       LEFT OUTER JOIN TSupClient AS TSupClient2 " & _
            "            ON  TGoods.JSupClientID = TSupClient2.JID " & _
            "       LEFT OUTER JOIN TEmployee " & _
            "            ON  TPurchaseStatus.JHandleID = TEmployee.JID " & _
            "       LEFT OUTER JOIN TBasicSort " & _
            "            ON  TSupClient.JAreaID = TBasicSort.JID " & _
            "       LEFT OUTER JOIN TGoodsPrice " & _
            "            ON  ( " & _
            "                    TPurchaseStatus.JGoodsID = TGoodsPrice.JGoodsID " & _
            "                    AND TPurchaseStatus.JDeptID = TGoodsPrice.JDeptID " & _
            "            ) ")

        PRunTransCmd("ALTER VIEW VSaleOrderStatus " & _
            "AS " & _
            "SELECT TmpSaleOrderStatus.JID, " & _
            "       TmpSaleOrderStatus.JGridID, " & _
            "       TmpSaleOrderStatus.JBillDate, " & _
            "       TmpSaleOrderStatus.JBillCode, " & _
            "       TmpSaleOrderStatus.JBillType, " & _
            "       TmpSaleOrderStatus.JDeptID, " & _
            "       TmpSaleOrderStatus.JStockID, " & _
            "       JStockCode = ISNULL(TStock.JClassCode, ''), " & _
            "       JStockName = ISNULL(TStock.JClassName, ''), " & _
            "       JDeptCode = ISNULL(TDepartment.JClassCode, ''), " & _
            "       JDeptName = ISNULL(TDepartment.JClassName, ''), " & _
            "       TmpSaleOrderStatus.JSecondDeptID, " & _
            "       JSecondDeptCode = ISNULL(TSecondDepartment.JClassCode, ''), " & _
            "       JSecondDeptName = ISNULL(TSecondDepartment.JClassName, ''), " & _
            "       JSecondDeptType = ISNULL(TSecondDepartment.JDeptType, 0), " & _
            "       TmpSaleOrderStatus.JHandleID, " & _
            "       JHandleCode = ISNULL(TEmployee.JEmpCode, ''), " & _
            "       JHandleName = ISNULL(TEmployee.JEmpName, ''), " & _
            "       JAreaID = ISNULL(TSupClient.JAreaID, 0), " & _
            "       JAreaCode = ISNULL(TBasicSort.JClassCode, ''), " & _
            "       JAreaName = ISNULL(TBasicSort.JClassName, ''), " & _
            "       JSupClientClassID = ISNULL(TSupClient.JClassID, 0), " & _
            "       TmpSaleOrderStatus.JSupClientID, " & _
            "       JSupClientCode = ISNULL(TSupClient.JSupClientCode, ''), " & _
            "       JSupClientName = ISNULL(TSupClient.JSupClientName, ''), " & _
            "       TmpSaleOrderStatus.JMemo, " & _
            "       TGoods.JClassID, " & _
            "       JClassCode = ISNULL(TGoodsClass.JClassCode, ''), " & _
            "       JClassName = ISNULL(TGoodsClass.JClassName, ''), " & _
            "       TmpSaleOrderStatus.JGoodsID, " & _
            "       TGoods.JGoodsCode, " & _
            "       TGoods.JGoodsName, " & _
            "       JColorName=ISNULL(TGoodsAuxAtt.JClassName,''), " & _
            "       TmpSaleOrderStatus.JBillColorName, " & _
            "       TGoods.JModel, " & _
            "       TGoods.JUnit, " & _
            "       TGoods.JSeasonID, " & _
            "       TGoods.JBrandID, " & _
            "       JBrandCode = ISNULL(TBrand.JClassCode, ''), " & _
            "       JBrandName = ISNULL(TBrand.JClassName, ''), " & _
            "       TGoods.JSex, " & _
            "       TGoods.JPlace, " & _
            "       JOrderQty = TmpSaleOrderStatus.JGridQty, " & _
            "       JOrderPrice = TmpSaleOrderStatus.JGridPrice, " & _
            "       TmpSaleOrderStatus.JTaxOrderPrice, " & _
            "       TmpSaleOrderStatus.JTaxRate, " & _
            "       JDiscRate, " & _
            "       TmpSaleOrderStatus.JGridAmt, " & _
            "       JSupplierID = TGoods.JSupClientID, " & _
            "       TGoods.JSupplyType, " & _
            "       JSupplierCode = CASE TGoods.JSupplyType " & _
            "                            WHEN 0 THEN ISNULL(TSupplier.JSupClientCode, '') " & _
            "                            ELSE ISNULL(TInSupplier.JClassCode, '') " & _
            "                       END, " & _
            "       JSupplierName = CASE TGoods.JSupplyType " & _
            "                            WHEN 0 THEN ISNULL(TSupplier.JSupClientName, '') " & _
            "                            ELSE ISNULL(TInSupplier.JClassName, '') " & _
            "                       END " & _
            "FROM   ( " & _
            "           SELECT TOrderBill.JID, " & _
            "                  JGridID = TOrderGrid.JID, " & _
            "                  TOrderBill.JBillDate, " & _
            "                  TOrderBill.JBillCode, " & _
            "                  TOrderBill.JBillType, " & _
            "                  TOrderBill.JDeptID, " & _
            "                  TOrderBill.JSecondDeptID, " & _
            "                  TOrderBill.JStockID, " & _
            "                  TOrderBill.JHandleID, " & _
            "                  TOrderBill.JSupClientID, " & _
            "                  TOrderBill.JMemo, " & _
            "                  TOrderGrid.JGoodsID, " & _
            "                  TOrderGrid.JGridQty, " & _
            "                  TOrderGrid.JGridPrice, " & _
            "                  JTaxOrderPrice = CASE TOrderGrid.JTaxRate " & _
            "                                        WHEN 0 THEN TOrderGrid.JGridPrice " & _
            "                                        ELSE TOrderGrid.JGridPrice * (1 + TOrderGrid.JTaxRate) " & _
            "                                   END, " & _
            "                  TOrderGrid.JTaxRate, " & _
            "                  TOrderGrid.JDiscRate, " & _
            "                  TOrderGrid.JGridAmt, " & _
            "                  JBillColorName= JColorName " & _
            "           FROM   TOrderBill " & _
            "                  LEFT OUTER JOIN ( " & _
            "                           SELECT JID, " & _
            "                                  JBillID, " & _
            "                                  JGoodsID, " & _
            "                                  JGridQty = CASE " & _
            "                                                   WHEN JMultiUnitID > 0 THEN JGridQty * JTransRate " & _
            "                                                  ELSE JGridQty " & _
            "                                             END, " & _
            "                                  JChkrQty = CASE " & _
            "                                                   WHEN JMultiUnitID > 0 THEN JChkrQty * JTransRate " & _
            "                                                  ELSE JChkrQty " & _
            "                                             END, " & _
            "                                  JGridAmt, " & _
            "                                  JGridPrice = CASE " & _
            "                                                     WHEN JMultiUnitID > 0 " & _
            "                           AND JTransRate > 0 THEN JGridPrice / JTransRate ELSE JGridPrice END, " & _
            "                           JDiscRate, " & _
            "                           JUseID, " & _
            "                           JReceivingInform, " & _
            "                           JOrderID, " & _
            "                           JUseBillType, " & _
            "                           JTaxRate, " & _
            "                           JMultiUnitID, " & _
            "                           JMultiUnitText, " & _
            "                           JTransRate, " & _
            "                           JColorName FROM TOrderGrid " & _
            "                       ) AS TOrderGrid " & _
            "                       ON  TOrderGrid.JBillID = TOrderBill.JID " & _
            "           WHERE  TOrderBill.JUseID >= 0 " & _
            "                  AND TOrderBill.JBillType IN (1301, 1302) " & _
            "       ) AS TmpSaleOrderStatus " & _
            "       LEFT OUTER JOIN TDepartment " & _
            "            ON  TDepartment.JID = TmpSaleOrderStatus.JDeptID " & _
            "       LEFT OUTER JOIN TDepartment AS TSecondDepartment " & _
            "            ON  TSecondDepartment.JID = TmpSaleOrderStatus.JSecondDeptID " & _
            "       LEFT OUTER JOIN TGoods " & _
            "            ON  TGoods.JID = TmpSaleOrderStatus.JGoodsID " & _
            "       LEFT OUTER JOIN (Select JID,JClassName from TGoodsAuxAtt where JFunctionID=30020) as TGoodsAuxAtt " & _
            "             ON  TGoodsAuxAtt.JID=TGoods.JColorID " & _
            "       LEFT OUTER JOIN TBrand " & _
            "            ON  TGoods.JBrandID = TBrand.JID " & _
            "       LEFT OUTER JOIN TSupClient AS TSupplier " & _
            "            ON  TSupplier.JID = TGoods.JSupClientID " & _
            "       LEFT OUTER JOIN TDepartment AS TInSupplier " & _
            "            ON  TInSupplier.JID = TGoods.JSupClientID " & _
            "       LEFT OUTER JOIN TSupClient " & _
            "            ON  TSupClient.JID = TmpSaleOrderStatus.JSupClientID " & _
            "       LEFT OUTER JOIN TEmployee " & _
            "            ON  TEmployee.JID = TmpSaleOrderStatus.JHandleID " & _
            "       LEFT OUTER JOIN TBasicSort " & _
            "            ON  TBasicSort.JID = ISNULL(TSupClient.JAreaID, 0) " & _
            "       LEFT OUTER JOIN TBasicSort AS TGoodsClass " & _
            "            ON  TGoodsClass.JID = TGoods.JClassID " & _
            "       LEFT OUTER JOIN TStock AS TStock " & _
            "            ON  TStock.JID = TmpSaleOrderStatus.JStockID ")

        PRunTransCmd("ALTER VIEW VSaleStatus " & _
            "AS  " & _
            "SELECT TmpSaleStatus.JID, " & _
            "       TmpSaleStatus.JGridID, " & _
            "       TmpSaleStatus.JBillDate, " & _
            "       TmpSaleStatus.JBillCode, " & _
            "       JCustomBillCode, " & _
            "       TmpSaleStatus.JBillType, " & _
            "       TmpSaleStatus.JRedkey, " & _
            "       TmpSaleStatus.JDeptID, " & _
            "       TmpSaleStatus.JStockID, " & _
            "       JBatchCode = ISNULL(TmpSaleStatus.JBatchCode, ''), " & _
            "       JStockCode = ISNULL(TStock.JClassCode, ''), " & _
            "       JStockName = ISNULL(TStock.JClassName, ''), " & _
            "       JDeptCode = ISNULL(TDepartment.JClassCode, ''), " & _
            "       JDeptName = ISNULL(TDepartment.JClassName, ''), " & _
            "       TmpSaleStatus.JSecondDeptID, " & _
            "       JSecondDeptCode = ISNULL(TSecondDepartment.JClassCode, ''), " & _
            "       JSecondDeptName = ISNULL(TSecondDepartment.JClassName, ''), " & _
            "       JSecondDeptType = ISNULL(TSecondDepartment.JDeptType, 0), " & _
            "       TmpSaleStatus.JHandleID, " & _
            "       JHandleCode = ISNULL(TEmployee.JEmpCode, ''), " & _
            "       JHandleName = ISNULL(TEmployee.JEmpName, ''), " & _
            "       JAreaID = ISNULL(TSupClient.JAreaID, 0), " & _
            "       JAreaCode = ISNULL(TBasicSort.JClassCode, ''), " & _
            "       JAreaName = ISNULL(TBasicSort.JClassName, ''), " & _
            "       JSupClientClassID = ISNULL(TSupClient.JClassID, 0), " & _
            "       TmpSaleStatus.JSupClientID, " & _
            "       JSupClientCode = ISNULL(TSupClient.JSupClientCode, ''), " & _
            "       JSupClientName = ISNULL(TSupClient.JSupClientName, ''), " & _
            "       JAddress = ISNULL(TSupClient.JAddress, ''), " & _
            "       JTele = ISNULL(TSupClient.JTele, ''), " & _
            "       TmpSaleStatus.JPurchSaleMethod, " & _
            "       TmpSaleStatus.JGridType, " & _
            "       TmpSaleStatus.JMemo, " & _
            "       TGoods.JClassID, " & _
            "       JClassCode = ISNULL(TGoodsClass.JClassCode, ''), " & _
            "       JClassName = ISNULL(TGoodsClass.JClassName, ''), " & _
            "       TmpSaleStatus.JGoodsID, " & _
            "       TGoods.JGoodsCode, " & _
            "       TGoods.JGoodsName, " & _
            "       JColorID = TGoods.JColorID, " & _
            "       JColorName = ISNULL(TGoodsAuxAtt.JClassName, ''), " & _
            "       JBillColorName =CASE WHEN JBillColorName = '' THEN ISNULL(TGoodsAuxAtt.JClassName, '')  " & _
            "                        ELSE JBillColorName end , " & _
            "       TGoods.JModel, " & _
            "       TGoods.JUnit, " & _
            "       TGoods.JSeasonID, " & _
            "       TGoods.JBrandID, " & _
            "       JBrandCode = ISNULL(TBrand.JClassCode, ''), " & _
            "       JBrandName = ISNULL(TBrand.JClassName, ''), " & _
            "       TGoods.JSex, " & _
            "       TGoods.JPlace, " & _
            "       JSaleQty = TmpSaleStatus.JGridQty, " & _
            "       JPreDescPrice = TmpSaleStatus.JGridPrice, " & _
            "       JSalePrice = CASE JGridQty  " & _
            "                         WHEN 0.0 THEN 0.0  " & _
            "                         ELSE JSaleAmt / JGridQty  " & _
            "                    END, " & _
            "       TmpSaleStatus.JMultiQty, " & _
            "       JMultiPrice = CASE JMultiQty  " & _
            "                          WHEN 0 THEN 0  " & _
            "                          ELSE JSaleAmt / JMultiQty  " & _
            "                     END, " & _
            "       TmpSaleStatus.JSaleAmt, " & _
            "       TmpSaleStatus.JSaleTax, " & _
            "       TmpSaleStatus.JGridAmt, " & _
            "       TmpSaleStatus.JPreDiscAmt, " & _
            "       JClrAmt = ROUND(TmpSaleStatus.JClrPrice * TmpSaleStatus.JGridQty, 2), " & _
            "       TmpSaleStatus.JCostPrice, " & _
            "       JSupplierID = TGoods.JSupClientID, " & _
            "       TGoods.JSupplyType, " & _
            "       JSupplierCode = CASE TGoods.JSupplyType  " & _
            "                            WHEN 0 THEN ISNULL(TSupplier.JSupClientCode, '')  " & _
            "                            ELSE ISNULL(TInSupplier.JClassCode, '')  " & _
            "                       END, " & _
            "       JSupplierName = CASE TGoods.JSupplyType  " & _
            "                            WHEN 0 THEN ISNULL(TSupplier.JSupClientName, '')  " & _
            "                            ELSE ISNULL(TInSupplier.JClassName, '')  " & _
            "                       END, " & _
            "       TmpSaleStatus.JByRefBillID, " & _
            "       TmpSaleStatus.JByRefBillDate, " & _
            "       JByRefGridID = CASE  " & _
            "                           WHEN TmpSaleStatus.JByRefBillID > 0 THEN ISNULL( " & _
            "                                    ( " & _
            "                                        SELECT TOP 1 JID " & _
            "                                        FROM   TStockIOGrid AS TMoveOutGrid " & _
            "                                        WHERE  TMoveOutGrid.JBillID = TmpSaleStatus.JByRefBillID " & _
            "                                               AND TmpSaleStatus.JGoodsID = TMoveOutGrid.JGoodsID " & _
            "                                    ),  " & _
            "                                    0 " & _
            "                                ) " & _
            "                          ELSE 0 " & _
            "                      END, " & _
            "       TmpSaleStatus.JInOutMethodID, " & _
            "       JPurchSaleMethodName " & _
            "FROM   ( " & _
            "           SELECT TStockIOBill.JID, " & _
            "                  JGridID = TStockIOGrid.JID, " & _
            "                  TStockIOBill.JBillDate, " & _
            "                  TStockIOBill.JBillCode, " & _
            "                  TStockIOBill.JBillType, " & _
            "                  TStockIOBill.JRedkey, " & _
            "                  TStockIOBill.JDeptID, " & _
            "                  TStockIOBill.JSecondDeptID, " & _
            "                  TStockIOBill.JStockID, " & _
            "                  TStockIOBill.JHandleID, " & _
            "                  TStockIOBill.JSupClientID, " & _
            "                  TStockIOBill.JPurchSaleMethod, " & _
            "                  JGridType, " & _
            "                  JMemo = TStockIOBill.JMemo + ' ' + isnull(TStockIOGrid.JMemo,''), " & _
            "                  TStockIOGrid.JGoodsID, " & _
            "                  TStockIOGrid.JBatchCode, " & _
            "                  JGridQty = CASE " & _
            "                                   WHEN JMultiUnitID > 0 THEN JGridQty * JTransRate " & _
            "                                  ELSE JGridQty " & _
            "                             END, " & _
            "                  JMultiQty = JGridQty, " & _
            "                  JGridPrice, " & _
            "                  JSaleAmt = ROUND(TStockIOGrid.JGridAmt / (1 + TStockIOGrid.JTaxRate), 2), " & _
            "                  JSaleTax = TStockIOGrid.JGridAmt - " & _
            "                  ROUND(TStockIOGrid.JGridAmt / (1 + TStockIOGrid.JTaxRate), 2), " & _
            "                  TStockIOGrid.JGridAmt, " & _
            "                  TStockIOGrid.JGridQty * TStockIOGrid.JGridPrice AS JPreDiscAmt, " & _
            "                  TStockIOGrid.JClrPrice, " & _
            "                  TStockIOGrid.JCostPrice, " & _
            "                  JByRefBillID = CASE  " & _
            "                                      WHEN TStockIOBill.JBillType IN (1201) THEN ISNULL( " & _
            "                                               ( " & _
            "                                                   SELECT TOP 1 JID " & _
            "                                                   FROM   TStockIOBill AS TMoveOutBill " & _
            "                                                   WHERE  TMoveOutBill.JUseID = TStockIOBill.JID " & _
            "                                                          AND TMoveOutBill.JBillType = 1202 " & _
            "                                               ),  " & _
            "                                               0 " & _
            "                                           ) " & _
            "                                      WHEN TStockIOBill.JBillType IN (1199) THEN TStockIOBill.JUseID " & _
            "                                      ELSE 0 " & _
            "                                 END, " & _
            "                  JByRefBillDate = CASE  " & _
            "                                        WHEN TStockIOBill.JBillType IN (1201) THEN ISNULL( " & _
            "                                                 ( " & _
            "                                                     SELECT TOP 1 JBillDate " & _
            "                                                     FROM   TStockIOBill AS TMoveOutBill " & _
            "                                                     WHERE  TMoveOutBill.JUseID = TStockIOBill.JID " & _
            "                                                            AND TMoveOutBill.JBillType = 1202 " & _
            "                                                 ), " & _
            "                                                 TStockIOBill.JBillDate " & _
            "                                             ) " & _
            "                                        WHEN TStockIOBill.JBillType IN (1199) THEN ISNULL( " & _
            "                                                 ( " & _
            "                                                     SELECT TOP 1 TMoveOutBill.JBillDate " & _
            "                                                     FROM   TStockIOBill AS TMoveOutBill " & _
            "                                                     WHERE  TStockIOBill.JUseID = TMoveOutBill.JID " & _
            "                                                            AND TMoveOutBill.JBillType = 1202 " & _
            "                                                 ), " & _
            "                                                 TStockIOBill.JBillDate " & _
            "                                             ) " & _
            "                                        ELSE TStockIOBill.JBillDate " & _
            "                                   END, " & _
            "                  JInOutMethodID = CASE  " & _
            "                                        WHEN TStockIOBill.JBillType IN (1201, 1199) THEN ISNULL( " & _
            "                                                 ( " & _
            "                                                     SELECT JPara " & _
            "                                                     FROM   TDeptPara " & _
            "                                                     WHERE  TDeptPara.JParaID = 7007 " & _
            "                                                            AND TDeptPara.JDeptID = TStockIOBill.JDeptID " & _
            "                                                 ), " & _
            "                                                 0 " & _
            "                                             ) " & _
            "                                        ELSE 0 " & _
            "                                   END, " & _
            "                  JCustomBillCode,JBillColorName=JColorName, " & _
            "                  JPurchSaleMethodName = ISNULL(TPurchSaleMethod.JClassName, '') " & _
            "           FROM   TStockIOBill " & _
            "                  LEFT OUTER JOIN TPurchSaleMethod " & _
            "                       ON  TPurchSaleMethod.JID = TStockIOBill.JPurchSaleMethod " & _
            "                  LEFT OUTER JOIN TStockIOGrid " & _
            "                       ON  TStockIOGrid.JBillID = TStockIOBill.JID " & _
            "           WHERE  TStockIOBill.JUseID >= 0 " & _
            "                  AND TStockIOBill.JBillType IN (1201, 1199, 1206, 1209) " & _
            "           UNION ALL " & _
            "           SELECT b.JID, " & _
            "                  JGridID = g.JID, " & _
            "                  b.JBillDate, " & _
            "                  b.JBillCode, " & _
            "                  b.JBillType, " & _
            "                  JRedkey = 0, " & _
            "                  b.JDeptID, " & _
            "                  JSecondDeptID = 0, " & _
            "                  JStockID = 0, " & _
            "                  b.JHandleID, " & _
            "                  b.JSupClientID, " & _
            "                  JPurchSaleMethod = 0, " & _
            "                  JGridType = 0, " & _
            "                  b.JMemo, " & _
            "                  g.JGoodsID, " & _
            "                  JBatchCode = '', " & _
            "                  JSaleQty = g.JGridQty -g.JGridQty, " & _
            "                  JMultiQty = 0.0, " & _
            "                  JGridPrice, " & _
            "                  JSaleAmt = g.JGridAmt, " & _
            "                  JSaleTax = 0.0, " & _
            "                  JGridAmt = g.JGridAmt, " & _
            "                  g.JGridQty * g.JGridPrice AS JPreDiscAmt, " & _
            "                  JClrPrice = 0.0, " & _
            "                  JCostPrice = 0.0, " & _
            "                  JByRefBillID = 0, " & _
            "                  JByRefBillDate = b.JBillDate, " & _
            "                  JInOutMethodID = 0, " & _
            "                  JCustomBillCode,JBillColorName='', " & _
            "                  JPurchSaleMethodName = '销售调价单' " & _
            "           FROM   TAdjBill b " & _
            "                  LEFT OUTER JOIN TAdjGrid g " & _
            "                       ON  g.JBillID = b.JID " & _
            "           WHERE  b.JUseID >= 0 " & _
            "                  AND b.JBillType = 1402 " & _
            "       ) AS TmpSaleStatus " & _
            "       LEFT OUTER JOIN TDepartment " & _
            "            ON  TDepartment.JID = TmpSaleStatus.JDeptID " & _
            "       LEFT OUTER JOIN TDepartment AS TSecondDepartment " & _
            "            ON  TSecondDepartment.JID = TmpSaleStatus.JSecondDeptID " & _
            "       LEFT OUTER JOIN TGoods " & _
            "            ON  TGoods.JID = TmpSaleStatus.JGoodsID " & _
            "       LEFT OUTER JOIN (SELECT * FROM TGoodsAuxAtt WHERE JFunctionID = 30020) TGoodsAuxAtt " & _
            "            ON  TGoodsAuxAtt.JID = TGoods.JColorID " & _
            "       LEFT OUTER JOIN TBrand " & _
            "            ON  TGoods.JBrandID = TBrand.JID " & _
            "       LEFT OUTER JOIN TSupClient AS TSupplier " & _
            "            ON  TSupplier.JID = TGoods.JSupClientID " & _
            "       LEFT OUTER JOIN TDepartment AS TInSupplier " & _
            "            ON  TInSupplier.JID = TGoods.JSupClientID " & _
            "       LEFT OUTER JOIN TSupClient " & _
            "            ON  TSupClient.JID = TmpSaleStatus.JSupClientID " & _
            "       LEFT OUTER JOIN TEmployee " & _
            "            ON  TEmployee.JID = TmpSaleStatus.JHandleID " & _
            "       LEFT OUTER JOIN TBasicSort " & _
            "            ON  TBasicSort.JID = ISNULL(TSupClient.JAreaID, 0) " & _
            "       LEFT OUTER JOIN TBasicSort AS TGoodsClass " & _
            "            ON  TGoodsClass.JID = TGoods.JClassID " & _
            "       LEFT OUTER JOIN TStock AS TStock " & _
            "            ON  TStock.JID = TmpSaleStatus.JStockID ")

        PRunTransCmd("ALTER VIEW VSaleAnalyse " & _
            "AS " & _
            "SELECT VSaleStatus.JID, " & _
            "       VSaleStatus.JBillDate, " & _
            "       VSaleStatus.JBillCode, " & _
            "       VSaleStatus.JBillType, " & _
            "       VSaleStatus.JRedkey, " & _
            "       VSaleStatus.JDeptID, " & _
            "       VSaleStatus.JStockID, " & _
            "       VSaleStatus.JStockCode, " & _
            "       VSaleStatus.JStockName, " & _
            "       VSaleStatus.JDeptCode, " & _
            "       VSaleStatus.JDeptName, " & _
            "       VSaleStatus.JSecondDeptID, " & _
            "       VSaleStatus.JSecondDeptCode, " & _
            "       VSaleStatus.JSecondDeptName, " & _
            "       VSaleStatus.JHandleID, " & _
            "       VSaleStatus.JHandleCode, " & _
            "       VSaleStatus.JHandleName, " & _
            "       VSaleStatus.JAreaID, " & _
            "       VSaleStatus.JAreaCode, " & _
            "       VSaleStatus.JAreaName, " & _
            "       VSaleStatus.JSupClientClassID, " & _
            "       VSaleStatus.JSupClientID, " & _
            "       VSaleStatus.JSupClientCode, " & _
            "       VSaleStatus.JSupClientName, " & _
            "       VSaleStatus.JSecondDeptType, " & _
            "       VSaleStatus.JMemo, " & _
            "       VSaleStatus.JClassID, " & _
            "       VSaleStatus.JClassCode, " & _
            "       VSaleStatus.JClassName, " & _
            "       VSaleStatus.JGoodsID, " & _
            "       VSaleStatus.JGoodsCode, " & _
            "       VSaleStatus.JGoodsName, " & _
            "       VSaleStatus.JColorID, " & _
            "       VSaleStatus.JColorName, " & _
            "       VSaleStatus.JBillColorName, " & _
            "       VSaleStatus.JModel, " & _
            "       VSaleStatus.JUnit, " & _
            "       VSaleStatus.JSeasonID, " & _
            "       VSaleStatus.JBrandID, " & _
            "       VSaleStatus.JBrandCode, " & _
            "       VSaleStatus.JBrandName, " & _
            "       VSaleStatus.JSex, " & _
            "       VSaleStatus.JPlace, " & _
            "       VSaleStatus.JSaleQty, " & _
            "       JSaleQuantityPercent = 0.0, " & _
            "       VSaleStatus.JSaleAmt, " & _
            "       VSaleStatus.JSaleTax, " & _
            "       JSaleAmountPercent = 0.0, " & _
            "       VSaleStatus.JGridAmt, " & _
            "       VSaleStatus.JClrAmt, " & _
            "       JCostPrice = CASE VSaleStatus.JPurchSaleMethod " & _
            "                         WHEN 5002 THEN VSaleStatus.JCostPrice " & _
            "                         ELSE ISNULL(VSaleCostPrice.JCostPrice, 0.0) " & _
            "                    END, " & _
            "       JCostAmt = ROUND( " & _
            "           CASE VSaleStatus.JPurchSaleMethod " & _
            "                WHEN 5002 THEN VSaleStatus.JCostPrice " & _
            "                ELSE ISNULL(VSaleCostPrice.JCostPrice, 0.0) " & _
            "           END * VSaleStatus.JSaleQty, " & _
            "           2 " & _
            "       ), " & _
            "       JGPAmt = VSaleStatus.JSaleAmt - " & _
            "       ROUND( " & _
            "           CASE VSaleStatus.JPurchSaleMethod " & _
            "                WHEN 5002 THEN VSaleStatus.JCostPrice " & _
            "                ELSE ISNULL(VSaleCostPrice.JCostPrice, 0.0) " & _
            "           END * VSaleStatus.JSaleQty, " & _
            "           2 " & _
            "       ), " & _
            "       JGPPercent = 0.0, " & _
            "       JSingleGPPercent = 0.0, " & _
            "       VSaleStatus.JSupplierID, " & _
            "       VSaleStatus.JSupplyType, " & _
            "       VSaleStatus.JSupplierCode, " & _
            "       VSaleStatus.JSupplierName, " & _
            "       VSaleStatus.JGridType " & _
            "FROM   VSaleStatus " & _
            "       LEFT OUTER JOIN VSaleCostPrice " & _
            "            ON  VSaleCostPrice.JYear = YEAR(VSaleStatus.JBillDate) " & _
            "            AND VSaleCostPrice.JMonth = MONTH(VSaleStatus.JBillDate) " & _
            "            AND VSaleCostPrice.JDeptID = VSaleStatus.JDeptID " & _
            "            AND VSaleCostPrice.JGoodsID = VSaleStatus.JGoodsID ")

        PRunTransCmd("ALTER PROCEDURE CSaleStatus  " & _
            "	@sMachineCode VARCHAR(100) = '1',  " & _
            "	@iGroupID INT = 1,  " & _
            "	@sFields VARCHAR(" & iVarLen & "),  " & _
            "	@sCon VARCHAR(" & iVarLen & ") = ' where JStockID=1',  " & _
            "	@sOrderCon VARCHAR(" & iVarLen & ") = '',  " & _
            "	@iNeedCost INT = 1,  " & _
            "	@iCostMethod INT = 0,  " & _
            "	@sDeptID VARCHAR(" & iVarLen & ") = '',  " & _
            "	@sGoodsID VARCHAR(" & iVarLen & ") = '',  " & _
            "	@sBeginYM INT,  " & _
            "	@sEndYM INT  " & _
            "AS  " & _
            "	SET NOCOUNT ON  " & _
            "	IF @iCostMethod = 0  " & _
            "	    IF @iNeedCost = 0  " & _
            "	    BEGIN  " & _
            "	        SELECT * INTO #SaleStatus  " & _
            "	        FROM   (  " & _
            "	                   SELECT VSaleStatus.*,  " & _
            "	                          TAuxMultiUnit.JMultiUnit  " & _
            "	                   FROM   VSaleStatus  " & _
            "	                          LEFT OUTER JOIN TAuxMultiUnit  " & _
            "	                               ON  TAuxMultiUnit.JGoodsID = VSaleStatus.JGoodsID  " & _
            "	               ) AS a  " & _
            "	         " & _
            "	        EXEC (  " & _
            "	                 'select ' + @sFields + ' from #SaleStatus ' + @sCon + @sOrderCon  " & _
            "	             )  " & _
            "	    END  " & _
            "	    ELSE  " & _
            "	    BEGIN  " & _
            "	        DECLARE @iVer INT  " & _
            "	        SELECT @iVer = jpara  " & _
            "	        FROM   tsystempara  " & _
            "	        WHERE  jid = 41018  " & _
            "	        DECLARE @sGoodsGroup  VARCHAR(" & iVarLen & ")  " & _
            "	        DECLARE @sAuxField    VARCHAR(" & iVarLen & ")  " & _
            "	        DECLARE @sAuxTable    VARCHAR(" & iVarLen & ")  " & _
            "	        SET @sGoodsGroup = ''  " & _
            "	        SET @sAuxField = ''  " & _
            "	        SET @sAuxTable = ''  " & _
            "	        DECLARE @sql              VARCHAR(" & iVarLen & ")  " & _
            "	        DECLARE @sCostPriceTable  VARCHAR(100)  " & _
            "	        SET @sCostPriceTable = 'tmp' + @sMachineCode + 'CostPrice'  " & _
            "	        EXEC CCostPriceForAvg @sMachineCode = @sMachineCode,  " & _
            "	             @sDeptID = @sDeptID,  " & _
            "	             @sGoodsID = @sGoodsID,  " & _
            "	             @sBeginYM = @sBeginYM,  " & _
            "	             @sEndYM = @sEndYM  " & _
            "	        IF @iGroupID = 6  " & _
            "	        BEGIN  " & _
            "	            SET @sAuxField =   " & _
            "	                'JAuxQty=isnull(JAuxQty,JSaleQty),  " & _
            "	JAuxSaleAmt=(case s.JSaleQty when 0 then 0 else s.JSaleAmt/s.JSaleQty end)* isnull(JAuxQty,JSaleQty) ,  " & _
            "	JAuxGridAmt=isnull(JAuxQty,JSaleQty)*s.JSalePrice,  " & _
            "	JAuxTaxAmt=(case s.JSaleQty when 0 then 0 else s.JSaleTax/s.JSaleQty end)*isnull(JAuxQty,JSaleQty),  " & _
            "	JAuxCostAmt=round(case s.JPurchSaleMethod when 5002 then s.JCostPrice   " & _
            "	else isnull(' + @sCostPriceTable + '.JCostPrice,0.0) end * isnull(JAuxQty,JSaleQty),2),  " & _
            "	JAuxGPAmt=(case s.JSaleQty when 0 then 0 else s.JSaleAmt/s.JSaleQty end)* isnull(JAuxQty,JSaleQty)-round(case s.JPurchSaleMethod when 5002   " & _
            "	then s.JCostPrice else isnull(' + @sCostPriceTable + '.JCostPrice,0.0)  " & _
            "	 end * isnull(JAuxQty,JSaleQty),2),  " & _
            "	JAuxAttID1=isnull(JAuxAttID1,0),JAuxAttID2=isnull(JAuxAttID2,0),JClassName1=isnull(JClassName1,''''),JClassName2=isnull(JClassName2,''''),  " & _
            "	JClassCode1=isnull(JClassCode1,''''),JClassCode2=isnull(JClassCode2,''''), ' " & _
            "	             " & _
            "	            SET @sAuxTable =   " & _
            "	                ' left outer join vstockiogridaux on vstockiogridaux.jbillid=s.jid  " & _
            "	and vstockiogridaux.jgoodsid=s.jgoodsid ' " & _
            "	        END  " & _
            "	         " & _
            "	        IF @iGroupID = 1  " & _
            "	           AND @iVer = 60  " & _
            "	        BEGIN  " & _
            "	            SET @sGoodsGroup = ' into TmpGoodsGroup' + @sMachineCode  " & _
            "	            EXEC (  " & _
            "	                     'if exists(select * from sysobjects where name =''TmpGoodsGroup' + @sMachineCode + ''')  " & _
            "	drop table TmpGoodsGroup' + @sMachineCode  " & _
            "	                 )  " & _
            "	        END  " & _
            "	         " & _
            "	        SET @sql = 'select ' + @sFields + @sGoodsGroup +   " & _
            "	            ' from  " & _
            "	( select s.JID,s.JBillDate,s.JBillCode,s.JGridID,JPurchSaleMethod,JByRefBillID,JInOutMethodID,JByRefGridID,  " & _
            "	s.JBillType, s.JRedkey,s.JDeptID,  " & _
            "	s.JStockID, s.JStockCode, s.JStockName,  " & _
            "	s.JDeptCode, s.JDeptName, s.JSecondDeptID,  " & _
            "	s.JSecondDeptCode,s.JSecondDeptName,  " & _
            "	s.JHandleID,s.JHandleCode,s.JHandleName,  " & _
            "	s.JAreaID, s.JAreaCode,s.JAreaName,  " & _
            "	s.JSupClientClassID,s.JSupClientID,  " & _
            "	s.JSupClientCode,s.JSupClientName,  " & _
            "	s.JSecondDeptType, s.JMemo,  " & _
            "	s.JClassID,s.JClassCode,s.JClassName,  " & _
            "	s.JGoodsID,s.JGoodsCode,s.JGoodsName,  " & _
            "	s.JColorID,s.JColorName,  " & _
            "	s.JModel, s.JUnit,s.JSeasonID,  " & _
            "	s.JBrandID,s.JBrandCode,s.JBrandName,s.JSex, s.JPlace, ' + @sAuxField + '  " & _
            "	s.JSaleQty,JSaleQuantityPercent=0.0,  " & _
            "	s.JSaleAmt,  " & _
            "	s.JSaleTax,  " & _
            "	JSaleAmountPercent=0.0,  " & _
            "	s.JGridAmt,  " & _
            "	s.JClrAmt,  " & _
            "	JCostPrice=case s.JPurchSaleMethod when 5002 then s.JCostPrice   " & _
            "	else isnull(' + @sCostPriceTable + '.JCostPrice,0.0) end,  " & _
            "	JCostAmt=round(case s.JPurchSaleMethod when 5002 then s.JCostPrice   " & _
            "	else isnull(' + @sCostPriceTable + '.JCostPrice,0.0) end * s.JSaleQty,2),  " & _
            "	JGPAmt=s.JSaleAmt-round(case s.JPurchSaleMethod when 5002   " & _
            "	then s.JCostPrice else isnull(' + @sCostPriceTable + '.JCostPrice,0.0)  " & _
            "	end * s.JSaleQty,2),  " & _
            "	JGPPercent=0.0,JSingleGPPercent=0.0,s.JSupplierID,s.JSupplyType,  " & _
            "	s.JSupplierCode,s.JSupplierName,s.JGridType,JMultiUnit  " & _
            "	from VSaleStatus s  " & _
            "	left outer join TAuxMultiUnit on TAuxMultiUnit.JGoodsID=s.JGoodsID   " & _
            "	left outer join ' + @sCostPriceTable + ' on year(s.JBillDate) =' + @sCostPriceTable + '.JYear and  " & _
            "	month(s.JBillDate) =' + @sCostPriceTable + '.JMonth and s.jdeptid =' + @sCostPriceTable + '.jdeptid and s.jgoodsid =' + @sCostPriceTable + '.jgoodsid  " & _
            "	' + @sAuxTable + ') as a ' + @sCon + @sOrderCon  " & _
            "	         " & _
            "	        EXEC (@sql)  " & _
            "	        IF @iGroupID = 1  " & _
            "	           AND @iVer = 60  " & _
            "	        BEGIN  " & _
            "	            SET @sFields = REPLACE(@sFields, 'JID', 'TmpGoodsGroup' + @sMachineCode + '.JID')  " & _
            "	            SET @sFields = REPLACE(  " & _
            "	                    @sFields,  " & _
            "	                    'JGoodsID',  " & _
            "	                    'TmpGoodsGroup' + @sMachineCode + '.JGoodsID'  " & _
            "	                )  " & _
            "	             " & _
            "	            SET @sFields = REPLACE(@sFields, 'JSaleTax as JTaxAmt', 'JTaxAmt')  " & _
            "	            SET @sFields = REPLACE(@sFields, '=''''', '')  " & _
            "	            DECLARE @sColorSizeField VARCHAR(" & iVarLen & ")  " & _
            "	            SET @sColorSizeField = ''  " & _
            "	            DECLARE @sCmd NVARCHAR(4000)  " & _
            "	            SET @sCmd = '  " & _
            "	set @sColorSizeSql=''''  " & _
            "	select @sColorSizeSql=@sColorSizeSql+'',JAtt_''+convert(varchar(10),JAuxAttID2)+''Qty=SUM(case isnull(JAuxAttID2,0) when ''+ convert(varchar(10),JAuxAttID2) +'' then JAuxQty else 0 end)'' " & _
            "	from vstockiogridaux  " & _
            "	where jbillid in (select jid from TmpGoodsGroup' + @sMachineCode + ' where JBillType in(1201,1199))  " & _
            "	group by jauxattid2,JAttOrderID  " & _
            "	order by JAttOrderID ' " & _
            "	             " & _
            "	            EXEC sp_executesql @sCmd, " & _
            "	                 N'@sColorSizeSql varchar(" & iVarLen & ") output', " & _
            "	                 @sColorSizeField OUTPUT " & _
            "	             " & _
            "	            EXEC (  " & _
            "	                     'select ' + @sFields + ',JAuxAttID1=isnull(JAuxAttID1,0),JClassName1=isnull(JClassName1,'''')' +   " & _
            "	                     @sColorSizeField  " & _
            "	                     + ' from TmpGoodsGroup' + @sMachineCode  " & _
            "	                     + ' left outer join vstockiogridaux on vstockiogridaux.jbillid=TmpGoodsGroup' + @sMachineCode +   " & _
            "	                     '.jid and vstockiogridaux.jgoodsid=TmpGoodsGroup' + @sMachineCode + '.jgoodsid and TmpGoodsGroup' + @sMachineCode + '.JBillType in(1201,1199)  " & _
            "                         group by ' + @sFields + ',JAuxAttID1,JClassName1'  " & _
            "	                 )  " & _
            "	        END  " & _
            "	    END  " & _
            "	ELSE  " & _
            "	BEGIN  " & _
            "	    SELECT * INTO #VSaleStatus  " & _
            "	    FROM   (  " & _
            "	               SELECT VSaleStatus.*,  " & _
            "	                      TAuxMultiUnit.JMultiUnit  " & _
            "	               FROM   VSaleStatus  " & _
            "	                      LEFT OUTER JOIN TAuxMultiUnit  " & _
            "	                           ON  TAuxMultiUnit.JGoodsID = VSaleStatus.JGoodsID  " & _
            "	           ) AS a  " & _
            "	     " & _
            "	    EXEC (  " & _
            "	             'select ' + @sFields + ' from #VSaleStatus ' + @sCon + @sOrderCon  " & _
            "	         )  " & _
            "	END  ")

        PRunTransCmd("ALTER VIEW VOrderInList AS " & _
            "SELECT TOrderBill.JID, " & _
            "       TOrderBill.JBillType, " & _
            "       TOrderBill.JBillDate, " & _
            "       TOrderBill.JBillCode, " & _
            "       TOrderBill.JDeptID, " & _
            "       JDeptCode = TDepartment.JClassCode, " & _
            "       JDeptName = TDepartment.JClassName, " & _
            "       TOrderBill.JStockID, " & _
            "       TOrderBill.JSupClientID, " & _
            "       TOrderBill.JInputrID, " & _
            "       TOrderBill.JChkrID, " & _
            "       TOrderBill.JHandleID, " & _
            "       TGoods.JClassID, " & _
            "       TOrderGrid.JGoodsID, " & _
            "       TGoods.JGoodsCode, " & _
            "       TGoods.JGoodsName, " & _
            "       TGoods.JColorID, " & _
            "       JColorName = isnull(TGoodsAuxAtt.JClassName,''), " & _
            "       JBillColorName=TOrderGrid.JColorName, " & _
            "       TGoods.JModel, " & _
            "       TGoods.JUnit, " & _
            "       TOrderGrid.JGridQty, " & _
            "       JGridPrice = TOrderGrid.JGridPrice, " & _
            "       JDiscRate = TOrderGrid.JDiscRate, " & _
            "       JGridAmt = TOrderGrid.JGridAmt, " & _
            "       TOrderGrid.JChkrQty, " & _
            "       JChkrAmt = TOrderGrid.JChkrQty * TOrderGrid.JGridPrice * TOrderGrid.JDiscRate, " & _
            "       TOrderBill.JMemo, " & _
            "       TOrderBill.JUseID, " & _
            "       JBillStatus = CASE " & _
            "                          WHEN TOrderBill.JChkrID > 0 THEN '已审批' " & _
            "                         ELSE CASE " & _
            "                                    WHEN TOrderBill.JUseID >= 0 THEN '未审批' " & _
            "                                   ELSE '已作废' " & _
            "                              END " & _
            "                    END " & _
            "FROM   TOrderBill " & _
            "       LEFT OUTER JOIN TOrderGrid " & _
            "            ON  TOrderGrid.JBillID = TOrderBill.JID " & _
            "       LEFT OUTER JOIN TGoods " & _
            "            ON  TGoods.JID = TOrderGrid.JGoodsID " & _
            "       LEFT OUTER JOIN TSupClient " & _
            "            ON  TSupClient.JID = TOrderBill.JSupClientID " & _
            "       LEFT OUTER JOIN (SELECT * FROM TGoodsAuxAtt WHERE JFunctionID = 30020) TGoodsAuxAtt " & _
            "            ON  TGoodsAuxAtt.JID = TGoods.JColorID " & _
            "       INNER JOIN TDepartment " & _
            "            ON  TOrderBill.JDeptID = TDepartment.JID " & _
            "WHERE  TOrderBill.JBillType IN (1303) " & _
            "       AND TOrderBill.JUseID >= 0  ")

        PRunTransCmd("ALTER PROC CStockDistributFor4578 " & _
            "    @sMachineCode VARCHAR(100) = '1', " & _
            "    @sDeptID VARCHAR(200) = '', " & _
            "    @sStockID VARCHAR(200) = '', " & _
            "    @sGoodsID VARCHAR(500) = '', " & _
            "    @sFields VARCHAR(1000) = '', " & _
            "    @sGroupByFields VARCHAR(1000) = '', " & _
            "    @SeleCondition VARCHAR(1000) = '', " & _
            "    @bSelect INT = 0, " & _
            "    @sGoodsPrice VARCHAR(200) = '', " & _
            "    @iNeedCostPrice INT = 1 " & _
            "AS " & _
            "SET NOCOUNT ON " & _
            "DECLARE @sSQL         VARCHAR(3000) " & _
            "DECLARE @sBuildTable  VARCHAR(200) " & _
            "DECLARE @sFromTable   VARCHAR(200) " & _
            "SET @sBuildTable = 'tmp' + @sMachineCode + 'DistributFor4578' " & _
            "SET @sFromTable = 'tmp' + @sMachineCode + 'CoreGoodsStock' " & _
            "SET @sSQL = 'if exists(select * from sysobjects where name =''' + @sBuildTable + ''')                   " & _
            "drop table ' + @sBuildTable " & _
            "EXEC (@sSQL) " & _
            "EXEC CCoreGoodsStockCost @sMachineCode, " & _
            "     @sDeptID, " & _
            "     @sStockID, " & _
            "     @sGoodsID, " & _
            "     @sFromTable, " & _
            "     @iNeedCostPrice " & _
            "DECLARE @sPriceAmt VARCHAR(500) " & _
            "SET @sPriceAmt = '' " & _
            "IF @iNeedCostPrice = 1 " & _
            "BEGIN " & _
            "    SET @sPriceAmt = 'JStockPrice=case sum(' + @sFromTable + '.jstockqty) when 0 then 0 " & _
            "else round(sum(' + @sFromTable +  " & _
            "         '.jcostamt)/sum(' + @sFromTable + '.jstockqty),6) end, JStockAmt=sum(' + @sFromTable +  " & _
            "         '.jcostamt),' " & _
            "END " & _
            "SET @sSQL = 'select ' + @sFromTable + '.JDeptID,' + @sFromTable + '.JStockID,JStockName=TStock.JClassName,g.JClassID, ' +  " & _
            "     @sFromTable + '.JGoodsID,g.JGoodsCode,g.JBarCode,g.JGoodsName,JColorName = ISNULL(TGoodsAuxAtt.JClassName,''''),g.JModel, " & _
            "g.JUnit,JSupplierID=g.JSupClientID,g.JSupplyType,g.JSeasonID, " & _
            "g.JBrandID,g.JSex,g.JPlace,g.JAuxClassID1,g.JAuxClassID2,g.JUseAuxID, " & _
            "g.JNoUse, JStockQty=sum(' + @sFromTable + '.jstockqty), ' + @sPriceAmt + " & _
            "    'g.JPointSalePrice,JPointSaleAmt=round(sum(' + @sFromTable + '.JStockQty*g.JPointSalePrice),2) ' + @sGoodsPrice + " & _
            "    ' into ' + @sBuildTable +     ' from ' +  @sFromTable +    ' left outer join TGoods g on g.JID=' + @sFromTable +  '.JGoodsID  " & _
            "              left outer join (select * from TGoodsAuxAtt where JFunctionID = 30020) TGoodsAuxAtt on g.JColorID = TGoodsAuxAtt.JID         " & _
            "        left outer join TStock on TStock.JID=' + @sFromTable + '.JStockID " & _
            "    where ' + @sFromTable + '.JStockID <> 0 and g.JMainProductsMark not between 10 and 19  " & _
            "     group by ' + @sFromTable + '.JDeptID,' + @sFromTable + '.JStockID,TStock.JClassName, ' +  " & _
            "     @sFromTable + '.JGoodsID,g.JGoodsCode,g.JBarCode,g.JGoodsName,TGoodsAuxAtt.JClassName, g.JModel,g.JUnit,g.JSupClientID," & _
            "g.JSupplyType,g.JSeasonID, " & _
            "g.JBrandID,g.JSex,g.JPlace,g.JAuxClassID1,g.JAuxClassID2,g.JUseAuxID, " & _
            "g.JNoUse,g.JClassID,g.JPointSalePrice' + @sGoodsPrice " & _
            "EXEC (@sSQL) " & _
            "IF @bSelect = 1 " & _
            "    EXEC ( " & _
            "             'select ' + @sFields + ' from ' + @sBuildTable + @SeleCondition + @sGroupByFields " & _
            "         ) ")
        sSql = "ALTER PROCEDURE CStockDistribut2(" & _
                " @sMachineCode VARCHAR(100) = '1'," & _
                " @iGroupID INT = 2," & _
                " @sCon VARCHAR(4000) = ''," & _
                " @sCon2 VARCHAR(4000) = ''," & _
                " @sDeptID VARCHAR(4000) = ''," & _
                " @sStockID VARCHAR(4000) = ''," & _
                " @sGoodsID VARCHAR(4000) = ''," & _
                " @sPrice VARCHAR(200) = ''," & _
                " @iNeedCost INT = 1" & _
                ") AS" & vbCrLf & _
                "	DECLARE @sTmpTable1 VARCHAR(100)" & vbCrLf & _
                "	DECLARE @sTmpTable2 VARCHAR(100)" & vbCrLf & _
                "	DECLARE @sTmpTable3 VARCHAR(100)" & vbCrLf & _
                "	DECLARE @sTmpTable4 VARCHAR(100)" & vbCrLf & _
                "	DECLARE @AddSql VARCHAR(" & iVarLen & ")" & vbCrLf & _
                "	DECLARE @sGroupFields VARCHAR(30)" & vbCrLf & _
                "	DECLARE @sSumPriceAmt VARCHAR(600)" & vbCrLf & _
                "	DECLARE @iSetValued INT" & vbCrLf & _
                "	DECLARE @sGroupAmt VARCHAR(600)" & vbCrLf & _
                "	SET @sTmpTable1 = 'Tmp1' + @sMachineCode" & vbCrLf & _
                "	SET @sTmpTable2 = 'Tmp2' + @sMachineCode" & vbCrLf & _
                "	SET @sTmpTable3 = 'Tmp3' + @sMachineCode" & vbCrLf & _
                "	SET @sTmpTable4 = 'tmp' + @sMachineCode + 'DistributFor4578'" & vbCrLf & _
                "	SET @AddSql = ''" & vbCrLf & _
                "	SET @sSumPriceAmt = ''" & vbCrLf & _
                "	SET @iSetValued = 0" & vbCrLf & _
                "	SET @sGroupAmt = ''" & vbCrLf & _
                "	SET NOCOUNT ON" & vbCrLf & _
                "	IF LEN(@sPrice) > 0" & vbCrLf & _
                "	BEGIN" & vbCrLf & _
                "	    SET @sPrice = ',' + @sPrice" & vbCrLf & _
                "	END" & vbCrLf & _
                "	IF EXISTS(" & vbCrLf & _
                "	       SELECT *" & vbCrLf & _
                "	       FROM   sysobjects" & vbCrLf & _
                "	       WHERE  NAME = @sTmpTable3" & vbCrLf & _
                "	   )" & vbCrLf & _
                "	    EXEC ('Drop Table ' + @sTmpTable3)" & vbCrLf & _
                "	EXEC CStockDistributFor4578 @sMachineCode,       " & vbCrLf & _
                "  	    @sDeptID,       " & vbCrLf & _
                "	    @sStockID,        " & vbCrLf & _
                "	    @sGoodsID,       " & vbCrLf & _
                "      @sGoodsPrice = @sPrice, " & vbCrLf & _
                "      @iNeedCostPrice = @iNeedCost" & vbCrLf & _
                "	EXEC (        " & vbCrLf & _
                "     	    'select * into ' + @sTmpTable3 +        " & vbCrLf & _
                "	        ' from " & vbCrLf & _
                " 	(select TmpVStockDistribut.*,TAuxMultiUnit.JMultiUnit" & vbCrLf & _
                " 	from ' + @sTmpTable4 +   " & vbCrLf & _
                "       ' as TmpVStockDistribut" & vbCrLf & _
                " 	left outer join TAuxMultiUnit on TAuxMultiUnit.JGoodsID=TmpVStockDistribut.JGoodsID" & vbCrLf & _
                " 	) as a '" & vbCrLf & _
                "	    )" & vbCrLf & _
                "	IF EXISTS(" & vbCrLf & _
                "	       SELECT *" & vbCrLf & _
                "	       FROM   sysobjects" & vbCrLf & _
                "	       WHERE  NAME = @sTmpTable1" & vbCrLf & _
                "	   )" & vbCrLf & _
                "	    EXEC ('Drop Table ' + @sTmpTable1)" & vbCrLf & _
                "	EXEC (" & vbCrLf & _
                "	    'select * into ' + @sTmpTable1 + ' from ' + @sTmpTable3 + @sCon" & vbCrLf & _
                "	    )" & vbCrLf & _
                "	IF @iGroupID = 1" & vbCrLf & _
                "	BEGIN" & vbCrLf & _
                "	    SET @sTmpTable2 = 'TDepartment'" & vbCrLf & _
                "	    SET @sGroupFields = 'JDeptID ='" & vbCrLf & _
                "	END" & vbCrLf & _
                "	ELSE" & vbCrLf & _
                "	IF @iGroupID = 2" & vbCrLf & _
                "	OR @iGroupID = 3" & vbCrLf & _
                "	BEGIN" & vbCrLf & _
                "	    SET @sTmpTable2 = 'TStock'" & vbCrLf & _
                "	    SET @sGroupFields = 'JStockID ='" & vbCrLf & _
                "	END" & vbCrLf & _
                "	DECLARE @JID VARCHAR(100)" & vbCrLf & _
                "	EXEC (" & vbCrLf & _
                "	    'Declare TStock_Cursor Cursor for " & vbCrLf & _
                " 	select JID from ' + @sTmpTable2 + @sCon2" & vbCrLf & _
                "	    )" & vbCrLf & _
                "	OPEN TStock_Cursor" & vbCrLf & _
                "	FETCH NEXT FROM TStock_Cursor INTO @JID" & vbCrLf & _
                "	WHILE @@Fetch_STATUS = 0" & vbCrLf & _
                "	BEGIN" & vbCrLf & _
                "	    DECLARE @sAmt VARCHAR(" & iVarLen & ")" & vbCrLf & _
                "	    SET @sAmt = ''" & vbCrLf & _
                "	    IF @iNeedCost = 1" & vbCrLf & _
                "	        SET @sAmt = ',JStockAmt' + @JID + '=sum(case when ' + @sGroupFields + @JID + ' then JStockAmt else 0 end)'" & vbCrLf & _
                "	    SET @AddSql = @AddSql + ',JStockQty' + @JID + '=sum(case when ' + @sGroupFields + @JID +" & vbCrLf & _
                "	        ' then JStockQty else 0 end) " & vbCrLf & _
                " 	,JAuxStockText' + @JID + '=''''' + @sAmt" & vbCrLf & _
                "	    IF LEN(@sPrice) > 0" & vbCrLf & _
                "	    BEGIN" & vbCrLf & _
                "	        DECLARE @sTmpPrice VARCHAR(" & iVarLen & ")" & vbCrLf & _
                "	        SET @sTmpPrice = SUBSTRING(@sPrice, 2, LEN(@sPrice))" & vbCrLf & _
                "	        DECLARE @iCharIndex INT" & vbCrLf & _
                "	        SET @iCharIndex = 0" & vbCrLf & _
                "	        SELECT @iCharIndex = PATINDEX('%,%', @sTmpPrice)" & vbCrLf & _
                "	        IF @iCharIndex = 0" & vbCrLf & _
                "	        BEGIN" & vbCrLf & _
                "	            SET @AddSql = @AddSql + ',JStock' + SUBSTRING(@sTmpPrice, 2, LEN(@sTmpPrice)) + 'Amt' + @JID +" & vbCrLf & _
                "	                '=sum(case when ' + @sGroupFields + @JID + ' then JStockQty else 0 end)*' + @sTmpPrice" & vbCrLf & _
                "	            IF @iSetValued = 0" & vbCrLf & _
                "	            BEGIN" & vbCrLf & _
                "	                SET @sSumPriceAmt = @sSumPriceAmt + ',' + @sTmpPrice + ',JStock' + SUBSTRING(@sTmpPrice, 2, LEN(@sTmpPrice))" & vbCrLf & _
                "	                    + 'Amt =sum(JStockQty)*' + @sTmpPrice" & vbCrLf & _
                "	                SET @sGroupAmt = @sGroupAmt + ',JStock' + SUBSTRING(@sTmpPrice, 2, LEN(@sTmpPrice)) +" & vbCrLf & _
                "	                    'Amt =sum(JStockQty)*' + @sTmpPrice" & vbCrLf & _
                "	            END" & vbCrLf & _
                "	        END" & vbCrLf & _
                "	        WHILE (@iCharIndex > 0)" & vbCrLf & _
                "	        BEGIN" & vbCrLf & _
                "	            DECLARE @sFiled VARCHAR(" & iVarLen & ")" & vbCrLf & _
                "	            SET @sFiled = ''" & vbCrLf & _
                "	            SELECT @iCharIndex = PATINDEX('%,%', @sTmpPrice)" & vbCrLf & _
                "	            IF @iCharIndex = 0" & vbCrLf & _
                "	            BEGIN" & vbCrLf & _
                "	                SET @AddSql = @AddSql + ',JStock' + SUBSTRING(@sTmpPrice, 2, LEN(@sTmpPrice)) + 'Amt' + @JID +" & vbCrLf & _
                "	                    '=sum(case when ' + @sGroupFields + @JID + ' then JStockQty else 0 end)*' + @sTmpPrice" & vbCrLf & _
                "	                IF @iSetValued = 0" & vbCrLf & _
                "	                BEGIN" & vbCrLf & _
                "	                    SET @sSumPriceAmt = @sSumPriceAmt + ',' + @sTmpPrice + ',JStock' + SUBSTRING(@sTmpPrice, 2, LEN(@sTmpPrice))" & vbCrLf & _
                "	                        + 'Amt =sum(JStockQty)*' + @sTmpPrice" & vbCrLf & _
                "	                    SET @sGroupAmt = @sGroupAmt + ',JStock' + SUBSTRING(@sTmpPrice, 2, LEN(@sTmpPrice)) +" & vbCrLf & _
                "	                        'Amt =sum(JStockQty)*' + @sTmpPrice" & vbCrLf & _
                "	                END" & vbCrLf & _
                "	            END" & vbCrLf & _
                "	            ELSE" & vbCrLf & _
                "	            BEGIN" & vbCrLf & _
                "	                SELECT @sFiled = SUBSTRING(@sTmpPrice, 1, @iCharIndex -1)" & vbCrLf & _
                "	                SELECT @sTmpPrice = SUBSTRING(@sTmpPrice, @iCharIndex + 1, LEN(@sTmpPrice))" & vbCrLf & _
                "	                SET @AddSql = @AddSql + ',JStock' + SUBSTRING(@sFiled, 2, LEN(@sFiled)) + 'Amt' + @JID +" & vbCrLf & _
                "	                    '=sum(case when ' + @sGroupFields + @JID + ' then JStockQty else 0 end)*' + @sFiled" & vbCrLf & _
                "	                IF @iSetValued = 0" & vbCrLf & _
                "	                BEGIN" & vbCrLf & _
                "	                    SET @sSumPriceAmt = @sSumPriceAmt + ',' + @sFiled + ',JStock' + SUBSTRING(@sFiled, 2, LEN(@sFiled))" & vbCrLf & _
                "	                        + 'Amt =sum(JStockQty)*' + @sFiled" & vbCrLf & _
                "	                    SET @sGroupAmt = @sGroupAmt + ',JStock' + SUBSTRING(@sFiled, 2, LEN(@sFiled)) +" & vbCrLf & _
                "	                        'Amt =sum(JStockQty)*' + @sFiled" & vbCrLf & _
                "	                END" & vbCrLf & _
                "	            END" & vbCrLf & _
                "	        END" & vbCrLf & _
                "	        SET @iSetValued = 1" & vbCrLf & _
                "	    END" & vbCrLf & _
                "	    FETCH NEXT FROM TStock_Cursor INTO @JID" & vbCrLf & _
                "	END" & vbCrLf & _
                "	CLOSE TStock_Cursor" & vbCrLf & _
                "	DEALLOCATE TStock_Cursor" & vbCrLf & _
                "	DECLARE @sAmtFile VARCHAR(" & iVarLen & ")" & vbCrLf & _
                "	SET @sAmtFile = ''" & vbCrLf & _
                "	IF @iNeedCost = 1" & vbCrLf & _
                "	    SET @sAmtFile = " & vbCrLf & _
                "	    'JPrice=case sum(JStockQty) when 0 then 0 else sum(JStockAmt)/sum(JStockQty) end,JAmt=sum(JStockAmt), '" & vbCrLf & _
                "	DECLARE @iVer VARCHAR(20)" & vbCrLf & _
                "	SELECT @iVer = jpara" & vbCrLf & _
                "	FROM   tsystempara" & vbCrLf & _
                "	WHERE  jid = 41018" & vbCrLf & _
                "	IF @iVer = '40'" & vbCrLf & _
                "	BEGIN" & vbCrLf & _
                "    	IF @iGroupID = 1" & vbCrLf & _
                "    	OR @iGroupID = 2" & vbCrLf & _
                "    	EXEC (" & vbCrLf & _
                "    	    'select JGoodsID,JGoodsCode,JBarCode,JGoodsName,JColorName = ISNULL(JColorName, ''''),JModel,JUnit,JMultiUnit, " & vbCrLf & _
                "     	JAuxClassID1,JAuxClassID2,JUseAuxID,JQty=sum(JStockQty),JAuxStockText='''', ' + @sAmtFile +" & vbCrLf & _
                "    	    'JPointSalePrice=case sum(JStockQty) when 0 then 0 " & vbCrLf & _
                "    else sum(JPointSaleAmt)/sum(JStockQty) end, " & vbCrLf & _
                "     	JPointSaleAmt=sum(JPointSaleAmt)' + @sSumPriceAmt + @AddSql + ' " & vbCrLf & _
                "     	from ' + @sTmpTable1 +     ' group by JGoodsCode,JBarCode,JGoodsID,JGoodsName,JColorName, " & vbCrLf & _
                "     	JModel,JUnit,JMultiUnit,JAuxClassID1,JAuxClassID2,JUseAuxID ' + @sPrice + ' " & vbCrLf & _
                "     	 drop table ' + @sTmpTable1 + '  " & _
                " 	    drop table ' + @sTmpTable3" & vbCrLf & _
                "    	    )" & vbCrLf & _
                "    	ELSE" & vbCrLf & _
                "    	    EXEC (" & vbCrLf & _
                "    	    'select JClassID=isnull(TBasicSort.JID,-1000),JClassCode=isnull(JClassCode,''无分类''),JClassName=isnull(JClassName,''无分类''), " & vbCrLf & _
                "    	    TGoods.JGoodsCode, JColorName = ISNULL(JColorName, ''''),JQty=sum(JStockQty), JPointSaleAmt=sum(JPointSaleAmt)' + @sGroupAmt + ' " & vbCrLf & _
                "     	from ' + @sTmpTable1 +     ' left outer join (select JID,JGoodsCode,JClassID from TGoods) TGoods on TGoods.JID= " & vbCrLf & _
                "    	    ' + @sTmpTable1 + '.JGoodsID left outer join TBasicSort on TBasicSort.JID=TGoods.JClassID group by " & vbCrLf & _
                "     	JClassCode,JClassName,TBasicSort.JID,JGoodsID,TGoods.JGoodsCode,JColorName' + @sPrice + ' " & vbCrLf & _
                "     	 drop table ' + @sTmpTable1 + '  " & _
                " 	    drop table ' + @sTmpTable3" & vbCrLf & _
                "    	    )" & vbCrLf & _
                "	END" & vbCrLf & _
                "	ELSE" & vbCrLf & _
                "    BEGIN" & vbCrLf & _
                "    	IF @iGroupID = 1" & vbCrLf & _
                "    	OR @iGroupID = 2" & vbCrLf & _
                "    	EXEC (" & vbCrLf & _
                "    	    'select JGoodsID,JGoodsCode,JBarCode,JGoodsName,JModel,JUnit,JMultiUnit, " & vbCrLf & _
                "     	JAuxClassID1,JAuxClassID2,JUseAuxID,JQty=sum(JStockQty),JAuxStockText='''', ' + @sAmtFile +" & vbCrLf & _
                "    	    	'JPointSalePrice=case sum(JStockQty) when 0 then 0 " & vbCrLf & _
                "    else sum(JPointSaleAmt)/sum(JStockQty) end, " & vbCrLf & _
                "     	JPointSaleAmt=sum(JPointSaleAmt)' + @sSumPriceAmt + @AddSql + '	from ' + @sTmpTable1 +   " & _
                "   ' group by JGoodsCode,JBarCode,JGoodsID,JGoodsName, " & vbCrLf & _
                "     	JModel,JUnit,JMultiUnit,JAuxClassID1,JAuxClassID2,JUseAuxID ' + @sPrice + ' " & vbCrLf & _
                "     	 drop table ' + @sTmpTable1 + '  " & _
                " 	    drop table ' + @sTmpTable3" & vbCrLf & _
                "    	    )" & vbCrLf & _
                "    	ELSE" & vbCrLf & _
                "    	    EXEC (" & vbCrLf & _
                "    	    'select JClassID=isnull(TBasicSort.JID,-1000),JClassCode=isnull(JClassCode,''无分类''),JClassName=isnull(JClassName,''无分类''),TGoods.JGoodsCode, " & vbCrLf & _
                "     	JQty=sum(JStockQty), JPointSaleAmt=sum(JPointSaleAmt)' + @sGroupAmt + ' " & vbCrLf & _
                "     	from ' + @sTmpTable1 +     ' left outer join (select JID,JGoodsCode,JClassID from TGoods) TGoods on TGoods.JID= " & vbCrLf & _
                "    	    ' + @sTmpTable1 + '.JGoodsID left outer join TBasicSort on TBasicSort.JID=TGoods.JClassID group by " & vbCrLf & _
                "     	JClassCode,JClassName,TBasicSort.JID,JGoodsID,TGoods.JGoodsCode' + @sPrice + ' " & vbCrLf & _
                "     	 drop table ' + @sTmpTable1 + '  " & _
                " 	    drop table ' + @sTmpTable3" & vbCrLf & _
                "    	    )" & vbCrLf & _
                "	END" & vbCrLf

        PRunTransCmd(sSql)

        PRunTransCmd("ALTER VIEW VStockAccGather AS " & _
            "SELECT TStockAccGather.JYear, " & _
            "       TStockAccGather.JMonth, " & _
            "       TStockAccGather.JDeptID, " & _
            "       JDeptCode = TDepartment.JClassCode, " & _
            "       JDeptName = TDepartment.JClassName, " & _
            "       TStockAccGather.JStockID, " & _
            "       JStockName = TStock.JClassname, " & _
            "       TGoods.JClassID, " & _
            "       TStockAccGather.JGoodsID, " & _
            "       TGoods.JGoodsCode, " & _
            "       TGoods.JGoodsName, " & _
            "       JColorName = ISNULL(TGoodsAuxAtt.JClassName,''), " & _
            "       TGoods.JModel, " & _
            "       TGoods.JUnit, " & _
            "       TGoods.JNoUse, " & _
            "       TStockAccGather.JOpenQty, " & _
            "       JOpenAmt = TStockAccGather.JOpenAmt, " & _
            "       JCurrentInQty = TStockAccGather.JCurrentInQty, " & _
            "       JCurrentInAmt = TStockAccGather.JCurrentInAmt, " & _
            "       JCurrentOutQty = TStockAccGather.JCurrentOutQty, " & _
            "       JCurrentOutAmt = TStockAccGather.JCurrentOutAmt, " & _
            "       JStockQty = TStockAccGather.JStockQty, " & _
            "       TStockAccGather.JStockPrice, " & _
            "       JStockAmt = TStockAccGather.JStockAmt " & _
            "FROM   ( " & _
            "           SELECT JYear, " & _
            "                  JMonth, " & _
            "                  JDeptID, " & _
            "                  JStockID, " & _
            "                  JGoodsID, " & _
            "                  JOpenQty, " & _
            "                  JOpenAmt, " & _
            "                  JCurrentInQty, " & _
            "                  JCurrentInAmt, " & _
            "                  JCurrentOutQty, " & _
            "                  JCurrentOutAmt, " & _
            "                  JStockQty, " & _
            "                  JStockPrice, " & _
            "                  JStockAmt " & _
            "           FROM   TStockAccHist " & _
            "           UNION ALL " & _
            "           SELECT * " & _
            "           FROM   VCurStockAcc " & _
            "       ) AS TStockAccGather " & _
            "       LEFT OUTER JOIN TGoods " & _
            "            ON  TGoods.JID = TStockAccGather.JGoodsID " & _
            "       LEFT OUTER JOIN (select * from TGoodsAuxAtt where JFunctionID = 30020) TGoodsAuxAtt " & _
            "            ON  TGoodsAuxAtt.JID = TGoods.JColorID " & _
            "       INNER JOIN TDepartment " & _
            "            ON  TStockAccGather.JDeptID = TDepartment.JID " & _
            "       INNER JOIN TStock " & _
            "            ON  TStockAccGather.JStockID = TStock.JID ")

        PRunTransCmd("ALTER VIEW VGoodsIOSList " & _
            " " & _
            "AS  " & _
            "SELECT TGoodsIOSList.JID, " & _
            "       TGoodsIOSList.JBillDate, " & _
            "       TGoodsIOSList.JBillCode, " & _
            "       TGoodsIOSList.JBillType, " & _
            "       TStock.JDeptID, " & _
            "       TGoodsIOSList.JStockID, " & _
            "       TGoods.JClassID, " & _
            "       TGoodsIOSList.JGoodsID, " & _
            "       TGoods.JGoodsCode, " & _
            "       TGoods.JGoodsName, " & _
            "       JColorName = ISNULL(TGoodsAuxAtt.JClassName, ''), " & _
            "       TGoods.JModel, " & _
            "       TGoods.JUnit, " & _
            "       TGoodsIOSList.JCurrentInQty, " & _
            "       TGoodsIOSList.JCurrentInPrice, " & _
            "       TGoodsIOSList.JCurrentInAmt, " & _
            "       TGoodsIOSList.JCurrentOutQty, " & _
            "       TGoodsIOSList.JCurrentOutPrice, " & _
            "       TGoodsIOSList.JCurrentOutAmt, " & _
            "       TGoodsIOSList.JUseID, " & _
            "       TGoodsIOSList.JChkrID, " & _
            "       TGoodsIOSList.JSupClientID, " & _
            "       JMemo = TGoodsIOSList.JMemo, " & _
            "       TGoodsIOSList.JOperType, " & _
            "       TGoods.JNoUse, " & _
            "       JSummary = '[' + CASE TGoodsIOSList.JBillType " & _
            "                             WHEN 1207 THEN '零售单据' " & _
            "                             WHEN 1107 THEN '转仓单' " & _
            "                             WHEN 1116 THEN '变价调拨单' " & _
            "                             WHEN 1111 THEN '拆卸单' " & _
            "                             WHEN 1211 THEN '组装单' " & _
            "                             ELSE TBillInfo.JName " & _
            "                        END + ']' " & _
            "       + CASE " & _
            "              WHEN TGoodsIOSList.JBillType IN (1101, 1102, 1299, 1108, 1201, 1202, 1199, 1208) THEN CASE " & _
            "                                                                                                        WHEN TGoodsIOSList.JSupClientID = 0 " & _
            "                                                                                                       THEN  '' " & _
            "                                                                                                         " & _
            "                                                                                                        ELSE '[' +  " & _
            "                                                                                                             TSupClient.JSupClientName " & _
            "                                                                                                        +']'  " & _
            "                                                                                                    END " & _
            "             WHEN TGoodsIOSList.JBillType IN (1106, 1206) THEN CASE " & _
            "                                                               WHEN TGoodsIOSList.JSupClientID = 0 THEN '' " & _
            "                                                               ELSE '[' + TDepartment.JClassName + ']' " & _
            "                                                          END " & _
            "             WHEN TGoodsIOSList.JBillType = 1103 THEN CASE " & _
            "                                                          WHEN TGoodsIOSList.JSecondDeptID = 0 THEN '' " & _
            "                                                          ELSE '[从' " & _
            "                                                               + TSecondDept.JClassName + '调入]' " & _
            "                                                     END " & _
            "             WHEN TGoodsIOSList.JBillType = 1203 THEN CASE " & _
            "                                                          WHEN TGoodsIOSList.JSecondDeptID = 0 THEN '' " & _
            "                                                          ELSE '[调出到' + TSecondDept.JClassName + ']' " & _
            "                                                     END " & _
            "             WHEN TGoodsIOSList.JBillType IN (1107, 1116) THEN '[从' + TSecondStock.JClassName + '转入' " & _
            "                  + TStock.JClassName + ']' " & _
            "             WHEN TGoodsIOSList.JBillType = 1205 THEN '[从' + TStock.JClassName + '转入' + TSecondStock.JClassName + " & _
            "                  ']' " & _
            "             ELSE ''   " & _
            "        END + CASE " & _
            "                   WHEN TGoodsIOSList.JHandleID = 0 THEN '' " & _
            "                   ELSE '[' + TEmployee.JEmpName + ']' " & _
            "              END " & _
            "       + TGoodsIOSList.JMemo " & _
            "FROM   ( " & _
            "           SELECT TStockIOBill.JID, " & _
            "                  TStockIOBill.JBillDate, " & _
            "                  TStockIOBill.JBillCode, " & _
            "                  TStockIOBill.JBillType, " & _
            "                  TStockIOBill.JDeptID, " & _
            "                  JStockID = CASE " & _
            "                                   WHEN JBillType = 1401 THEN JGridStockID " & _
            "                                  ELSE TStockIOBill.JStockID " & _
            "                             END, " & _
            "                  TStockIOBill.JSecondDeptID, " & _
            "                  JSecondStockID = TStockIOBill.JMoveInStockID, " & _
            "                  TStockIOGrid.JGoodsID, " & _
            "                  JCurrentInQty = CASE " & _
            "                                        WHEN TStockIOBill.JBillType IN (1102, 1104, 1108, 1101, 1299, 1106) THEN  " & _
            "                                             TStockIOGrid.JGridQty " & _
            "                                       ELSE 0.0 " & _
            "                                  END, " & _
            "                  JCurrentInPrice = CASE " & _
            "                                          WHEN TStockIOBill.JBillType IN (1102, 1104, 1108, 1101, 1299, 1106) THEN  " & _
            "                                               TStockIOGrid.JGridPrice / (1 + TStockIOGrid.JTaxRate) * TStockIOGrid.JDiscRate  " & _
            "                                               + " & _
            "                                               CASE TStockIOGrid.JGridQty " & _
            "                                                    WHEN 0 THEN 0.0 " & _
            "                                                    ELSE TStockIOGrid.JSharedFeeAmt / TStockIOGrid.JGridQty " & _
            "                                               END " & _
            "                                         ELSE 0.0 " & _
            "                                    END, " & _
            "                  JCurrentInAmt = CASE " & _
            "                                        WHEN TStockIOBill.JBillType IN (1102, 1104, 1108, 1101, 1299, 1106, 1401) THEN  " & _
            "                                             ROUND(TStockIOGrid.JGridAmt / (1 + TStockIOGrid.JTaxRate), 2) + " & _
            "                                             TStockIOGrid.JSharedFeeAmt  " & _
            "                                       ELSE 0.0 " & _
            "                                  END, " & _
            "                  JCurrentOutQty = CASE " & _
            "                                         WHEN TStockIOBill.JBillType IN (1202, 1203, 1204, 1205, 1208, 1199, 1201, 1206, 1216) THEN  " & _
            "                                              TStockIOGrid.JGridQty " & _
            "                                        ELSE 0.0 " & _
            "                                   END, " & _
            "                  JCurrentOutPrice = CASE " & _
            "                                           WHEN TStockIOBill.JBillType IN (1202, 1203, 1204, 1205, 1208, 1199, 1201, 1206, 1216) THEN  " & _
            "                                                TStockIOGrid.JGridPrice / (1 + TStockIOGrid.JTaxRate) * TStockIOGrid.JDiscRate " & _
            "                                          ELSE 0.0 " & _
            "                                     END, " & _
            "                  JCurrentOutAmt = CASE " & _
            "                                         WHEN TStockIOBill.JBillType IN (1202, 1203, 1204, 1205, 1208, 1199, 1201, 1206, 1216) THEN  " & _
            "                                              ROUND(TStockIOGrid.JGridAmt / (1 + TStockIOGrid.JTaxRate), 2) " & _
            "                                        ELSE 0.0 " & _
            "                                   END, " & _
            "                  JUseID = TStockIOBill.JUseID, " & _
            "                  TStockIOBill.JChkrID, " & _
            "                  JSupClientID = CASE " & _
            "                                       WHEN TStockIOBill.JBillType IN (1106, 1206) THEN TStockIOBill.JSecondDeptID " & _
            "                                      ELSE TStockIOBill.JSupClientID " & _
            "                                 END, " & _
            "                  TStockIOBill.JHandleID, " & _
            "                  TStockIOBill.JMemo, " & _
            "                  TStockIOBill.JOperType " & _
            "           FROM   TStockIOBill " & _
            "                  LEFT OUTER JOIN ( " & _
            "                           SELECT JID, " & _
            "                                  JGridStockID, " & _
            "                                  JBillID, " & _
            "                                  JGoodsID, " & _
            "                                  JGridQty = CASE " & _
            "                                                   WHEN JMultiUnitID > 0 THEN JGridQty * JTransRate " & _
            "                                                  ELSE JGridQty " & _
            "                                             END, " & _
            "                                  JGridAmt, " & _
            "                                  JGridPrice = CASE " & _
            "                                                     WHEN JMultiUnitID > 0 " & _
            "        AND JTransRate > 0 THEN JGridPrice / JTransRate ELSE JGridPrice END,  " & _
            "        JOldPrice,  " & _
            "        JCostPrice,  " & _
            "        JTaxRate,  " & _
            "        JDiscRate,  " & _
            "        JUseID,  " & _
            "        JUseBillType,  " & _
            "        JMemo,  " & _
            "        JClrPrice,  " & _
            "        JOrderID,  " & _
            "        JBatchCode,  " & _
            "        JProductiveDaten,  " & _
            "        JExpirationDaten,  " & _
            "        JSharedFeeAmt,  " & _
            "        JStockOutQty,  " & _
            "        JIsPresent,  " & _
            "        JSetID,  " & _
            "        JExchangeRate,  " & _
            "        JFCurrencyPrice,  " & _
            "        JFCurrencyAmt,  " & _
            "        JPointSalePrice,  " & _
            "        JMultiUnitID,  " & _
            "        JMultiUnitText,  " & _
            "        JTransRate FROM TStockIOGrid  " & _
            "    ) AS TStockIOGrid  " & _
            "        ON  TStockIOGrid.JBillID = TStockIOBill.JID  " & _
            "WHERE  TStockIOBill.JUseID >= 0  " & _
            "       AND (  " & _
            "               TStockIOBill.JBillType IN (1102, 1104, 1106, 1401, 1108, 1202, 1203, 1204, 1205, 1206, 1208,  " & _
            "                                          1216)  " & _
            "               OR (  " & _
            "             		 TStockIOBill.JBillType IN (1101, 1299, 1199, 1201)   " & _
            "       	             AND TStockIOBill.JDeptID IN (SELECT JDeptID  " & _
            "                                                  FROM   TDeptPara  " & _
            "                                                  WHERE  JParaID = 7007  " & _
            "                                                         AND JPara = 0)  " & _
            "                  )  " & _
            "           )  " & _
            "       AND TStockIOBill.JPurchSaleMethod NOT IN (4002, 5002)  " & _
            "UNION ALL  " & _
            "SELECT TStockIOBill.JID,  " & _
            "       TStockIOBill.JBillDate,  " & _
            "       TStockIOBill.JBillCode,  " & _
            "       JBillType = CASE TStockIOBill.JBillType  " & _
            "                        WHEN 1205 THEN 1107  " & _
            "                        WHEN 1216 THEN 1116  " & _
            "                        ELSE TStockIOBill.JBillType  " & _
            "                   END,  " & _
            "       JDeptID = CASE TStockIOBill.JBillType  " & _
            "                      WHEN 1103 THEN TStockIOBill.JDeptID  " & _
            "                      ELSE TStockIOBill.JSecondDeptID  " & _
            "                 END,  " & _
            "       JStockID = CASE TStockIOBill.JBillType  " & _
            "                       WHEN 1103 THEN TStockIOBill.JStockID  " & _
            "                       ELSE TStockIOBill.JMoveInStockID  " & _
            "                  END,  " & _
            "       JSecondDeptID = CASE TStockIOBill.JBillType  " & _
            "                            WHEN 1103 THEN TStockIOBill.JSecondDeptID  " & _
            "                            ELSE TStockIOBill.JDeptID  " & _
            "                       END,  " & _
            "       JSecondStockID = CASE TStockIOBill.JBillType  " & _
            "                             WHEN 1103 THEN TStockIOBill.JMoveInStockID  " & _
            "                             ELSE TStockIOBill.JStockID  " & _
            "                        END,  " & _
            "       TStockIOGrid.JGoodsID,  " & _
            "       JCurrentInQty = TStockIOGrid.JGridQty,  " & _
            "       JCurrentInPrice = CASE TStockIOBill.JBillType  " & _
            "                              WHEN 1216 THEN TStockIOGrid.JGridPrice  " & _
            "                              ELSE ISNULL(VSaleCostPrice.JCostPrice, 0)  " & _
            "                         END,  " & _
            "       JCurrentInAmt = CASE TStockIOBill.JBillType  " & _
            "                            WHEN 1216 THEN TStockIOGrid.JGridAmt  " & _
            "                            ELSE ROUND(  " & _
            "                                     TStockIOGrid.JGridQty * ISNULL(VSaleCostPrice.JCostPrice, 0),  " & _
            "                                     2  " & _
            "                                 )  " & _
            "                       END,  " & _
            "       JCurrentOutQty = 0.0,  " & _
            "       JCurrentOutPrice = 0.0,  " & _
            "       JCurrentOutAmt = 0.0,  " & _
            "       JUseID = TStockIOBill.JUseID,  " & _
            "       TStockIOBill.JChkrID,  " & _
            "       TStockIOBill.JSupClientID,  " & _
            "       TStockIOBill.JHandleID,  " & _
            "       TStockIOBill.JMemo,  " & _
            "       TStockIOBill.JOperType  " & _
            "FROM   TStockIOBill  " & _
            "       LEFT OUTER JOIN (  " & _
            "                SELECT JID,  " & _
            "                       JBillID,  " & _
            "                       JGoodsID,  " & _
            "                       JGridQty = CASE  " & _
            "                                        WHEN JMultiUnitID > 0 THEN JGridQty * JTransRate  " & _
            "                                       ELSE JGridQty  " & _
            "                                  END,  " & _
            "                       JGridAmt,  " & _
            "                       JGridPrice = CASE  " & _
            "                                          WHEN JMultiUnitID > 0 AND JTransRate > 0 THEN JGridPrice / JTransRate  " & _
            "                                          ELSE JGridPrice  " & _
            "                                     END,  " & _
            "                       JOldPrice,  " & _
            "                       JCostPrice,  " & _
            "                       JTaxRate,  " & _
            "                       JDiscRate,  " & _
            "                       JUseID,  " & _
            "                       JUseBillType,  " & _
            "                       JMemo,  " & _
            "                       JClrPrice,  " & _
            "                       JOrderID,  " & _
            "                       JBatchCode,  " & _
            "                       JProductiveDaten,  " & _
            "                       JExpirationDaten,  " & _
            "                       JSharedFeeAmt,  " & _
            "                       JStockOutQty,  " & _
            "                       JIsPresent,  " & _
            "                       JSetID,  " & _
            "                       JExchangeRate,  " & _
            "                       JFCurrencyPrice,  " & _
            "                       JFCurrencyAmt,  " & _
            "                       JPointSalePrice,  " & _
            "                       JMultiUnitID,  " & _
            "                       JMultiUnitText,  " & _
            "                       JTransRate FROM TStockIOGrid  " & _
            "    ) AS TStockIOGrid  " & _
            "        ON  TStockIOGrid.JBillID = TStockIOBill.JID  " & _
            "   LEFT OUTER JOIN VSaleCostPrice  " & _
            "        ON  VSaleCostPrice.JYear = YEAR(TStockIOBill.JBillDate)  " & _
            "        AND VSaleCostPrice.JMonth = MONTH(TStockIOBill.JBillDate)  " & _
            "        AND VSaleCostPrice.JDeptID = CASE TStockIOBill.JBillType  " & _
            "                                          WHEN 1103 THEN TStockIOBill.JSecondDeptID  " & _
            "                                          ELSE TStockIOBill.JDeptID  " & _
            "                                     END  " & _
            "        AND VSaleCostPrice.JGoodsID = TStockIOGrid.JGoodsID  " & _
            "WHERE  TStockIOBill.JUseID >= 0  " & _
            "       AND JBillType IN (1103, 1205, 1216)  " & _
            "UNION ALL  " & _
            "SELECT TConstructionBill.JID,  " & _
            "       TConstructionBill.JBillDate,  " & _
            "       TConstructionBill.JBillCode,  " & _
            "       TConstructionBill.JBillType,  " & _
            "       TConstructionBill.JDeptID,  " & _
            "       TConstructionBill.JStockID,  " & _
            "       JSecondDeptID = 0,  " & _
            "       JSecondStockID = 0,  " & _
            "       TConstructionBill.JGoodsID,  " & _
            "       JCurrentInQty = CASE TConstructionBill.JBillType  " & _
            "                            WHEN 1110 THEN TConstructionBill.JStrucQty  " & _
            "                            ELSE 0.0  " & _
            "                       END,  " & _
            "       JCurrentInPrice = CASE TConstructionBill.JBillType  " & _
            "                              WHEN 1110 THEN CASE  " & _
            "                                                  WHEN TConstructionBill.JStrucQty <> 0 THEN TConstructionBill.JBillAmt / TConstructionBill.JStrucQty  " & _
            "                                                 ELSE 0.0  " & _
            "                                            END  " & _
            "                              ELSE 0.0  " & _
            "                         END,  " & _
            "       JCurrentInAmt = CASE TConstructionBill.JBillType  " & _
            "                            WHEN 1110 THEN TConstructionBill.JBillAmt  " & _
            "                            ELSE 0.0  " & _
            "                       END,  " & _
            "       JCurrentOutQty = CASE TConstructionBill.JBillType  " & _
            "                             WHEN 1210 THEN TConstructionBill.JStrucQty  " & _
            "                             ELSE 0.0  " & _
            "                        END,  " & _
            "       JCurrentOutPrice = CASE TConstructionBill.JBillType  " & _
            "                               WHEN 1210 THEN CASE  " & _
            "                                                   WHEN TConstructionBill.JStrucQty <> 0 THEN TConstructionBill.JBillAmt / TConstructionBill.JStrucQty  " & _
            "                                                  ELSE 0.0  " & _
            "                                             END  " & _
            "                               ELSE 0.0  " & _
            "                          END,  " & _
            "       JCurrentOutAmt = CASE TConstructionBill.JBillType  " & _
            "                             WHEN 1210 THEN TConstructionBill.JBillAmt  " & _
            "                             ELSE 0.0  " & _
            "                        END,  " & _
            "       TConstructionBill.JUseID,  " & _
            "       TConstructionBill.JChkrID,  " & _
            "       JSupClientID = 0,  " & _
            "       TConstructionBill.JHandleID,  " & _
            "       TConstructionBill.JMemo,  " & _
            "       JOperType = 0  " & _
            "FROM   TConstructionBill  " & _
            "WHERE  TConstructionBill.JUseID >= 0  " & _
            "       AND TConstructionBill.JBillType IN (1110, 1210)  " & _
            "UNION ALL  " & _
            "SELECT TConstructionBill.JID,  " & _
            "       TConstructionBill.JBillDate,  " & _
            "       TConstructionBill.JBillCode,  " & _
            "       JBillType = CASE TConstructionBill.JBillType  " & _
            "                        WHEN 1110 THEN 1211  " & _
            "                        WHEN 1210 THEN 1111  " & _
            "                        ELSE 0  " & _
            "                   END,  " & _
            "       TStock.JDeptID,  " & _
            "       TConstructionGrid.JStockID,  " & _
            "       JSecondDeptID = 0,  " & _
            "       JSecondStockID = 0,  " & _
            "       TConstructionGrid.JGoodsID,  " & _
            "       JCurrentInQty = CASE TConstructionBill.JBillType  " & _
            "                            WHEN 1210 THEN TConstructionGrid.JGridQty  " & _
            "                            ELSE 0.0  " & _
            "                       END,  " & _
            "       JCurrentInPrice = CASE TConstructionBill.JBillType  " & _
            "                              WHEN 1210 THEN TConstructionGrid.JGridPrice  " & _
            "                              ELSE 0.0  " & _
            "                         END,  " & _
            "       JCurrentInAmt = CASE TConstructionBill.JBillType  " & _
            "                            WHEN 1210 THEN TConstructionGrid.JGridAmt  " & _
            "                            ELSE 0.0  " & _
            "                       END,  " & _
            "       JCurrentOutQty = CASE TConstructionBill.JBillType  " & _
            "                             WHEN 1110 THEN TConstructionGrid.JGridQty  " & _
            "                             ELSE 0.0  " & _
            "                        END,  " & _
            "       JCurrentOutPrice = CASE TConstructionBill.JBillType  " & _
            "                               WHEN 1110 THEN TConstructionGrid.JGridPrice  " & _
            "                               ELSE 0.0  " & _
            "                          END,  " & _
            "       JCurrentOutAmt = CASE TConstructionBill.JBillType  " & _
            "                             WHEN 1110 THEN TConstructionGrid.JGridAmt  " & _
            "                             ELSE 0.0  " & _
            "                        END,  " & _
            "       TConstructionBill.JUseID,  " & _
            "       TConstructionBill.JChkrID,  " & _
            "       JSupClientID = 0,  " & _
            "       TConstructionBill.JHandleID,  " & _
            "       TConstructionGrid.JMemo,  " & _
            "       JOperType = 0  " & _
            "FROM   TConstructionGrid  " & _
            "       LEFT OUTER JOIN TConstructionBill  " & _
            "            ON  TConstructionGrid.JBillID = TConstructionBill.JID  " & _
            "       LEFT OUTER JOIN TStock  " & _
            "            ON  TStock.JID = TConstructionGrid.JStockID  " & _
            "WHERE  TConstructionBill.JUseID >= 0  " & _
            "       AND TConstructionBill.JBillType IN (1110, 1210)  " & _
            "UNION ALL  " & _
            "SELECT JID = 0,  " & _
            "       JBillDate = CONVERT(CHAR(20), JBillDate, 120),  " & _
            "       JBillCode = '',  " & _
            "       JBillType = 1207,  " & _
            "       JDeptID,  " & _
            "       JStockID,  " & _
            "       JSecondDeptID = 0,  " & _
            "       JSecondStockID = 0,  " & _
            "       JGoodsID,  " & _
            "       JCurrentInQty = 0.0,  " & _
            "       JCurrentInPrice = 0.0,  " & _
            "       JCurrentInAmt = 0.0,  " & _
            "       JCurrentOutQty = SUM(JGridQty),  " & _
            "       JCurrentOutPrice = CASE SUM(JGridQty)  " & _
            "                               WHEN 0 THEN 0  " & _
            "                               ELSE SUM(JGridAmt) / SUM(JGridQty)  " & _
            "                          END,  " & _
            "       JCurrentOutAmt = SUM(JGridAmt),  " & _
            "       JUseID = 0,  " & _
            "       JChkrID = 0,  " & _
            "       JSupClientID = 0,  " & _
            "       JHandleID = 0,  " & _
            "       JMemo = '',  " & _
            "       JOperType = 0  " & _
            "FROM   VPosBillList  " & _
            "GROUP BY  " & _
            "       CONVERT(CHAR(20), JBillDate, 120),  " & _
            "       JDeptID,  " & _
            "       JStockID,  " & _
            "       JGoodsID  " & _
            "UNION ALL  " & _
            "SELECT TAdjBill.JID,  " & _
            "       TAdjBill.JBillDate,  " & _
            "       TAdjBill.JBillCode,  " & _
            "       TAdjBill.JBillType,  " & _
            "       TAdjBill.JDeptID,  " & _
            "       TAdjBill.JStockID,  " & _
            "       JSecondDeptID = 0,  " & _
            "       JSecondStockID = 0,  " & _
            "       TAdjGrid.JGoodsID,  " & _
            "       JCurrentInQty = 0.0,  " & _
            "       JCurrentInPrice = 0.0,  " & _
            "       JCurrentInAmt = TAdjGrid.JGridAmt,  " & _
            "       JCurrentOutQty = 0.0,  " & _
            "       JCurrentOutPrice = 0.0,  " & _
            "       JCurrentOutAmt = 0.0,  " & _
            "       JUseID = TAdjBill.JUseID,  " & _
            "       TAdjBill.JChkrID,  " & _
            "       TAdjBill.JSupClientID,  " & _
            "       TAdjBill.JHandleID,  " & _
            "       TAdjBill.JMemo,  " & _
            "       JOperType = 0  " & _
            "FROM   TAdjBill  " & _
            "       LEFT OUTER JOIN (  " & _
            "                SELECT JID,  " & _
            "                       JBillID,  " & _
            "                       JGoodsID,  " & _
            "                       JSaleQty,  " & _
            "                       JGridQty = CASE  " & _
            "                                        WHEN JMultiUnitID > 0 THEN JGridQty * JTransRate  " & _
            "                                       ELSE JGridQty  " & _
            "                                  END,  " & _
            "                       JGridAmt,  " & _
            "                       JGridPrice = CASE  " & _
            "                                          WHEN JMultiUnitID > 0  AND JTransRate > 0 THEN JGridPrice / JTransRate  " & _
            "                                          ELSE JGridPrice  " & _
            "                                     END,  " & _
            "                       JOldPrice,  " & _
            "                       JUseID,  " & _
            "                       JOrderID,  " & _
            "                       JMultiUnitID,  " & _
            "                       JMultiUnitText,  " & _
            "                       JTransRate  " & _
            "                       FROM TAdjGrid  " & _
            "            ) AS TAdjGrid  " & _
            "       ON  TAdjGrid.JBillID = TAdjBill.JID  " & _
            "WHERE  TAdjBill.JUseID >= 0  " & _
            "       AND TAdjBill.JBillType = 1404  " & _
            "       AND TAdjBill.JInventType = 1  " & _
            ") AS TGoodsIOSList  " & _
            "       LEFT OUTER JOIN TGoods  " & _
            "            ON  TGoods.JID = TGoodsIOSList.JGoodsID  " & _
            "       LEFT OUTER JOIN TBillInfo  " & _
            "            ON  TGoodsIOSList.JBillType = TBillInfo.JID  " & _
            "       LEFT OUTER JOIN TSupClient  " & _
            "            ON  TSupClient.JID = TGoodsIOSList.JSupClientID " & _
            "       LEFT OUTER JOIN TDepartment  " & _
            "            ON  TDepartment.JID = TGoodsIOSList.JSupClientID  " & _
            "       LEFT OUTER JOIN TEmployee  " & _
            "            ON  TEmployee.JID = TGoodsIOSList.JHandleID  " & _
            "       LEFT OUTER JOIN TDepartment AS TSecondDept  " & _
            "            ON  TSecondDept.JID = TGoodsIOSList.JSecondDeptID " & _
            "       LEFT OUTER JOIN TStock  " & _
            "            ON  TStock.JID = TGoodsIOSList.JStockID " & _
            "       LEFT OUTER JOIN TStock AS TSecondStock  " & _
            "            ON  TSecondStock.JID = TGoodsIOSList.JSecondStockID" & _
            "       LEFT OUTER JOIN (SELECT * FROM TGoodsAuxAtt WHERE JFunctionID = 30020) TGoodsAuxAtt " & _
            "            ON  TGoodsAuxAtt.JID = TGoods.JColorID " & _
            "WHERE  TGoods.JMainProductsMark BETWEEN 0 AND 9 ")

        PRunTransCmd("alter view VSaveCard  " & _
            "         as select TSaveCard.JID,TSaveCard.JSaveCardCode,TSaveCard.JSaveCardName,TSaveCard.JDeptID,  " & _
            "            JDeptName=case TSaveCard.JDeptID when 0 then '' else TDepartment.JClassName end,     " & _
            "             TSaveCard.JCardType,  " & _
            "          TSaveCard.JCardClassID, " & _
            "           JCardClassName=isnull(TSaveCardClass.JClassName,''),  " & _
            "          TSaveCard.JPassword,TSaveCard.JCustomSex,  " & _
            "            CustomSexName =case TSaveCard.JCustomSex when 0 then '男' else '女' end,  " & _
            "            TSaveCard.JTele,TSaveCard.JBirthday,TSaveCard.JAddress,  " & _
            "            TSaveCard.JIdentityCode,TSaveCard.JOpenTimes,TSaveCard.JInQty,  " & _
            "          JOutQty=TSaveCard.JOutQty+case (select JPara from TSystempara where JID =41018)  " & _
            "when 10 then isnull(TmpServiceSaveCardOut.JOutQty,0) else isnull(TmpSaveCardOut.JOutQty,0) end,  " & _
            "       JEndTimes= JOpenTimes+ TSaveCard.JInQty- TSaveCard.JOutQty-case (select JPara from TSystempara where JID =41018)  " & _
            "when 10 then isnull(TmpServiceSaveCardOut.JOutQty,0) else isnull(TmpSaveCardOut.JOutQty,0) end, " & _
            "             TSaveCard.JOpenAmt,TSaveCard.JInAmt,  " & _
            "   JOutAmt=TSaveCard.JOutAmt+case (select JPara from TSystempara where JID =41018)  " & _
            "when 10 then isnull(TmpServiceSaveCardOut.JOutAmt,0) else isnull(TmpSaveCardOut.JOutAmt,0) end,   " & _
            "JEndAmt=TSaveCard.JOpenAmt+TSaveCard.JInAmt-(TSaveCard.JOutAmt+case (select JPara from TSystempara where JID =41018)  " & _
            "when 10 then isnull(TmpServiceSaveCardOut.JOutAmt,0) else isnull(TmpSaveCardOut.JOutAmt,0) end),  " & _
            "  " & _
            "         TSaveCard.JEmail,     " & _
            "            TSaveCard.JHandleID,   " & _
            "             JHandleName= case TSaveCard.JHandleID when 0 then '' else TEmployee.JEmpName end,   " & _
            "             TSaveCard.JInputrID,   " & _
            "             JUserCode = case TSaveCard.JInputrID when 0 then '' else TUser.JUserCode end,   " & _
            "             JUserName= case TSaveCard.JInputrID when 0 then '' else TUser.JUserName end,   " & _
            "             TSaveCard.JInputDate,  " & _
            "  TSaveCard.JPeriodLimitID,     " & _
            "        TSaveCard.JBeginDate,     " & _
            "             TSaveCard.JEndDate,  " & _
            "  TSaveCard.JMemo,  " & _
            "  TSaveCard.JMemCardID,  " & _
            "JSaveCardType=isnull(TSaveCardClass.JSaveCardType,0),  " & _
            "JMemCardCode =case TSaveCard.JMemCardID when 0 then '' else TMemberCard.JEmpCode end,  " & _
            "   TSaveCard.JStateID,     " & _
            "     JStateName=case TSaveCard.JStateID when 0 then '初始状态'     " & _
            "             when 1 then case when convert(char(10),TSaveCard.JEndDate, 102)>=convert(char(10),getdate(), 102)  " & _
            "then '生效'else '失效' end         " & _
            "     when -1 then '停用' when -2 then '挂失' when -3 then '作废' else '' end     " & _
            "     from TSaveCard  " & _
            "     left outer join  " & _
            "      (  select JSaveCardID,JOutQty=sum(JGridQty),JOutAmt=sum(JGridAmt)  " & _
            "        from TPosGrid where JSaveCardID >0 and JSettlementID =(Select JID from TPosSettlement where JMarkID =1) group by JSaveCardID  " & _
            "  )    " & _
            "            as TmpServiceSaveCardOut on TmpServiceSaveCardOut.JSaveCardID=TSaveCard.JID  " & _
            "       left outer join  " & _
            "       (   select JSaveCardID,JOutQty=count(*),JOutAmt=sum(JCollectAmt)  " & _
            "        from TPosCollectGrid where JSaveCardID>0 and JSettlementID =(Select JID from TPosSettlement where JMarkID =1) group by JSaveCardID   " & _
            "      )     as TmpSaveCardOut on TmpSaveCardOut.JSaveCardID=TSaveCard.JID     " & _
            "        " & _
            "            left outer join TUser on TUser.JID=TSaveCard.JInputrID     " & _
            "             left outer join TDepartment on TDepartment.JID=TSaveCard.JDeptID     " & _
            "         left outer join TEmployee on TEmployee.JID=TSaveCard.JHandleID  " & _
            "      left outer join TSaveCardClass on TSaveCard.JCardClassID=TSaveCardClass.JID  " & _
            "      left outer join TMemberCard on TSaveCard.JMemCardID=TMemberCard.JID  ")

        PRunTransCmd("alter  VIEW VCurCostPrice   " & _
            "	as      select   " & _
            "	JYear=isnull(TmpIndieDeptCost.JYear,(select JPara from TSystemPara where JID=41006)),   " & _
            "	JMonth=isnull(TmpIndieDeptCost.JMonth,(select JPara from TSystemPara where JID=41007)),   " & _
            "	TmpDeptGoods.JIndieDeptID,TmpDeptGoods.JDeptID,TmpDeptGoods.JGoodsID,   " & _
            "	JCostPrice=case when JMainProductsMark <10 then case when TmpIndieDeptCost.JCostPrice is null    " & _
            "	then isnull(TStockAcc.JStockPrice,TmpDeptGoods.JRefCostPrice)   " & _
            "	when TmpIndieDeptCost.JCostPrice=0 then isnull(TStockAcc.JStockPrice,TmpDeptGoods.JRefCostPrice)    " & _
            "	else TmpIndieDeptCost.JCostPrice end  else 0 end  " & _
            "	from    " & _
            "		(select VDeptRelation.JIndieDeptID,VDeptRelation.JDeptID, " & vbCrLf & _
            " 		JGoodsID=TGoods.JID,TGoods.JRefCostPrice,JMainProductsMark " & vbCrLf & _
            " 		from TGoods,VDeptRelation  )   " & _
            " 		as TmpDeptGoods   " & _
            " 		left outer join    " & _
            " 		(select VSeleRecord.JYear,VSeleRecord.JMonth,VDeptRelation.JIndieDeptID,VSeleRecord.JGoodsID,   " & _
            " 		JCostPrice=case sum(VSeleRecord.JCostQty) when 0 then 0.0   " & _
            " 		else round(sum(VSeleRecord.JCostAmt)/sum(VSeleRecord.JCostQty),6) end   " & _
            " 		from   " & _
            " 			(select JYear,JMonth,JDeptID,JGoodsID,JOpenQty as JCostQty,JOpenAmt as JCostAmt   " & _
            " 			from TStockAcc where JYear*100+JMonth =(select JPara from TSystemPara   " & _
            " 			where JID=41006)*100 +(select JPara from TSystemPara where JID=41007)   " & _
            " 			union all   " & _
            " 			select JYear=year(TStockIOBill.JBillDate),JMonth=month(TStockIOBill.JBillDate),   " & _
            " 			JDeptID =case TStockIOBill.JBillType when 1216 then JSecondDeptID else TStockIOBill.JDeptID end,   " & vbCrLf & _
            "       TStockIOGrid.JGoodsID, JCostQty=case TStockIOBill.JBillType   " & _
            " 			when 1401 then 0 else TStockIOGrid.JGridQty end,   " & _
            " 			JCostAmt=round(TStockIOGrid.JGridAmt/(1+TStockIOGrid.JTaxRate),2)+TStockIOGrid.JSharedFeeAmt   " & _
            " 			from TStockIOBill   " & _
            " 			left outer join   " & _
            " 				(select JID, JBillID, JGoodsID,   " & _
            " 				JGridQty=case when JMultiUnitID>0 then JGridQty*JTransRate else JGridQty end, JGridAmt,   " & _
            " 				JGridPrice=case when JMultiUnitID>0 and JTransRate>0  then JGridPrice/JTransRate else JGridPrice end  ,   " & _
            " 				JOldPrice, JCostPrice, JTaxRate,   " & _
            " 				JDiscRate, JUseID, JUseBillType, JMemo, JClrPrice, JOrderID, JBatchCode, JProductiveDaten,   " & _
            " 				JExpirationDaten, JSharedFeeAmt, JStockOutQty, JIsPresent, JSetID, JExchangeRate, JFCurrencyPrice,   " & _
            " 				JFCurrencyAmt, JPointSalePrice, JMultiUnitID, JMultiUnitText, JTransRate from TStockIOGrid)   " & _
            " 			as TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID    " & _
            " 			where TStockIOBill.JUseID>=0 and (TStockIOBill.JBillType in (1102,1104,1106,1401,1108,1216)    " & _
            " 			or (TStockIOBill.JBillType in (1101,1299)   " & _
            " 			and TStockIOBill.JDeptID in  (select JDeptID from TDeptPara where JParaID=7007 and JPara=0)))   " & _
            " 			and year(TStockIOBill.JBillDate)*100+month(TStockIOBill.JBillDate)   " & _
            " 			=(select JPara from TSystemPara where JID=41006)*100 +(select JPara from TSystemPara where JID=41007)   " & _
            " 			and TStockIOBill.JPurchSaleMethod not in (4002,5002)   " & _
            " 	            union all   " & _
            " 	                select JYear=year(TConstructionBill.JBillDate), " & _
            " 			JMonth=month(TConstructionBill.JBillDate), TConstructionBill.JDeptID,TConstructionBill.JGoodsID,   " & _
            " 			JCostQty=TConstructionBill.JStrucQty,JCostAmt=TConstructionBill.JBillAmt   " & _
            " 			from TConstructionBill where TConstructionBill.JUseID>=0 and TConstructionBill.JBillType in (1110)    " & _
            " 			and year(TConstructionBill.JBillDate)*100+month(TConstructionBill.JBillDate)   " & _
            " 			=(select JPara from TSystemPara where JID=41006)*100 +(select JPara from TSystemPara where JID=41007)   " & _
            " 		    union all   " & _
            " 			select JYear=year(TConstructionBill.JBillDate),JMonth=month(TConstructionBill.JBillDate),   " & _
            " 			TStock.JDeptID,TConstructionGrid.JGoodsID, JCostQty=TConstructionGrid.JGridQty, " & vbCrLf & _
            " 			JCostAmt=TConstructionGrid.JGridAmt   " & _
            " 			from TConstructionGrid   " & _
            " 			left outer join TConstructionBill on TConstructionBill.JID=TConstructionGrid.JBillID   " & _
            " 			left outer join TStock on TStock.JID=TConstructionGrid.JStockID where TConstructionBill.JUseID>=0   " & _
            " 			and TConstructionBill.JBillType in (1210)    " & _
            " 			and year(TConstructionBill.JBillDate)*100+month(TConstructionBill.JBillDate)   " & _
            " 			=(select JPara from TSystemPara where JID=41006)*100 +(select JPara from TSystemPara where JID=41007)   " & _
            " 		    union all   " & _
            " 			select JYear=year(TAdjBill.JBillDate),JMonth=month(TAdjBill.JBillDate),   " & _
            " 			TAdjBill.JDeptID,TAdjGrid.JGoodsID,JCostQty=0.0,JCostAmt=TAdjGrid.JGridAmt   " & _
            " 			from TAdjBill   " & _
            " 			left outer join   " & _
            " 				(select JID, JBillID, JGoodsID, JSaleQty,   " & _
            " 				JGridQty=case when JMultiUnitID>0 then JGridQty*JTransRate else JGridQty end, JGridAmt,   " & _
            " 				JGridPrice=case when JMultiUnitID>0 and JTransRate>0  then JGridPrice/JTransRate else JGridPrice end ,   " & _
            " 				JOldPrice, JUseID, JOrderID,JMultiUnitID, JMultiUnitText, JTransRate  " & _
            " 				from TAdjGrid)  " & _
            " 				as TAdjGrid  on TAdjGrid.JBillID=TAdjBill.JID   " & _
            " 	                where TAdjBill.JUseID>=0   " & _
            " 			and TAdjBill.JBillType = 1404 and TAdjBill.JInventType=1 and year(TAdjBill.JBillDate)*100+month(TAdjBill.JBillDate)   " & _
            " 			=(select JPara from TSystemPara where JID=41006)*100 +(select JPara from TSystemPara where JID=41007))   " & _
            " 		as VSeleRecord   " & _
            " 		left outer join VDeptRelation on VDeptRelation.JDeptID=VSeleRecord.JDeptID   " & _
            " 		group by VSeleRecord.JYear,VSeleRecord.JMonth,VDeptRelation.JIndieDeptID,VSeleRecord.JGoodsID)   " & _
            " 		as TmpIndieDeptCost   " & _
            " 	on TmpIndieDeptCost.JIndieDeptID=TmpDeptGoods.JIndieDeptID   " & _
            " 	and TmpIndieDeptCost.JGoodsID=TmpDeptGoods.JGoodsID   " & _
            " 	left outer join    " & _
            " 		(select JYear,JMonth,VDeptRelation.JIndieDeptID,JGoodsID," & vbCrLf & _
            "		JStockPrice=round(avg(JStockPrice),6)  from TStockAcc   " & _
            " 		left outer join VDeptRelation on VDeptRelation.JDeptID=TStockAcc.JDeptID   " & _
            " 		group by JYear,JMonth,VDeptRelation.JIndieDeptID,JGoodsID)   " & _
            " 	as TStockAcc    " & _
            "	on TStockAcc.JYear=TmpIndieDeptCost.JYear and TStockAcc.JMonth=TmpIndieDeptCost.JMonth   " & _
            " 	and TStockAcc.JIndieDeptID=TmpDeptGoods.JIndieDeptID and TStockAcc.JGoodsID=TmpDeptGoods.JGoodsID  ")

        PRunTransCmd("alter view VPOrderCarryOutStatus " & _
            "         as          SELECT VPurchOrderBill.JID, VPurchOrderBill.JBillType, VPurchOrderBill.JBillDate, " & _
            "                VPurchOrderBill.JBillCode, VPurchOrderBill.JDeptID, " & _
            "                ISNULL(dbo.TDepartment.JClassCode, '') AS JDeptCode, " & _
            "                ISNULL(dbo.TDepartment.JClassName, '') AS JDeptName, VPurchOrderBill.JStockID, " & _
            "                dbo.TStock.JClassCode AS JStockCode, dbo.TStock.JClassName AS JStockName, " & _
            "                VPurchOrderBill.JHandleID, ISNULL(dbo.TEmployee.JEmpName, '') AS JHandleName, " & _
            "                VPurchOrderBill.JChkrID, VPurchOrderBill.JSupClientID, " & _
            "                ISNULL(dbo.TSupClient.JSupClientCode, '') AS JSupClientCode, " & _
            "                ISNULL(dbo.TSupClient.JSupClientName, '') AS JSupClientName, " & _
            "                ISNULL(VPurchBill.JBillType, 0) AS JUseBillType, dbo.TGoods.JClassID, " & _
            "                VPurchOrderBill.JGoodsID, dbo.TGoods.JGoodsCode, dbo.TGoods.JGoodsName, " & _
            "                dbo.TGoods.JModel, dbo.TGoods.JUnit,JBillColorName ," & _
            "				JColorName=case when TGoods.JColorID=0 then '' else TGoodsAuxAtt.JClassName end ," & _
            "             VPurchOrderBill.JGridQty, " & _
            "                CASE VPurchOrderBill.JGridQty WHEN 0 THEN 0 ELSE round(VPurchOrderBill.JGridAmt " & _
            "                / VPurchOrderBill.JGridQty, 6) END AS JGridPrice, VPurchOrderBill.JGridAmt, " & _
            "                ISNULL(VPurchBill.JGridQty, 0.0) AS JCarryOutQty, ISNULL(VPurchBill.JGridQty, 0.0) " & _
            "                * ISNULL(ROUND(VPurchOrderBill.JGridAmt / NULLIF(VPurchOrderBill.JGridQty, 0), 6), 0) " & _
            "                AS JCarryOut1Amt, VPurchOrderBill.JGridQty - ISNULL(VPurchBill.JGridQty, 0.0) " & _
            "                AS JBalanceQty, VPurchOrderBill.JGridAmt - ISNULL(VPurchBill.JGridQty, 0.0) " & _
            "                * ISNULL(ROUND(VPurchOrderBill.JGridAmt / NULLIF(VPurchOrderBill.JGridQty, 0), 6), 0) " & _
            "                AS JBalanceAmt, CASE WHEN VPurchOrderBill.JGridQty > isnull(VPurchBill.JGridQty, " & _
            "                0) THEN 0 ELSE 1 END AS JCarryOutID, " & _
            "                CASE WHEN VPurchOrderBill.JGridQty > isnull(VPurchBill.JGridQty, 0) " & _
            "                THEN '未完成' ELSE '完成' END AS JCarryOutStatus, " & _
            "                CASE WHEN (JAuxClassID1 > 0 OR  " & _
            "               JAuxClassID2 > 0 OR " & _
            "               JUseAuxID > 0) THEN 1 ELSE 0 END AS JUseAuxID " & _
            "         FROM (" & _
            "         SELECT TOrderBill.JID, TOrderBill.JBillType, TOrderBill.JBillDate, " & _
            "                        TOrderBill.JBillCode, TOrderBill.JDeptID, TOrderBill.JStockID, JHandleID, " & _
            "                        TOrderBill.JChkrID, TOrderBill.JSupClientID, TOrderGrid.JGoodsID,JBillColorName = JColorName ," & _
            "                        JGridQty = SUM(TOrderGrid.JGridQty), JGridAmt = SUM(TOrderGrid.JGridAmt) " & _
            "                 FROM TOrderBill LEFT OUTER JOIN " & _
            "                       TOrderGrid ON TOrderGrid.JBillID = TOrderBill.JID " & _
            "                 WHERE TOrderBill.JBillType in(1301) AND TOrderBill.JUseID <> - 1 " & _
            "                 GROUP BY TOrderBill.JID, TOrderBill.JBillType, TOrderBill.JBillDate, " & _
            "                        TOrderBill.JBillCode, TOrderBill.JDeptID, TOrderBill.JStockID, " & _
            "                        TOrderBill.JHandleID, TOrderBill.JChkrID, TOrderBill.JSupClientID,JColorName, " & _
            "                        TOrderGrid.JGoodsID) VPurchOrderBill LEFT OUTER JOIN " & _
            "                   (SELECT TStockIOBill.JBillType, TStockIOBill.JUseBillType, JUseID =case when TStockIOBill.JUseID>0 then TStockIOBill.JUseID else abs(TStockIOBill.JUseID/10) end, " & _
            "                         TStockIOGrid.JGoodsID, JGridQty = SUM(TStockIOGrid.JGridQty)  " & _
            "                  FROM TStockIOBill LEFT OUTER JOIN " & _
            "                        TStockIOGrid ON TStockIOGrid.JBillID = TStockIOBill.JID " & _
            "                  WHERE ((TStockIOBill.JBillType = 1101 AND JDeptID IN " & _
            "                            (SELECT JDeptID " & _
            "                           FROM TDeptPara " & _
            "                           WHERE JParaID = 7007 AND JPara = 0)) OR " & _
            "                        (TStockIOBill.JBillType = 1102 AND JDeptID IN " & _
            "                            (SELECT JDeptID " & _
            "                           FROM TDeptPara " & _
            "                           WHERE JParaID = 7007 AND JPara = 1))) AND " & _
            "                         TStockIOBill.JUseBillType in(1301) AND TStockIOBill.JUseID <>-1 " & _
            "                  GROUP BY TStockIOBill.JBillType, TStockIOBill.JUseBillType, " & _
            "                         case when TStockIOBill.JUseID>0 then TStockIOBill.JUseID else abs(TStockIOBill.JUseID/10) end, TStockIOGrid.JGoodsID " & _
            "         )  " & _
            "          VPurchBill ON " & _
            "                VPurchBill.JUseID = VPurchOrderBill.JID AND " & _
            "                VPurchBill.JGoodsID = VPurchOrderBill.JGoodsID LEFT OUTER JOIN " & _
            "               dbo.TDepartment ON " & _
            "                dbo.TDepartment.JID = VPurchOrderBill.JDeptID LEFT OUTER JOIN " & _
            "               dbo.TSupClient ON " & _
            "                dbo.TSupClient.JID = VPurchOrderBill.JSupClientID LEFT OUTER JOIN " & _
            "               dbo.TGoods ON dbo.TGoods.JID = VPurchOrderBill.JGoodsID " & _
            "             left outer join (select JID,JClassName from TGoodsAuxAtt where JFunctionID=30020) as TGoodsAuxAtt " & _
            "            on TGoodsAuxAtt.JID=TGoods.JColorID " & _
            "            LEFT OUTER JOIN " & _
            "               dbo.TStock ON dbo.TStock.JID = VPurchOrderBill.JStockID LEFT OUTER JOIN " & _
            "               dbo.TEmployee ON dbo.TEmployee.JID = VPurchOrderBill.JHandleID  ")
        PRunTransCmd("alter VIEW VSOrderCarryOutStatus   	" & _
            " 	as select VSaleOrderBill.JID,VSaleOrderBill.JBillType,VSaleOrderBill.JBillDate,   	" & _
            " 	VSaleOrderBill.JBillCode,VSaleOrderBill.JDeptID,JDeptCode=isnull(TDepartment.JClassCode,''),   	" & _
            " 	JDeptName=isnull(TDepartment.JClassName,''),VSaleOrderBill.JStockID, " & vbCrLf & _
            " 	JStockCode=TStock.JClassCode,JStockName=TStock.JClassName,VSaleOrderBill.JHandleID, " & vbCrLf & _
            " 	JHandleName=isnull(TEmployee.JEmpName,'')," & vbCrLf & _
            " 	VSaleOrderBill.JSupClientID,JSupClientCode=isnull(TSupClient.JSupClientCode,''),   	" & _
            " 	JSupClientName=isnull(TSupClient.JSupClientName,''),JUseBillType=isnull(VSaleBill.JBillType,0),   	" & _
            " 	TGoods.JClassID,VSaleOrderBill.JGoodsID,TGoods.JGoodsCode,TGoods.JGoodsName,   	" & _
            " 	TGoods.JModel,TGoods.JUnit,JBillColorName ," & _
            "		  JColorName=case when TGoods.JColorID=0 then '' else TGoodsAuxAtt.JClassName end  ," & _
            " 	 VSaleOrderBill.JGridQty,   " & _
            " 	JGridPrice=case VSaleOrderBill.JGridQty when 0 then 0 else round(VSaleOrderBill.JGridAmt/VSaleOrderBill.JGridQty,6) end,   " & _
            " 	VSaleOrderBill.JGridAmt,   " & _
            " 	JCarryOutQty=isnull(VSaleBill.JGridQty,0.0),   	" & _
            " 	JCarryOut1Amt= isnull(VSaleBill.JGridQty,0.0) * isnull(round(VSaleOrderBill.JGridAmt/nullif(VSaleOrderBill.JGridQty,0),6),0),    " & _
            " 	JBalanceQty=VSaleOrderBill.JGridQty-isnull(VSaleBill.JGridQty,0.0),    	" & _
            " 	JBalanceAmt= VSaleOrderBill.JGridAmt-isnull(VSaleBill.JGridQty,0.0) * isnull(round(VSaleOrderBill.JGridAmt/nullif(VSaleOrderBill.JGridQty,0),6),0),  " & _
            " 	JCarryOutID=case when VSaleOrderBill.JGridQty>isnull(VSaleBill.JGridQty,0) then 0 else 1 end,   	" & _
            " 	JCarryOutStatus=case when VSaleOrderBill.JGridQty>isnull(VSaleBill.JGridQty,0) then '未完成' else '完成' end,   	" & _
            " 	JUseAuxID=case when (JAuxClassID1 > 0 or JAuxClassID2 > 0 or JUseAuxID > 0) then 1 else 0 end  " & _
            "         from    " & _
            " 	(select TOrderBill.JID,TOrderBill.JBillType,TOrderBill.JBillDate,   	" & _
            " 	TOrderBill.JBillCode,TOrderBill.JDeptID,TOrderBill.JStockID,JHandleID,TOrderBill.JSupClientID,   	" & _
            " 	TOrderGrid.JGoodsID,JGridQty=sum(TOrderGrid.JGridQty),JGridAmt=sum(TOrderGrid.JGridAmt),JBillColorName = JColorName  " & _
            " 	from TOrderBill   	" & _
            " 	left outer join TOrderGrid on TOrderGrid.JBillID=TOrderBill.JID    	" & _
            " 	where TOrderBill.JBillType=1302 and TOrderBill.JUseID<>-1 " & _
            " 	group by TOrderBill.JID,TOrderBill.JBillType,TOrderBill.JBillDate,TOrderBill.JBillCode,    	" & _
            " 	TOrderBill.JDeptID,TOrderBill.JStockID,TOrderBill.JHandleID,TOrderBill.JSupClientID,TOrderGrid.JGoodsID,JColorName)   	" & _
            " 	as VSaleOrderBill   	" & _
            " 	left outer join     " & _
            " 	(select TStockIOBill.JBillType,TStockIOBill.JUseBillType,JUseID=case when TStockIOBill.JUseID>0 then TStockIOBill.JUseID else abs(TStockIOBill.JUseID/10) end,TStockIOGrid.JGoodsID,   	" & _
            " 	JGridQty=sum(TStockIOGrid.JGridQty)   	" & _
            " 	from TStockIOBill     " & _
            " 	left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID   	" & _
            " 	where TStockIOBill.JBillType = 1201 and TStockIOBill.JUseBillType=1302 and TStockIOBill.JUseID<>-1   	" & _
            " 	group by TStockIOBill.JBillType,TStockIOBill.JUseBillType,case when TStockIOBill.JUseID>0 then TStockIOBill.JUseID else abs(TStockIOBill.JUseID/10) end,TStockIOGrid.JGoodsID)   	" & _
            " 	as VSaleBill   	" & _
            " 	on VSaleBill.JUseID=VSaleOrderBill.JID and VSaleBill.JGoodsID=VSaleOrderBill.JGoodsID    " & _
            " 	left outer join TDepartment on TDepartment.JID=VSaleOrderBill.JDeptID   	" & _
            " 	left outer join TSupClient on TSupClient.JID=VSaleOrderBill.JSupClientID   	" & _
            " 	left outer join TGoods on TGoods.JID=VSaleOrderBill.JGoodsID    " & _
            "   left outer join (select JID,JClassName from TGoodsAuxAtt where JFunctionID=30020) as TGoodsAuxAtt " & _
            "     on TGoodsAuxAtt.JID=TGoods.JColorID " & _
            "     left outer join TStock on TStock.JID=VSaleOrderBill.JStockID    " & _
            "     left outer join TEmployee on TEmployee.JID=VSaleOrderBill.JHandleID   " & _
            "  ")

        PRunTransCmd("Create Proc CSOrderCarryOutStatus( " & "@sDeptID varchar(500)='',@sStockID varchar(500)='', @sGoodsID varchar(500)='', @sCon varchar(2000)='',@sGroupByName varchar(5000)='',@iGroupBy int=1) " & _
            " AS SET NOCOUNT ON	" & _
            " declare @sLCondition varchar(8000)   	" & _
            " declare @sSQl varchar(8000)   	" & _
            " create table #TemGoodsStock(JDeptID int,JStockID int,JGoodsID int,JStockQty dec(18,6))	" & vbCrLf & _
            "	 exec(   " & vbCrLf & _
            "		'set nocount on    " & vbCrLf & _
            "		declare @iAux1402 int    " & vbCrLf & _
            "		declare @iVer varchar(10)    " & vbCrLf & _
            "		select @iVer=jpara from tsystempara where jid=41018    " & vbCrLf & _
            "		if @iVer=''60''    " & vbCrLf & _
            "			begin    " & vbCrLf & _
            "				insert into #TemGoodsStock    " & vbCrLf & _
            "				exec CCoreAuxGoodsStockCost @sDeptID='''+@sDeptID+''',@sStockID='''+@sStockID+''',@sGoodsID='''+@sGoodsID+''',@NeedCost=0     " & vbCrLf & _
            "			end    " & vbCrLf & _
            "		else    " & vbCrLf & _
            "			begin    " & vbCrLf & _
            "				insert into #TemGoodsStock    " & vbCrLf & _
            "				exec CCoreGoodsStockCost  @sDeptID='''+@sDeptID+''',@sStockID='''+@sStockID+''',@sGoodsID='''+@sGoodsID+''',@NeedCost=0     " & vbCrLf & _
            "			end     " & vbCrLf & _
            "		'  " & vbCrLf & _
            "	     ) 	    " & _
            " if @iGroupBy=3	        " & vbCrLf & _
            "  begin  " & vbCrLf & _
            "	  exec( 'select  JID,JBillType,JBillDate,JBillCode,JDeptName,JStockName,JSupClientName,JHandleName,JGoodsCode,JGoodsName, " & vbCrLf & _
            "                        JModel,JUnit,JColorName=case when JBillColorName ='''' then JColorName else JBillColorName end,JGridPrice, " & vbCrLf & _
            "                       JGridQty,JGridAmt,JCarryOutQty,JCarryOut1Amt,JStockQty,JBalanceQty,JBalanceAmt,JCarryOutStatus,JUseAuxID from VSOrderCarryOutStatus " & vbCrLf & _
            "                        left outer join (select JStockDeptID=JDeptID,JStockStockID=JStockID,JStockGoodsID=JGoodsID,JStockQty=isnull(sum(JStockQty),0) from #TemGoodsStock " & vbCrLf & _
            "                        group by JDeptID,JStockID,JGoodsID ) as TemGoodsStock on TemGoodsStock.JStockDeptID=VSOrderCarryOutStatus.JDeptID " & vbCrLf & _
            "                        and TemGoodsStock.JStockStockID=VSOrderCarryOutStatus.JStockID " & vbCrLf & _
            "                         and TemGoodsStock.JStockGoodsID=VSOrderCarryOutStatus.JGoodsID ' + @sCon) " & _
            "	        end " & vbCrLf & _
            "   else  " & vbCrLf & _
            "       if @iGroupBy=1  " & vbCrLf & _
            "        begin  " & vbCrLf & _
            "	  	  exec( 'select '+ @sGroupByName +',JColorName, " & vbCrLf & _
            "					sum(JGridQty) as JGridQty ,sum(JGridAmt) as JGridAmt,sum(JCarryOutQty) as JCarryOutQty, " & vbCrLf & _
            "					sum(JCarryOut1Amt) as JCarryOut1Amt,sum(JStockQty) as JStockQty, sum(JBalanceQty) as JBalanceQty,sum(JBalanceAmt) as JBalanceAmt from VSOrderCarryOutStatus " & vbCrLf & _
            "					left outer join (select JStockDeptID=JDeptID,JStockStockID=JStockID,JStockGoodsID=JGoodsID,JStockQty=isnull(sum(JStockQty),0) from #TemGoodsStock " & vbCrLf & _
            "					group by JDeptID,JStockID,JGoodsID ) as TemGoodsStock on TemGoodsStock.JStockDeptID=VSOrderCarryOutStatus.JDeptID " & vbCrLf & _
            "					and TemGoodsStock.JStockStockID=VSOrderCarryOutStatus.JStockID  " & vbCrLf & _
            "					and TemGoodsStock.JStockGoodsID=VSOrderCarryOutStatus.JGoodsID '+ @sCon + ' Group By '+@sGroupByName +',JColorName') " & _
            "		      end       " & _
            "         else  " & vbCrLf & _
            "				begin " & vbCrLf & _
            "	  	  exec( 'select '+ @sGroupByName +', " & vbCrLf & _
            "					sum(JGridQty) as JGridQty ,sum(JGridAmt) as JGridAmt,sum(JCarryOutQty) as JCarryOutQty, " & vbCrLf & _
            "					sum(JCarryOut1Amt) as JCarryOut1Amt,sum(JStockQty) as JStockQty, sum(JBalanceQty) as JBalanceQty,sum(JBalanceAmt) as JBalanceAmt from VSOrderCarryOutStatus " & vbCrLf & _
            "					left outer join (select JStockDeptID=JDeptID,JStockStockID=JStockID,JStockGoodsID=JGoodsID,JStockQty=isnull(sum(JStockQty),0) from #TemGoodsStock " & vbCrLf & _
            "					group by JDeptID,JStockID,JGoodsID ) as TemGoodsStock on TemGoodsStock.JStockDeptID=VSOrderCarryOutStatus.JDeptID " & vbCrLf & _
            "					and TemGoodsStock.JStockStockID=VSOrderCarryOutStatus.JStockID  " & vbCrLf & _
            "					and TemGoodsStock.JStockGoodsID=VSOrderCarryOutStatus.JGoodsID '+ @sCon + ' Group By '+@sGroupByName ) " & _
            "             end	 " & _
            " ")

    End Sub

End Class
