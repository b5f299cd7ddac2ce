' Reshapes the report grid's columns and its first two rows, which hold the header captions, to
' match an accounting layout chosen by ID. It first reads the current report's column definitions
' from TBodyCol. For each definition whose field is a grid column, it sets visibility and captions
' from the layout ID and the report ID. A second pass then applies fixed adjustments for reports
' 61753 and 61751, overriding what the loop set. Everything works through the form's shared
' objClientData, iReportJID and thisGrid, so these must be ready before the call.
Option Strict Off
Option Explicit On

Imports ClientShare
Imports C1.Win.C1FlexGrid
Imports ClientDataManage
Imports Microsoft.Office.Interop
Imports C1.Win.C1Chart

Partial Public Class TSReportOutputForm
    Inherits UIBrowseForm

    ''' <summary>
    ''' Layouts 0, 1 and 2 are the only handled IDs; any other value leaves the grid unchanged,
    ''' although the query still runs. Row 0 of thisGrid takes the group caption and row 1 the
    ''' measure caption, which together form a two-level header.
    ''' </summary>
    Private Sub PChangeAccFormat(ByVal iAccFormatID As Integer)
        Dim dTable As DataSet, I As Integer
        Dim dRow As DataRow
        ' Only the first table of the returned DataSet is read. Its rows come sorted by
        ' JNameNumber, but each row changes only its own column, so the order barely affects the
        ' result.
        dTable = objClientData.PSelectByOrderFields(" TBodyCol ", " * ", " where JFunctionID = " & iReportJID.ToString, " order by JNameNumber")
        For Each dRow In dTable.Tables(0).Rows
            ' Definitions for fields absent from the grid are skipped, so the by-name lookups in
            ' the loop always find their column. The second pass after the loop has no such check.
            If Not thisGrid.Cols.Contains(dRow("JFieldName")) Then
                Continue For
            End If
            Select Case iAccFormatID
                Case 0   '不分层
                    ' With Option Strict Off, JIsPrint is compared to True through late binding,
                    ' so the stored value must be convertible to Boolean.
                    If dRow("JIsPrint") = True Then
                        thisGrid.Cols.Item(dRow("JFieldName")).Visible = True
                    Else
                        thisGrid.Cols.Item(dRow("JFieldName")).Visible = False
                    End If

                    ' For 61753 the debit, credit and end-balance columns get the same caption in
                    ' both header rows, so the two-level header shows one label. For 61752 and
                    ' 61763 the captions stay as they are. For other reports, row 1 gets a caption
                    ' by suffix: for example, JDebitQty gets quantity ("数量") and JDebitAmt gets
                    ' amount ("金额").
                    Select Case iReportJID
                        Case 61753
                            If dRow("JFieldName") = "JDebitAmt" Then
                                thisGrid.Rows(0).Item(dRow("JFieldName")) = "借方"
                                thisGrid.Rows(1).Item(dRow("JFieldName")) = "借方"
                            ElseIf dRow("JFieldName") = "JCreditAmt" Then
                                thisGrid.Rows(0).Item(dRow("JFieldName")) = "贷方"
                                thisGrid.Rows(1).Item(dRow("JFieldName")) = "贷方"
                            ElseIf dRow("JFieldName") = "JEndAmt" Then
                                thisGrid.Rows(0).Item(dRow("JFieldName")) = "余额"
                                thisGrid.Rows(1).Item(dRow("JFieldName")) = "余额"
                            End If
                        Case 61752, 61763
                        Case Else
                            If dRow("JFieldName") Like "*Qty" Then
                                thisGrid.Rows(1).Item(dRow("JFieldName")) = "数量"
                            ElseIf dRow("JFieldName") Like "*Amt" Then
                                thisGrid.Rows(1).Item(dRow("JFieldName")) = "金额"
                            End If
                    End Select

                ' Layout 1 ignores JIsPrint except for 61753, where it repeats the layout-0
                ' handling. Report 61751 additionally hides the single JOpenAmt and JEndAmt
                ' columns; the second pass shows split debit/credit columns in their place.
                Case 1
                    Select Case iReportJID
                        Case 61751
                            If dRow("JFieldName") Like "*Qty" Then
                                thisGrid.Cols.Item(dRow("JFieldName")).Visible = False
                            ElseIf dRow("JFieldName").ToString = "JOpenAmt" Or dRow("JFieldName").ToString = "JEndAmt" Then
                                thisGrid.Cols.Item(dRow("JFieldName")).Visible = False
                            Else
                                thisGrid.Cols.Item(dRow("JFieldName")).Visible = True
                            End If
                        Case 61753
                            If dRow("JIsPrint") = True Then
                                thisGrid.Cols.Item(dRow("JFieldName")).Visible = True
                            Else
                                thisGrid.Cols.Item(dRow("JFieldName")).Visible = False
                            End If

                            If dRow("JFieldName") = "JDebitAmt" Then
                                thisGrid.Rows(0).Item(dRow("JFieldName")) = "借方"
                                thisGrid.Rows(1).Item(dRow("JFieldName")) = "借方"
                            ElseIf dRow("JFieldName") = "JCreditAmt" Then
                                thisGrid.Rows(0).Item(dRow("JFieldName")) = "贷方"
                                thisGrid.Rows(1).Item(dRow("JFieldName")) = "贷方"
                            ElseIf dRow("JFieldName") = "JEndAmt" Then
                                thisGrid.Rows(0).Item(dRow("JFieldName")) = "余额"
                                thisGrid.Rows(1).Item(dRow("JFieldName")) = "余额"
                            End If
                        ' For reports other than 61751 and 61753, every quantity column is hidden
                        ' and every other listed column is shown.
                        Case Else
                            If dRow("JFieldName") Like "*Qty" Then
                                thisGrid.Cols.Item(dRow("JFieldName")).Visible = False
                            Else
                                thisGrid.Cols.Item(dRow("JFieldName")).Visible = True
                            End If
                    End Select
                ' Layout 2 shows every listed column regardless of JIsPrint and always labels row
                ' 1 by the Qty or Amt suffix.
                Case 2   '两层
                    thisGrid.Cols.Item(dRow("JFieldName")).Visible = True
                    If dRow("JFieldName") Like "*Qty" Then
                        thisGrid.Rows(1).Item(dRow("JFieldName")) = "数量"
                    ElseIf dRow("JFieldName") Like "*Amt" Then
                        thisGrid.Rows(1).Item(dRow("JFieldName")) = "金额"
                    End If
            End Select
        Next
        ' This runs after the loop, so its widths, captions and visibility win over anything set
        ' per row. It addresses columns by fixed names, so the grid must contain every one of
        ' them, or the lookups fail.
        Select Case iReportJID
            Case 61753   '按照辅助核算汇总

                Select Case iAccFormatID
                    Case 0, 1
                        ' Called before the widths, captions and moves below, so those changes are
                        ' applied last for layout 2.
                        PSetColVisbileBy61753(False)
                    Case 2
                        PSetColVisbileBy61753(True)
                        ' All nine quantity, unit-price and amount columns get the same fixed
                        ' width of 70.
                        thisGrid.Cols.Item("JDebitQty").Width = 70
                        thisGrid.Cols.Item("JCreditQty").Width = 70
                        thisGrid.Cols.Item("JEndQty").Width = 70
                        thisGrid.Cols.Item("JDebitPrice").Width = 70
                        thisGrid.Cols.Item("JCreditPrice").Width = 70
                        thisGrid.Cols.Item("JEndPrice").Width = 70
                        thisGrid.Cols.Item("JDebitAmt").Width = 70
                        thisGrid.Cols.Item("JCreditAmt").Width = 70
                        thisGrid.Cols.Item("JEndAmt").Width = 70

                        ' Each side is grouped as one block: row 0 names the group (debit, credit
                        ' or balance) and row 1 names the measure (amount, quantity or unit
                        ' price).
                        thisGrid.Rows(0).Item("JDebitAmt") = "借方"
                        thisGrid.Rows(0).Item("JDebitQty") = "借方"
                        thisGrid.Rows(0).Item("JDebitPrice") = "借方"
                        thisGrid.Rows(1).Item("JDebitAmt") = "金额"
                        thisGrid.Rows(1).Item("JDebitQty") = "数量"
                        thisGrid.Rows(1).Item("JDebitPrice") = "单价"
                        thisGrid.Rows(0).Item("JCreditAmt") = "贷方"
                        thisGrid.Rows(0).Item("JCreditQty") = "贷方"
                        thisGrid.Rows(0).Item("JCreditPrice") = "贷方"
                        thisGrid.Rows(1).Item("JCreditAmt") = "金额"
                        thisGrid.Rows(1).Item("JCreditQty") = "数量"
                        thisGrid.Rows(1).Item("JCreditPrice") = "单价"
                        thisGrid.Rows(0).Item("JEndAmt") = "余额"
                        thisGrid.Rows(0).Item("JEndQty") = "余额"
                        thisGrid.Rows(0).Item("JEndPrice") = "余额"
                        thisGrid.Rows(1).Item("JEndAmt") = "金额"
                        thisGrid.Rows(1).Item("JEndQty") = "数量"
                        thisGrid.Rows(1).Item("JEndPrice") = "单价"

                        ' Each Move targets the index of the column placed just before it, so
                        ' these calls must stay in this order. For example, with JMemo at index 5
                        ' and the moved columns starting to its right, the debit trio lands at 6,
                        ' 7 and 8, and the credit trio at 9, 10 and 11.
                        thisGrid.Cols.Item("JDebitQty").Move(thisGrid.Cols.Item("JMemo").Index + 1)
                        thisGrid.Cols.Item("JDebitPrice").Move(thisGrid.Cols.Item("JDebitQty").Index + 1)
                        thisGrid.Cols.Item("JDebitAmt").Move(thisGrid.Cols.Item("JDebitPrice").Index + 1)

                        thisGrid.Cols.Item("JCreditQty").Move(thisGrid.Cols.Item("JDebitAmt").Index + 1)
                        thisGrid.Cols.Item("JCreditPrice").Move(thisGrid.Cols.Item("JCreditQty").Index + 1)
                        thisGrid.Cols.Item("JCreditAmt").Move(thisGrid.Cols.Item("JCreditPrice").Index + 1)

                        ' The end-balance trio is anchored after JEndDCName instead of after the
                        ' credit amount, so JEndDCName and any columns before it stay between the
                        ' credit trio and the end trio.
                        thisGrid.Cols.Item("JEndQty").Move(thisGrid.Cols.Item("JEndDCName").Index + 1)
                        thisGrid.Cols.Item("JEndPrice").Move(thisGrid.Cols.Item("JEndQty").Index + 1)
                        thisGrid.Cols.Item("JEndAmt").Move(thisGrid.Cols.Item("JEndPrice").Index + 1)
                End Select
            ' For 61751, layouts 0 and 2 use the single opening and closing columns and hide the
            ' split debit/credit ones. The captions mark the period debit/credit, opening balance
            ' and closing balance columns, and the year-to-date columns are shown.
            Case 61751   '利润表
                Select Case iAccFormatID
                    Case 0, 2
                        thisGrid.Cols("JOpenDebitAmt").Visible = False
                        thisGrid.Cols("JOpenCreditAmt").Visible = False
                        thisGrid.Cols("JEndDebitAmt").Visible = False
                        thisGrid.Cols("JEndCreditAmt").Visible = False
                        thisGrid.Rows(0).Item("JDebitQty") = "本期借方"
                        thisGrid.Rows(0).Item("JDebitAmt") = "本期借方"
                        thisGrid.Rows(0).Item("JCreditQty") = "本期贷方"
                        thisGrid.Rows(0).Item("JCreditAmt") = "本期贷方"
                        thisGrid.Rows(0).Item("JOpenQty") = "期初余额"
                        thisGrid.Rows(0).Item("JOpenAmt") = "期初余额"
                        thisGrid.Rows(0).Item("JEndQty") = "期末余额"
                        thisGrid.Rows(0).Item("JEndAmt") = "期末余额"
                        thisGrid.Rows(0).Item("JYearDebitAmt") = "累计借方"
                        ' Only the year-to-date amount columns get a row-1 caption here; their
                        ' quantity columns keep whatever row 1 already held.
                        thisGrid.Rows(1).Item("JYearDebitAmt") = "金额"
                        thisGrid.Rows(0).Item("JYearCreditAmt") = "累计贷方"
                        thisGrid.Rows(1).Item("JYearCreditAmt") = "金额"
                        thisGrid.Cols("JYearDebitQty").Visible = True
                        thisGrid.Cols("JYearDebitQty").Visible = True
                        thisGrid.Cols("JYearCreditQty").Visible = True
                        thisGrid.Cols("JYearCreditQty").Visible = True
                        thisGrid.Cols("JYearDebitAmt").Visible = True
                        thisGrid.Cols("JYearDebitAmt").Visible = True
                        thisGrid.Cols("JYearCreditAmt").Visible = True
                        thisGrid.Cols("JYearCreditAmt").Visible = True
                    ' Layout 1 splits the opening balance, period movement, closing balance and
                    ' year-to-date amounts into debit and credit columns, captioned with the group
                    ' in row 0 and the side in row 1. The year-to-date quantity columns are
                    ' hidden.
                    Case 1
                        thisGrid.Cols("JOpenDebitAmt").Visible = True
                        thisGrid.Cols("JOpenCreditAmt").Visible = True
                        thisGrid.Cols("JEndDebitAmt").Visible = True
                        thisGrid.Cols("JEndCreditAmt").Visible = True
                        thisGrid.Rows(0).Item("JOpenDebitAmt") = "期初余额"
                        thisGrid.Rows(1).Item("JOpenDebitAmt") = "借方"
                        thisGrid.Rows(0).Item("JOpenCreditAmt") = "期初余额"
                        thisGrid.Rows(1).Item("JOpenCreditAmt") = "贷方"
                        thisGrid.Rows(0).Item("JDebitAmt") = "本期发生"
                        thisGrid.Rows(1).Item("JDebitAmt") = "借方"
                        thisGrid.Rows(0).Item("JCreditQty") = "本期发生"
                        thisGrid.Rows(0).Item("JCreditAmt") = "本期发生"
                        thisGrid.Rows(1).Item("JCreditAmt") = "贷方"
                        thisGrid.Rows(0).Item("JEndDebitAmt") = "期末余额"
                        thisGrid.Rows(1).Item("JEndDebitAmt") = "借方"
                        thisGrid.Rows(0).Item("JEndCreditAmt") = "期末余额"
                        thisGrid.Rows(1).Item("JEndCreditAmt") = "贷方"
                        thisGrid.Rows(0).Item("JYearDebitAmt") = "累计金额"
                        thisGrid.Rows(1).Item("JYearDebitAmt") = "借方"
                        thisGrid.Rows(0).Item("JYearCreditAmt") = "累计金额"
                        thisGrid.Rows(1).Item("JYearCreditAmt") = "贷方"
                        thisGrid.Cols("JYearDebitQty").Visible = False
                        thisGrid.Cols("JYearDebitQty").Visible = False
                        thisGrid.Cols("JYearCreditQty").Visible = False
                        thisGrid.Cols("JYearCreditQty").Visible = False
                        ' Each split column copies the width of the single amount column it stands
                        ' in for. The loop hid those single columns for this layout, but their
                        ' widths are still available to read.
                        thisGrid.Cols("JOpenDebitAmt").Width = thisGrid.Cols("JOpenAmt").Width
                        thisGrid.Cols("JOpenCreditAmt").Width = thisGrid.Cols("JOpenAmt").Width
                        thisGrid.Cols("JEndDebitAmt").Width = thisGrid.Cols("JEndAmt").Width
                        thisGrid.Cols("JEndCreditAmt").Width = thisGrid.Cols("JEndAmt").Width
                End Select
        End Select
    End Sub
End Class
