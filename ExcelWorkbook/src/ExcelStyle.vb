' Restricts the Excel user interface reached through the given Application to fixed sets of
' command bars and controls, chosen by numeric Id. PSetMenu first sets which command bars are
' enabled. It then walks the worksheet menu bar, the Standard toolbar and the Column, Row and Cell
' shortcut menus in turn, hiding or deleting controls according to each bar's list. Deletions pass
' True, which in the Office object model removes the control only for the current session.
Imports Office = Microsoft.Office.Core

Public Class ExcelStyle
    Public Sub PSetMenu(ByVal app As Microsoft.Office.Interop.Excel.Application)

        'コマンドバー
        Dim oCmdBar As Office.CommandBar
        ' Every command bar is visited. Enabled stays True only for the six listed Ids, and every
        ' other bar is switched off, including bars that were already on.
        For Each oCmdBar In app.CommandBars
            Select Case oCmdBar.Id
                Case 9, 10, 265, 424, 426, 425 'ワークシート範囲
                    oCmdBar.Enabled = True 'ON
                Case Else
                    oCmdBar.Enabled = False 'OFF
            End Select
        Next

        Dim oCmdBarControl As Office.CommandBarControl

        '-------------------------------------------------------------
        ' メニューバー
        '-------------------------------------------------------------
        For Each oCmdBarControl In app.CommandBars("Worksheet Menu Bar").Controls
            ' i is shared by the File and Edit branches, and each branch resets it with its own
            ' For.
            Dim i As Integer
            Select Case oCmdBarControl.Id

                Case 30002 'ファイル
                    ' In the File menu, children in the first list are left as they are because
                    ' their Case is empty. The submenu with Id 30180 is pruned, and any other
                    ' child is hidden rather than deleted.
                    For i = 1 To oCmdBarControl.accChildCount()
                        Select Case oCmdBarControl.accChild(i).id
                            Case 247, 4, 752, 3, 30020, 699, _
                                        1849, 723, 762, 295, _
                                        296, 297, 308, 1, 385, 30023, 109, _
                                        831, 319, 893, 316, 1844, 1622 ' 印刷プレビュー、印刷設定

                            Case 30180
                                ' Hides each entry of this submenu except Id 2619. The guard below
                                ' re-reads the child count on every pass and leaves the loop once
                                ' h passes it.
                                For h As Integer = 1 To oCmdBarControl.accChild(i).accChildCount
                                    If h > oCmdBarControl.accChild(i).accChildCount Then
                                        Exit For
                                    End If
                                    If oCmdBarControl.accChild(i).accChild(h).id <> 2619 Then 'ここは最近使ったファイル以降を消す
                                        oCmdBarControl.accChild(i).accChild(h).Visible = False
                                    End If
                                Next
                            Case Else
                                oCmdBarControl.accChild(i).visible = False
                        End Select
                    Next

                Case 30003 '編集
                    '消去
                    For i = 1 To oCmdBarControl.accChildCount
                        If i > oCmdBarControl.accChildCount Then
                            Exit For
                        End If
                        Select Case oCmdBarControl.accChild(i).id
                            Case 855 '消去
                            Case 30024, 30025, 465
                            Case Else
                                oCmdBarControl.accChild(i).visible = False
                        End Select
                    Next

                Case Else
                    ' Any other top-level menu is removed. A failing Delete is caught and ignored,
                    ' so the loop moves on to the next menu.
                    Try
                        oCmdBarControl.Delete(True)
                    Catch ex As Exception
                        '取れない場合他のコマンドで取られている場合もある
                    End Try
            End Select
        Next

        '-------------------------------------------------------------
        ' 標準ボタン
        '-------------------------------------------------------------
        For Each oCmdBarControl In app.CommandBars("Standard").Controls
            ' The listed buttons are made visible, and every other Standard button is deleted
            ' rather than hidden.
            Select Case oCmdBarControl.Id
                Case 3, 2521, 109, 128, 129, 1733 'ズーム、元に戻す、やり直し、オートSUM、オートフィルタ
                    oCmdBarControl.Visible = True
                Case Else
                    oCmdBarControl.Delete(True)
            End Select
        Next

        '-------------------------------------------------------------
        ' 書式列バー
        '-------------------------------------------------------------
        For Each oCmdBarControl In app.CommandBars("Column").Controls
            ' Unlike Standard, the Column and Row menus keep everything except their three listed
            ' Ids, which are deleted.
            Select Case oCmdBarControl.Id
                Case 886, 775, 887 '折り畳み
                    oCmdBarControl.Delete(True)
            End Select
        Next

        '-------------------------------------------------------------
        ' 書式行バー
        '-------------------------------------------------------------
        For Each oCmdBarControl In app.CommandBars("Row").Controls
            Select Case oCmdBarControl.Id
                Case 775, 883, 884 '折り畳み
                    oCmdBarControl.Delete(True)
            End Select
        Next

        '-------------------------------------------------------------
        ' 書式セルバー
        '-------------------------------------------------------------
        For Each oCmdBarControl In app.CommandBars("Cell").Controls
            ' Cell works as an allow list: each listed Case is empty, so those entries stay, and
            ' every other entry is deleted.
            Select Case oCmdBarControl.Id
                Case 21 '切り取り
                Case 19 'コピー
                Case 22 '貼り付け
                Case 3181 '罫線
                Case 292 '塗りつぶし
                Case 3125 '文字の色
                Case 855 '改行
                Case 755 ' セルの書式設定
                Case 295 'オートフィルタ
                Case Else
                    oCmdBarControl.Delete(True)
            End Select
        Next
    End Sub
End Class
