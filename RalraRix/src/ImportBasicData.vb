' Runs a step-by-step wizard that imports basic records from an Excel sheet into one table of the
' chosen account set: goods categories, suppliers, goods, clients or members. The wizard's state
' is which panel is visible. btnNext_Click and btnPrevious_Click test that and move between four
' steps: account set, Excel file, sheet and range, and the column-mapping panel held in
' oPanelCopy. cmbSeleStock chooses that panel along with the target table, code column and
' function ID, which the later steps read from fields. On the last step the mapping combos rename
' the Excel columns and the sheet is checked for blank or repeated codes. Each row whose code is
' not yet in the target table is then copied in, and a single update call saves them.
Imports SystemShare
Public Class ImportBasicData
    Inherits ImeForm
    '' excel选择表名
    Dim sWorkBooksSheetName() As String
    '' share oExcelOperate与excel操作有关
    Dim oExcelOperate As New ExcelOperate
    '' share objmsg 历史信息
    Dim objmsg As New MsgShow
    ''' <summary>
    ''' Runs the select that loads the target table and the final update that saves the imported
    ''' rows.
    ''' </summary>
    Dim oServerData As New ServerData
    '' 存放excel 数据中编码赢得列名
    Dim sExcelCode As String
    ''' <summary>
    ''' Name of the mapped name combo, set by PSetGoodsColName; empty means no name column was
    ''' mapped.
    ''' </summary>
    Dim sExcelName As String
    '' 存放SAccUnitSet.xml中编码赢得列名
    Dim sCodeCopy As String
    '' 定义一个临时的字段
    Dim oPanelCopy As Panel
    '' 存放导入的数据
    Public oImportDataSet As New DataSet
    ''' <summary>
    ''' Copy of the sheet data taken before any column is renamed, used to restore oImportDataSet
    ''' when the uniqueness check fails.
    ''' </summary>
    Public oImportDSCopy As New DataSet
    '' 存放导入时所要更新的表名
    Dim sTableName As String
    '' 将要更新的表的
    Dim oTargetDataSet As New DataSet
    ''' <summary>
    ''' WHERE clause appended to the target select; empty for goods and members.
    ''' </summary>
    Dim sSeleCondition As String
    ''' <summary>
    ''' Set by cmbSeleStock; it picks the select filter and the preset values for new rows, and it
    ''' is passed to the update.
    ''' </summary>
    Dim iFunctionID As Integer
    Private Sub ImportBasicData_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim oSAccUnitSet As New DataSet
        Dim sFilePathAndName As String = System.Windows.Forms.Application.StartupPath & "\SAccUnitSet.xml"
        oSAccUnitSet.ReadXml(sFilePathAndName)
        If Not oSAccUnitSet Is Nothing Then
            If oSAccUnitSet.Tables(0).Rows.Count > 0 Then
                ' The value here, JAccountSetID, is passed as the second argument of both server
                ' calls, so it decides which account set is read and written.
                Me.cmbSeleAccUnit.DataSource = oSAccUnitSet.Tables(0)
                Me.cmbSeleAccUnit.DisplayMember = "JAccountSetName"
                Me.cmbSeleAccUnit.ValueMember = "JAccountSetID"
            End If
        End If

        ' Only the account set panel starts visible; both step buttons work out the current step
        ' purely from which panel is visible.
        Me.pnlSeleAccUnit.Visible = True
        Me.pnlExcelFile.Visible = False
        Me.pnlExcelPara.Visible = False
        Me.pnlMatch.Visible = False
        Me.pnlSup.Visible = False
        Me.pnlEmp.Visible = False
        oPanelCopy = Me.PnlGoodsType
        oPanelCopy.Visible = False
        ' Index 0 starts on goods categories; when this changes the index it raises
        ' SelectedIndexChanged, which fills sCodeCopy, sTableName and iFunctionID.
        Me.cmbSeleStock.SelectedIndex = 0
    End Sub

    Private Sub cmbSeleStock_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbSeleStock.SelectedIndexChanged
        '0	货品分类
        '1	供应商资料
        '2	货品资料
        '3	客户资料 
        '4	会员资料  
        Select Case Me.cmbSeleStock.SelectedIndex
            Case 0
                oPanelCopy = Me.PnlGoodsType
                sCodeCopy = "JClassCode"
                sTableName = "TBasicSort"
                iFunctionID = 30600
                lblTips.Text = ""
            Case 2
                oPanelCopy = Me.pnlMatch
                sCodeCopy = "JGoodsCode"
                sTableName = "TGoods"
                iFunctionID = 30900
                lblTips.Text = "为确保数据完整,在导入商品资料前,请确定相关的商品分类资料和供应商资料已导入"
            ' Suppliers and clients share the TSupClient table and mapping panel and differ only
            ' by iFunctionID, which also filters the select and is written into JFunctionID of
            ' each new row.
            Case 1, 3
                If Me.cmbSeleStock.SelectedIndex = 1 Then
                    iFunctionID = 30800
                Else
                    iFunctionID = 30700
                End If
                oPanelCopy = Me.pnlSup
                sCodeCopy = "JSupClientCode"
                sTableName = "TSupClient"
                lblTips.Text = ""
            Case 4
                '31201
                iFunctionID = 31201
                oPanelCopy = Me.pnlEmp
                sCodeCopy = "JEmpCode"
                sTableName = "TMembercard"
                lblTips.Text = ""
        End Select
    End Sub
    '' 设置excel路径
    Private Sub btnBrowse_Click_(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        ' Only .xls files are offered.
        Me.ofdExcel.Filter = "Excel files (*.xls)|*.xls"
        If Me.ofdExcel.ShowDialog = DialogResult.OK Then
            Me.txtExcelPathAndName.Text = Me.ofdExcel.FileName
        End If
    End Sub

    ''' <summary>
    ''' Panels are tested in a fixed order, with the mapping panel before pnlExcelPara; from the
    ''' mapping panel the user goes back to the parameters page, not the file page.
    ''' </summary>
    Private Sub btnPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrevious.Click
        '上一步处理
        '选择账套 选择Excel 输入参数 匹配 货品分类 供应商 货品资料 客户资料 会员资料
        If Me.pnlSeleAccUnit.Visible Then
            Return
        ElseIf Me.pnlExcelFile.Visible Then
            '换到账套
            Me.pnlExcelFile.Visible = False
            Me.pnlSeleAccUnit.Visible = True
            Me.lblMsg.Text = "请选择账套"

        ElseIf Me.oPanelCopy.Visible Then
            Me.oPanelCopy.Visible = False
            Me.pnlExcelPara.Visible = True
            Me.pnlExcelFile.Visible = False
            Me.lblMsg.Text = "请填写导入数据参数"
        ElseIf Me.pnlExcelPara.Visible Then
            '换到Excel file
            Me.pnlExcelPara.Visible = False
            Me.pnlExcelFile.Visible = True
            Me.oPanelCopy.Visible = False
            Me.lblMsg.Text = "请选择Excel文件："
        Else

        End If

    End Sub

    ''' <summary>
    ''' Each branch validates the current page before hiding it; the last branch runs the import
    ''' instead of showing another page.
    ''' </summary>
    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        Dim sStartToEnd As String
        If Me.pnlSeleAccUnit.Visible Then
            '选择Excel file
            Me.pnlExcelFile.Visible = True
            Me.pnlSeleAccUnit.Visible = False
            Me.lblMsg.Text = "请选择Excel文件"
        ElseIf Me.pnlExcelFile.Visible Then
            '获取Excel里所有的workbook name'
            '判断文件是否存在
            '60381	文件路劲不存在，请检查!
            '60382	请填写[工作表名称与数据所在区域]!

            If Trim(Me.txtExcelPathAndName.Text) = "" Then
                objmsg.PMsgIDFromXml(60060)
                Return

            End If
            If System.IO.File.Exists(Trim(Me.txtExcelPathAndName.Text)) = False Then
                objmsg.PMsgIDFromXml(60381)
                Return
            End If
            ' A Nothing or empty list of sheet names is reported with the same message as a
            ' missing file.
            sWorkBooksSheetName = oExcelOperate.PGetWholeSheetName(Trim(Me.txtExcelPathAndName.Text))
            If sWorkBooksSheetName Is Nothing Then
                objmsg.PMsgIDFromXml(60381)
                Return
            ElseIf sWorkBooksSheetName.Length = 0 Then
                objmsg.PMsgIDFromXml(60381)
                Return
            Else
                Me.cmbSheetName.Items.Clear()
                ' The sheet list is rebuilt on each visit, so choosing another file does not leave
                ' old sheet names.
                Me.cmbSheetName.Items.AddRange(sWorkBooksSheetName)
                Me.cmbSheetName.SelectedIndex = 0

                Me.pnlExcelFile.Visible = False
                Me.pnlExcelPara.Visible = True
                Me.oPanelCopy.Visible = False
                Me.lblMsg.Text = "请填写导入数据参数"
                Me.txtStartToEnd.Focus()
            End If

            '放到panel中
        ElseIf Me.pnlExcelPara.Visible Then
            If Me.txtStartToEnd.Text = "" Then
                objmsg.PMsgIDFromXml(60382)
                Me.txtStartToEnd.Focus()
                Return
            End If
            sStartToEnd = Trim(Me.txtStartToEnd.Text)
            ' A full-width colon becomes an ASCII one, so a range typed as A1：D20 is passed as
            ' A1:D20.
            sStartToEnd = Replace(sStartToEnd, "：", ":")
            oImportDataSet = oExcelOperate.PImportDataFromExcel2(Me.cmbSheetName.SelectedItem, sStartToEnd, Trim(Me.txtExcelPathAndName.Text))
            If oImportDataSet Is Nothing Then
                '60384	Excel里的数据与所填区域不相符, 请检查你的Excel数据或填写的区域信息!
                objmsg.PMsgIDFromXml(60384)

                Return
            End If
            If oImportDataSet.Tables.Count = 0 Then
                '60385	从Excel里没有获取到合适的数据，请检查你的Excel数据区域是否合适!
                objmsg.PMsgIDFromXml(60385)

                Return
            End If
            If oImportDataSet.Tables(0).Rows.Count = 0 Then
                '60385	从Excel里没有获取到合适的数据，请检查你的Excel数据区域是否合适!
                objmsg.PMsgIDFromXml(60385)
                Return
            End If
            ' The copy is taken before PGetSeleColumnName renames columns, so a failed check on
            ' the mapping page can bring back the Excel column names.
            oImportDSCopy = oImportDataSet.Copy
            ' Fills the combos of oPanelCopy, so the mapping panel must already have been chosen
            ' through cmbSeleStock.
            PAddItemByColName()

            Me.pnlExcelPara.Visible = False
            Me.oPanelCopy.Visible = True
            Me.pnlExcelFile.Visible = False
            Me.lblMsg.Text = "请选择匹配字段"
        ElseIf Me.oPanelCopy.Visible Then
            '判断excel数据中添加列 若相同则不操作
            If Not PSetGoodsColName() Then
                '返回有相同的字段  60386	请选择正确的Excel选择匹配字段，其中只能有一个为无!
                objmsg.PMsgIDFromXml(60386)
                Return
            ElseIf sExcelCode = "" Or sExcelName = "" Then
                '60464	请对应excel与系统的编码与名称字段，不能只对应其中某一个字段
                objmsg.PMsgIDFromXml(60464)
                Return
            End If
            ' Renaming has to come before PExcelUnique, which reads the code and name columns by
            ' the combo names stored in sExcelCode and sExcelName.
            Me.PGetSeleColumnName()
            If Not PExcelUnique() Then
                ' The columns were already renamed, so the copy is restored to let the user change
                ' the mapping and try again.
                oImportDataSet = oImportDSCopy.Copy
                Return
            End If

            '进行数据匹配
            PImputDataOperate()

        End If

    End Sub
    ''' <summary>
    ''' Loads the target table, appends a new row for each sheet row whose code is not already
    ''' present, saves through PUpdateImportBasicData and reports the outcome; rows whose code
    ''' already exists are skipped.
    ''' </summary>
    Private Sub PImputDataOperate()
        Dim oExistRows() As DataRow
        Dim i As Integer
        '-60385	从Excel里没有获取到合适的数据，请检查你的Excel数据区域是否合适!
        If Me.oImportDataSet.Tables(0).Rows.Count = 0 Then
            i = -60385
        Else
            Dim oStatusForm As StatusForm = Nothing
            Try
                '现实执行状态
                oStatusForm = New StatusForm
                oStatusForm.Show("正在导入数据......", Nothing)
                Cursor.Current = Cursors.WaitCursor
                '一个字段的排序
                Dim oColClassCode1 As DataColumn
                '第二个字段的茹先
                Dim oColSupClientCode1 As DataColumn
                '将导入的数据放入新的dataset内
                '设置TBasicSort表的查询条件
                Select Case iFunctionID
                    '30600	货品分类
                    '30700	客户资料 
                    '30800	供应商资料
                    '30900	货品资料
                    Case 30900
                        Me.sSeleCondition = ""
                    Case 30800
                        Me.sSeleCondition = " Where JFunctionID=30800"
                    Case 30700
                        Me.sSeleCondition = " Where JFunctionID=30700"
                    Case 31201
                        Me.sSeleCondition = ""
                    Case 30600
                        Me.sSeleCondition = " Where JFunctionID=30600"
                End Select

                oImportDataSet.Tables(0).TableName = sTableName
                ' Fetches every current row of the target table, narrowed by function ID for the
                ' shared tables; this data is both the duplicate reference and the table that new
                ' rows join.
                oTargetDataSet = oServerData.PRunSelectCmd("Select * from " & sTableName & Me.sSeleCondition, Me.cmbSeleAccUnit.SelectedValue)
                If Not Me.cmbSeleStock.SelectedIndex = 2 Then
                    GoTo L_Deal
                End If
                ' Only the goods import (index 2) gets these two extra columns; a DataColumn built
                ' from a name alone holds strings, so PSetRowToRow trims values into them.
                oColClassCode1 = New DataColumn("JClassCode1")
                oTargetDataSet.Tables(0).Columns.Add(oColClassCode1)
                oColSupClientCode1 = New DataColumn("JSupClientCode1")
                oTargetDataSet.Tables(0).Columns.Add(oColSupClientCode1)
