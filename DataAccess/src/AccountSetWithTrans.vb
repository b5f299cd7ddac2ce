' Seeds two configuration tables by building literal T-SQL insert batches and handing each batch
' to PRunTransCmd. PInsTUserReportGridValue10 writes a fixed part of the grid layout for JBillID
' 2: the content of rows 28 to 30, then a height entry for every row and a width entry for every
' column. PAddRowInCustomDeskstop first reads every JID and JIdentityID from VUserAndGroup through
' PSelectDSWithTrans. For each entry whose identity has item lists, it then writes one batch of
' TCustomDeskstop rows. The two routines share no state, and neither depends on the other having
' run.
Option Explicit On

Imports System.Data.SqlClient

Partial Public Class AccountSet
    ''' <summary>
    ''' Each TUserReportGrid row takes one of three shapes, told apart by JFunctionID. A value of 0
    ''' is a cell, with content in JFormulatext and JDispText left empty. A value of 1 sets a row
    ''' height, with JColID 0 and the height in JHeight. A value of 2 sets a column width, with
    ''' JRowID 0 and the width in JWidth. Nothing is deleted or checked first, so running this again
    ''' inserts the same rows a second time.
    ''' </summary>
    Private Sub PInsTUserReportGridValue10()
        ' Each batch is one string of insert statements separated only by spaces, which T-SQL
        ' accepts as a single multi-statement batch.
        Dim strCmd As String = ""
        ' First batch: cells in columns 2 to 5 of rows 28, 29 and 30, followed by row-height
        ' entries for rows 1 to 12. Row 29 holds only style names and its column-3 text, so it
        ' stays blank. Row 30 computes column 4 as =PPlus(D27)-PPlus(D28), and column 5 the same
        ' way from E27 and E28, so it depends on the cells in rows 27 and 28 of the same column.
        strCmd = "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
        " values (2,28,2,'','　减：所得税','C11212',0,0,0)" & _
        " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
        " values (2,28,3,'','23','C11111',0,0,0)" & _
        " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
        " values (2,28,4,'','=PFS(5701,-1,@Y,@M,@Y,@M,0)','C11111',0,0,0)" & _
        " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
        " values (2,28,5,'','=PNFS(5701,-1,@Y,0)','C11122',0,0,0)" & _
        " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
        " values (2,29,2,'','','C11212',0,0,0)" & _
        " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
        " values (2,29,3,'','24','C11111',0,0,0)" & _
        " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
        " values (2,29,4,'','','C11111',0,0,0)" & _
        " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
        " values (2,29,5,'','','C11122',0,0,0)" & _
        " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
        " values (2,30,2,'','五、净利润','C12212',0,0,0)" & _
        " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
        " values (2,30,3,'','25','C12112',0,0,0)" & _
        " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
        " values (2,30,4,'','=PPlus(D27)-PPlus(D28)','C12112',0,0,0)" & _
        " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
        " values (2,30,5,'','=PPlus(E27)-PPlus(E28)','C12122',0,0,0)" & _
        " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
        " values (2,1,0,'','','',0,20,1)" & _
        " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
        " values (2,2,0,'','','',0,20,1)" & _
        " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
        " values (2,3,0,'','','',0,20,1)" & _
        " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
        " values (2,4,0,'','','',0,20,1)" & _
        " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
        " values (2,5,0,'','','',0,32,1)" & _
        " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
        " values (2,6,0,'','','',0,32,1)" & _
        " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
        " values (2,7,0,'','','',0,32,1)" & _
        " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
        " values (2,8,0,'','','',0,32,1)" & _
        " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
        " values (2,9,0,'','','',0,32,1)" & _
        " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
        " values (2,10,0,'','','',0,32,1)" & _
        " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
        " values (2,11,0,'','','',0,32,1)" & _
        " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
        " values (2,12,0,'','','',0,32,1) "
        ' The first batch is sent before the second is built. If the second batch fails, whether
        ' these rows survive depends on PRunTransCmd.
        Me.PRunTransCmd(strCmd)

        ' Second batch: row heights for rows 13 to 32, then column widths for columns 1 to 6.
        ' Heights are 20 for rows 1 to 4 and 31 to 32, and 32 for rows 5 to 30, so the rows total
        ' 6×20 + 26×32 = 952. The widths 44+220+40+160+160+100 add up to 724.
        strCmd = "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
        " values (2,13,0,'','','',0,32,1)" & _
        " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
        " values (2,14,0,'','','',0,32,1)" & _
        " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
        " values (2,15,0,'','','',0,32,1)" & _
        " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
        " values (2,16,0,'','','',0,32,1)" & _
        " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
        " values (2,17,0,'','','',0,32,1)" & _
        " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
        " values (2,18,0,'','','',0,32,1)" & _
        " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
        " values (2,19,0,'','','',0,32,1)" & _
        " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
        " values (2,20,0,'','','',0,32,1)" & _
        " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
        " values (2,21,0,'','','',0,32,1)" & _
        " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
        " values (2,22,0,'','','',0,32,1)" & _
        " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
        " values (2,23,0,'','','',0,32,1)" & _
        " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
        " values (2,24,0,'','','',0,32,1)" & _
        " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
        " values (2,25,0,'','','',0,32,1)" & _
        " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
        " values (2,26,0,'','','',0,32,1)" & _
        " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
        " values (2,27,0,'','','',0,32,1)" & _
        " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
        " values (2,28,0,'','','',0,32,1)" & _
        " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
        " values (2,29,0,'','','',0,32,1)" & _
        " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
        " values (2,30,0,'','','',0,32,1)" & _
        " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
        " values (2,31,0,'','','',0,20,1)" & _
        " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
        " values (2,32,0,'','','',0,20,1)" & _
        " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
        " values (2,0,1,'','','',44,0,2)" & _
        " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
        " values (2,0,2,'','','',220,0,2)" & _
        " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
        " values (2,0,3,'','','',40,0,2)" & _
        " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
        " values (2,0,4,'','','',160,0,2)" & _
        " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
        " values (2,0,5,'','','',160,0,2)" & _
        " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
        " values (2,0,6,'','','',100,0,2) "
        ' Sends the second batch, which completes the row and column sizing that the first batch
        ' began.
        Me.PRunTransCmd(strCmd)

    End Sub

    ''' <summary>
    ''' Gives each entry of VUserAndGroup with a listed identity a starter dashboard: balance-sheet items in section
    ''' 1, profit items in section 2 and voucher items in section 3. The item lists are picked
    ''' by JIdentityID.
    ''' </summary>
    Private Sub PAddRowInCustomDeskstop()

        ' Holds every JID and JIdentityID from VUserAndGroup, because the third argument "" passed
        ' to PSelectDSWithTrans applies no filter.
        Dim dsResult As DataSet
        Dim drCurrent As DataRow
        Dim strCmd As String
        Dim iIndex As Integer
        ' These arrays live outside the loop but are reassigned in every matched case. Unmatched
        ' identities skip ahead with Continue For, so a list left over from an earlier entry is
        ' never reused.
        Dim iColID() As Integer = Nothing
        Dim iColID2() As Integer = Nothing
        Dim iColID3() As Integer = Nothing

        dsResult = Me.PSelectDSWithTrans("VUserAndGroup", _
                               " JID,JIdentityID ", "")
        ' When PSelectDSWithTrans returns Nothing, the method writes nothing. Only the first table
        ' of the DataSet is read.
        If dsResult Is Nothing = False Then
            For Each drCurrent In dsResult.Tables(0).Rows
                ' Reset for each entry, so every PRunTransCmd call carries only that entry's rows.
                strCmd = ""
                ' A null JIdentityID would make Convert.ToInt32 throw, and that stops the loop for
                ' all remaining entries.
                Select Case Convert.ToInt32(drCurrent("JIdentityID"))
                    ' Identities 1 and 2 share the same lists, which yields 14 + 10 + 7 = 31
                    ' inserts per entry.
                    Case 1, 2
                        '资产负债表
                        iColID = New Integer() {1301, 1302, 1303, 1101, 1299, 1201, 1199, 1501, 1502, 1206, 1106, 1507, 1508, 1505}

                        '利   润    表
                        iColID2 = New Integer() {30100, 31200, 30200, 30900, 30700, 30800, 30710, 30300, 30610, 31201}

                        '记账凭证表
                        iColID3 = New Integer() {61507, 61601, 61103, 61517, 61204, 61208, 61805}

                    ' 5 + 10 + 6 = 21 inserts. The section-2 list is the same one used for
                    ' identities 1, 2 and 4.
                    Case 3
                        '资产负债表
                        iColID = New Integer() {1309, 1302, 1201, 1199, 1502}

                        '利   润    表
                        iColID2 = New Integer() {30100, 31200, 30200, 30900, 30700, 30800, 30710, 30300, 30610, 31201}

                        '记账凭证表
                        iColID3 = New Integer() {61517, 61204, 61208, 61516, 61206, 61805}

                    ' 5 + 10 + 7 = 22 inserts.
                    Case 4
                        '资产负债表
                        iColID = New Integer() {1311, 1301, 1101, 1299, 1501}

                        '利   润    表
                        iColID2 = New Integer() {30100, 31200, 30200, 30900, 30700, 30800, 30710, 30300, 30610, 31201}

                        '记账凭证表
                        iColID3 = New Integer() {61507, 61601, 61103, 61104, 61506, 61510, 61805}

                    ' Shortest section-2 list, a single item, giving 5 + 1 + 4 = 10 inserts.
                    Case 8
                        '资产负债表
                        iColID = New Integer() {1501, 1502, 1505, 1503, 1504}

                        '利   润    表
                        iColID2 = New Integer() {30710}

                        '记账凭证表
                        iColID3 = New Integer() {61504, 61503, 61501, 61502}

                    ' 5 + 1 + 3 = 9 inserts, the fewest of any identity.
                    Case 9
                        '资产负债表
                        iColID = New Integer() {1303, 1106, 1507, 1201, 1199}

                        '利   润    表
                        iColID2 = New Integer() {30700}

                        '记账凭证表
                        iColID3 = New Integer() {61204, 61208, 61206}

                    ' Without this skip, the loops below would use arrays that are still Nothing
                    ' on the first pass, or a previous entry's lists on later passes.
                    Case Else
                        ' No item lists for this identity; the entry gets no dashboard rows.
                        Continue For

                End Select

                ' Section 1 rows. Each value list is (JID, section, item ID, position), with
                ' position running from 1 in array order. For example, JID 7 with identity 8
                ' starts with (7,1,1501,1), then (7,1,1502,2).
                For iIndex = 0 To iColID.Length - 1
                    ' No column list is given, so the four values must match the column order of
                    ' TCustomDeskstop. Statements are joined without any separator, which T-SQL
                    ' still parses as separate inserts.
                    strCmd = strCmd & "insert into TCustomDeskstop values(" & _
                    drCurrent("JID") & ",1," & iColID(iIndex) & "," & iIndex + 1 & " )"
                Next

                ' Section 2 rows. Positions restart at 1, so position is unique only within a
                ' single section.
                For iIndex = 0 To iColID2.Length - 1
                    ' The same positional four-value layout as section 1, with the section fixed
                    ' at 2.
                    strCmd = strCmd & "insert into TCustomDeskstop values(" & _
                    drCurrent("JID") & ",2," & iColID2(iIndex) & "," & iIndex + 1 & " )"
                Next

                ' Section 3 rows. Positions again restart at 1.
                For iIndex = 0 To iColID3.Length - 1
                    ' The section is fixed at 3, and the item IDs come from the third array.
                    strCmd = strCmd & "insert into TCustomDeskstop values(" & _
                    drCurrent("JID") & ",3," & iColID3(iIndex) & "," & iIndex + 1 & " )"
                Next

                ' Sends one batch per entry. Nothing checks for rows that already exist, so a
                ' second run adds them again.
                Me.PRunTransCmd(strCmd)

            Next

        End If
    End Sub

End Class