L_Deal:

                ' Defaults must be set before PSetRowToRow calls NewRow, so columns the mapping
                ' leaves out start at 0, an empty string or the current time.
                PSetColDefaultValue()

                '循环导入其中的 Excel数据
                '判断是否查询到的
                '查询对目标数据库中不匹配的行
                For i = 0 To oImportDataSet.Tables(0).Rows.Count - 1

                    ' Reads the sheet value by sCodeCopy, which works because the code column was
                    ' renamed after its combo. Quotes are doubled for the filter, so O'Neil is
                    ' searched as 'O''Neil'.
                    oExistRows = Me.oTargetDataSet.Tables(0).Select(sCodeCopy & "='" & Replace(oImportDataSet.Tables(0).Rows(i)(sCodeCopy).ToString, "'", "''") & "'")
                    If oExistRows.Length = 0 Then
                        '不存在 相同的编码信息
                        PSetRowToRow(oImportDataSet.Tables(0).Rows(i))
                    End If

                Next
                ' A positive result shows message 60461; any other value is itself used as the
                ' message ID.
                i = oServerData.PUpdateImportBasicData(oTargetDataSet, iFunctionID, Me.cmbSeleAccUnit.SelectedValue)
            Catch ex As Exception
                ' Any exception in the import becomes message ID -25037.
                i = -25037
            Finally
                If Not oStatusForm Is Nothing Then
                    oStatusForm.Close()
                End If
                Cursor.Current = Cursors.Default
                ' The form closes in Finally on success or failure, so the result message below
                ' appears after the wizard has closed.
                Me.Close()
            End Try
        End If
        If i > 0 Then
            '完 成 导 入 ，其中有部分编号重复，不能导入，请检查你的数据!
            objmsg.PMsgIDFromXml(60461)
        Else
            objmsg.PMsgIDFromXml(i)

        End If

    End Sub
    '不需要有编号的设置
    Private Sub PSetRowToRow(ByVal oSourceRow As DataRow)
        ' Builds one target row: fixed values for the function ID first, then each mapped sheet
        ' value converted to the target column's type; unmapped columns keep the defaults from
        ' PSetColDefaultValue.
        Dim oTargetRow As DataRow = Me.oTargetDataSet.Tables(0).NewRow
        Dim oControl As Control
        Dim sTargetColName As String
        Dim oCBX As ComboBox
        '暂不设置编码
        Select Case Me.iFunctionID
            '30600	货品分类
            '30700	客户资料 
            '30800	供应商资料
            '30900	货品资料
            Case 30900
                ' These presets are overwritten when a combo maps the same column.
                oTargetRow("JSupClientID") = 0

            Case 30800
                oTargetRow("JDeptID") = 1
                oTargetRow("JFunctionID") = 30800
            Case 30700
                oTargetRow("JDeptID") = 1
                oTargetRow("JFunctionID") = 30700
                '31201	会员资料
            Case 31201
                oTargetRow("JDeptID") = 1
            Case 30600
                oTargetRow("JFunctionID") = 30600


        End Select
        For Each oControl In Me.oPanelCopy.Controls
            If oControl.GetType Is GetType(System.Windows.Forms.ComboBox) Then
                oCBX = oControl
                ' Index 0 is 无 (not mapped), so that column keeps its preset or default.
                If oCBX.SelectedIndex > 0 Then
                    '若名相同则用名
                    If Me.oTargetDataSet.Tables(0).Columns.Contains(oCBX.Name) Then
                        sTargetColName = oCBX.Name
                    Else
                        ' With no target column of the combo's name, the last character is
                        ' dropped, so a combo named ABC2 writes to ABC.
                        sTargetColName = Microsoft.VisualBasic.Left(oCBX.Name, Len(oCBX.Name) - 1)
                    End If
                    ' The sheet column carries the combo's name after PGetSeleColumnName; an empty
                    ' cell is skipped and leaves the default.
                    If Not IsDBNull(oSourceRow(oCBX.Name)) Then

                        Dim sColTypeName As String = oTargetDataSet.Tables(0).Columns(sTargetColName).DataType.Name
                        If sColTypeName = "Decimal" Then
                            ' Val reads the leading number, so 12.5kg gives 12.5 and text with no
                            ' number gives 0.
                            oTargetRow(sTargetColName) = CDec(Val(oSourceRow(oCBX.Name)))
                        ElseIf sColTypeName = "Int32" Or sColTypeName = "Boolean" Then
                            ' Boolean columns go through CInt as well, so 1 stays 1 and text such
                            ' as yes gives 0.
                            oTargetRow(sTargetColName) = CInt(Val(oSourceRow(oCBX.Name)))
                        ElseIf sColTypeName = "String" Then
                            oTargetRow(sTargetColName) = Trim(oSourceRow(oCBX.Name))
                        ElseIf sColTypeName = "DateTime" Then
                            ' Only real date cells are copied; a date typed as text keeps the
                            ' current-time default. Formatting drops the time, so the stored value
                            ' starts at midnight.
                            If oSourceRow(oCBX.Name).GetType.ToString = "System.DateTime" Then
                                oTargetRow(sTargetColName) = Format(oSourceRow(oCBX.Name), "yyyy-MM-dd")
                            End If
                        ElseIf sColTypeName = "Byte[]" Then
                            oTargetRow(sTargetColName) = System.DBNull.Value
                        End If
                    End If
                End If
            End If
        Next
        oTargetDataSet.Tables(0).Rows.Add(oTargetRow)
    End Sub
    '' 添加列名
    Private Sub PAddItemByColName()
        Dim oControl As Control
        Dim oCBX As ComboBox
        For Each oControl In Me.oPanelCopy.Controls
            If oControl.GetType Is GetType(Windows.Forms.ComboBox) Then
                oCBX = oControl
                oCBX.Items.Clear()
                ' Index 0 is 无 and index k is sheet column k-1; with columns Code and Name, index
                ' 2 means Name.
                oCBX.Items.Add("无")
                Dim oImportDataColumn As DataColumn
                For Each oImportDataColumn In Me.oImportDataSet.Tables(0).Columns
                    oCBX.Items.Add(oImportDataColumn.ColumnName)
                Next
                oCBX.SelectedIndex = 0
            End If
        Next
    End Sub 'PAddItemByColName

    ''' <summary>
    ''' Returns False when two combos point at the same sheet column; because every combo lists the
    ''' same columns, equal SelectedIndex values mean the same column.
    ''' </summary>
    Private Function PSetGoodsColName() As Boolean
        Dim oControl As Control
        Dim oCBX As ComboBox
        Dim oArrSeleColumn As New ArrayList
        Dim i As Integer
        PSetGoodsColName = True
        ' Cleared on each call, so a mapping removed since the last attempt is not kept.
        sExcelCode = ""
        sExcelName = ""
        For Each oControl In Me.oPanelCopy.Controls
            If oControl.GetType Is GetType(ComboBox) Then
                oCBX = oControl
                If oCBX.SelectedIndex > 0 Then
                    Select Case oCBX.Name
                        Case "JGoodsCode", "JSupClientCode", "JEmpCode", "JClassCode"
                            sExcelCode = oCBX.Name
                        Case "JGoodsName", "JSupClientName", "JEmpName", "JClassName"
                            sExcelName = oCBX.Name
                    End Select
                    oArrSeleColumn.Add(oCBX.SelectedIndex)
                End If
            End If
        Next
        ' Pairwise check: with selected indexes 2, 3 and 2, the first and third match and the
        ' function returns False.
        For i = 0 To oArrSeleColumn.Count - 1
            For j As Integer = i + 1 To oArrSeleColumn.Count - 1
                If oArrSeleColumn.Item(i) = oArrSeleColumn.Item(j) And oArrSeleColumn.Item(i) <> 0 Then
                    Return False
                End If

            Next
        Next
        Return PSetGoodsColName
    End Function
    ''' <summary>
    ''' Fails on the first row whose code or name is null or blank, or whose code occurs more than
    ''' once in the sheet, showing the reason before returning False.
    ''' </summary>
    Private Function PExcelUnique() As Boolean
        PExcelUnique = True
        Dim i As Integer
        Dim oExcelCode As Object
        Dim oDataRow() As DataRow
        Dim ex As Exception
        Dim oExcelName As Object
        Try
            For i = 0 To Me.oImportDataSet.Tables(0).Rows.Count - 1
                oExcelCode = Me.oImportDataSet.Tables(0).Rows(i)(sExcelCode)
                oExcelName = Me.oImportDataSet.Tables(0).Rows(i)(sExcelName)
                If oExcelCode Is System.DBNull.Value Or oExcelName Is System.DBNull.Value Then
                    objmsg.PMsgIDFromXml(60462)
                    Return False
                End If
                If Trim(oExcelCode) = "" Or Trim(oExcelName) = "" Then
                    objmsg.PMsgIDFromXml(60462)
                    Return False
                End If
                ' Counts rows with the same code: two rows coded A01 both match, giving Length 2,
                ' so the check stops there.
                oDataRow = Me.oImportDataSet.Tables(0).Select(sExcelCode & "='" & Replace(oExcelCode.ToString, "'", "''") & "'")
                If oDataRow.Length > 1 Then
                    MsgBox("编码[" & oExcelCode & "]重复,请检查!", MsgBoxStyle.Information, "提示")
                    Return False
                End If
            Next
        Catch ex
            '60463	Excel数据可能有问题，请检查你的Excel数据是否合法
            objmsg.PMsgIDFromXml(60463)
            Return False
        End Try

    End Function

    '' 获取选中的列名
    Private Sub PGetSeleColumnName()
        ' Renames each mapped sheet column to its combo's name, so later code reads sheet values
        ' by target field names; columns left on 无 keep their Excel names.
        Dim oControl As Control
        Dim oCBX As ComboBox
        For Each oControl In Me.oPanelCopy.Controls
            If oControl.GetType Is GetType(System.Windows.Forms.ComboBox) Then
                oCBX = oControl
                If oCBX.SelectedIndex > 0 Then
                    If Me.oImportDataSet.Tables(0).Columns.Contains(oCBX.Text) Then
                        Me.oImportDataSet.Tables(0).Columns(oCBX.Text).ColumnName = oCBX.Name
                    End If
                End If
            End If
        Next
    End Sub

    '' 设置列的默认值
    Private Sub PSetColDefaultValue()
        ' Gives each target column a type-based default so NewRow yields complete rows; columns of
        ' other types and JID get no default here.
        Dim oColumn As DataColumn
        Dim sTypeName As String
        For Each oColumn In Me.oTargetDataSet.Tables(0).Columns
            If oColumn.ColumnName = "JID" Then
                GoTo L_Continue
            End If
            sTypeName = oColumn.DataType.Name
            If sTypeName = "Decimal" Or sTypeName = "Int32" Or sTypeName = "Boolean" Then
                oColumn.DefaultValue = 0
            ElseIf sTypeName = "String" Then
                oColumn.DefaultValue = ""
            ElseIf sTypeName = "DateTime" Then
                ' Now is read once here, so every row added in this import gets the same timestamp
                ' in unmapped date columns.
                oColumn.DefaultValue = Now
            ElseIf sTypeName = "Byte[]" Then
                oColumn.DefaultValue = System.DBNull.Value
            End If
L_Continue:
        Next
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

End Class
