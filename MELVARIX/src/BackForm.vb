' Builds a desktop screen with three per-user areas: function shortcuts (custom type 1), data
' shortcuts (type 2) and a report list in a flex grid (type 3). For each type,
' PGetShowDesktopPopedom picks candidate function IDs from the registration code's last digit and
' the industry ID, and PPopedomControl reduces them to the permitted ones as a comma-joined
' string. The loaders query TCustomDesksTop for the user's rows limited to those IDs, fill display
' names from the fixed-info XML, compute positions in PMenuOrientation and build the panels in
' PSetDeskTopMenu. Clicking a shortcut or double-clicking a report row hands its function ID to
' the MDI form's peventinterface. The splitters rebuild a shortcut area only when its column count
' changes.
Imports ClientShare
Imports SystemShare
Imports UserManage
Imports C1.Win.C1FlexGrid
Imports System.Xml
Imports System.IO
Imports System.Text
Imports System.Data.SqlClient
Imports System.Reflection

''' <summary>
''' Callers must set oGetMDIForm, oMsgExchangeForm and oPopedomForm before the form loads, because
''' Load and the permission filter call into them through late binding.
''' </summary>
Public Class BackForm
    Inherits ImeForm

    ''' <summary>
    ''' Typed as Object, so calls such as PMsgInfrom, peventinterface and PMyInvokeMethod are
    ''' resolved at run time and fail only when reached.
    ''' </summary>
    Public oGetMDIForm, oMsgExchangeForm As Object
    Public iParentGroupID As Integer
    ''' <summary>
    ''' Supplies iUserID, which filters every desktop query and is handed to the setup dialog.
    ''' </summary>
    Dim ClientPara As ClientDataManage.ClientPara
    Dim objSystemLogic As New SystemShare.SystemLogic

    Dim iCustomType As Integer
    ''' <summary>
    ''' Each variable gets its own empty DataSet here. The loaders replace the last three with query
    ''' results, while oFixInfoDS maps function IDs (JID) to display names.
    ''' </summary>
    Dim oFixInfoDS, oDeskTopDataDS, oDeskTopMenuDS, oDeskTopReportDS As New DataSet

    Friend WithEvents pnlMenu As Panel
    Friend WithEvents lblMenu As Label
    Friend WithEvents ptbMenu As PictureBox
    ''' <summary>
    ''' iIsMoved is 1 only during a splitter-driven relayout, so PMenuOrientation skips re-adding
    ''' the position columns the table already has. The two sizes hold the panel currently being
    ''' laid out.
    ''' </summary>
    Dim iIsMoved, iThisPnlWidth, iThisPnlHeight As Integer
    ''' <summary>
    ''' iXCount1 and iXCount2 keep the column count last used for areas 1 and 2, which the splitter
    ''' handlers compare against. iXCount0 is the count for the current pass and iYCount is its row
    ''' count.
    ''' </summary>
    Dim iXCount0, iXCount1, iXCount2, iYCount As Integer
    ''' <summary>
    ''' Read after the setup dialog closes, and that dialog is given this form as oBackForm. A value
    ''' above zero makes the button handler reload its area and reset this to 0.
    ''' </summary>
    Public iSaved As Integer
    ''' <summary>
    ''' True after a successful load, and false once btnClose has collapsed the message area.
    ''' </summary>
    Public bMsgFormShow As Boolean

    ''' <summary>
    ''' Horizontal and vertical gaps between shortcut panels. The first pair is for area 1 and the
    ''' second pair for area 2, both chosen by screen size in PMenuOrientation.
    ''' </summary>
    Dim iXPoint, iYPoint As Integer
    Dim iXPoint2, iYPoint2 As Integer
    ''' <summary>
    ''' Offsets added to every computed panel position. Both are zero, so the layout starts at the
    ''' panel's corner.
    ''' </summary>
    Dim iXStartPosition As Integer = 0
    Dim iYStartPosition As Integer = 0

    ''' <summary>
    ''' Tens part of SystemPara.iVerID. The value 6 selects the alternative lists for area 2.
    ''' </summary>
    Dim iIndustryID As Integer
    ''' <summary>
    ''' Last digit of the registration code. Only 3, 5 and 8 select candidate lists.
    ''' </summary>
    Public iVersionID As Integer
    ''' <summary>
    ''' iCurrentArray first holds the candidate IDs and then, after PPopedomControl, only the
    ''' permitted ones. sCurrentArray is the same permitted set joined by commas, or Nothing when
    ''' none passed.
    ''' </summary>
    Dim iCurrentArray() As Integer
    Dim sCurrentArray As String

    ''' <summary>
    ''' PPassByPopedom is called on it once per candidate ID, and it is also passed on to the setup
    ''' dialog.
    ''' </summary>
    Public oPopedomForm As Object

    Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

#Region "  画面加载  "
    ''' <summary>
    ''' The order matters: oFixInfoDS must be loaded before the loaders, because PGetClassName reads
    ''' it, and the panel sizes must be set first, because PMenuOrientation reads the panel widths.
    ''' Any exception skips every remaining step without notice.
    ''' </summary>
    Public Sub BackForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If SystemPara.bServerTry = True Then lblEdition.Visible = True

        Try
            oFixInfoDS = ClientLogic.PSelectFromHostXml("CFixInfo.XML", "")
            Dim lwidth As Integer = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width
            Dim lHeight As Integer = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height
            ' The test needs both dimensions above the limit. A 1024x768 screen takes the first
            ' branch with 33% side panels, while 800x600 falls to the second because 800 > 800 is
            ' false.
            If lwidth > 800 And lHeight > 600 Then
                pnl3TopRightRight.Width = CInt(pnl0BasicFill.Width * 0.33)
                pnl3BottomRightRight.Width = CInt(pnl0BasicFill.Width * 0.33)
                pnl2BottomBottom.Height = CInt(pnl0BasicFill.Height * 0.33)
                flgReport.Cols.MinSize = 25
            Else
                pnl3TopRightRight.Width = CInt(pnl0BasicFill.Width * 0.34)
                pnl3BottomRightRight.Width = CInt(pnl0BasicFill.Width * 0.34)
                ' Example: a fill height of 500 gives 500 * 0.38 - 8 = 182.
                pnl2BottomBottom.Height = CInt(pnl0BasicFill.Height * 0.38 - 8)
                flgReport.Cols.MinSize = 0
            End If
            PSetClientLogo()
            PLoadMenuDS()
            PLoadDataDS()
            PLoadReportDS()
            '桌面显示消息
            oGetMDIForm.PMsgInfrom()
            ' Sizes the message input to 30% of the upper-right panel. The Double result is
            ' converted when it is assigned to the late-bound Height.
            oMsgExchangeForm.rtxInput.Height = pnl3TopRightRight.Height * 0.3
            ' Makes the name column fill the lower-right panel apart from the row-number column
            ' and a 23 px margin. For example, a 300 px panel with the 24 px header column gives
            ' 253, which overrides the 250 set in PSetFlexGridCol.
            flgReport.Cols.Item("JClassName").Width = pnl3BottomRightRight.Width - flgReport.Cols.Item(0).Width - 23
            bMsgFormShow = True
            Splitter1.Visible = True
            Splitter3.Visible = False
            flgReport.Select()
            ' When the fifth DAL parameter equals this fixed value, the title text is replaced.
            If ClientDataManage.BasicClientData.iDALPara(4) = 1009956943 Then
                lblTitle.Text = "示例进销存网络版"
            End If
            ' A registration code ending in 8 sets another title, which takes precedence over the
            ' one above.
            Dim strRegCode As String = Strings.Right(AboutSoftWare.iUserRegCode, 1)
            If strRegCode = "8" Then
                lblTitle.Text = "示例ERP.NET"
            End If
        Catch ex As Exception
            ' The exception is discarded, so a failed load leaves the form partly set up.
            ex.ToString()
        End Try

    End Sub
#End Region

#Region "PLoadDataDS() 装入资料DS"
    ''' <summary>
    ''' Loads area 2 (data shortcuts). It gets the permitted IDs, queries the user's type-2 rows,
    ''' resolves names, computes positions and then builds the panels, in that order.
    ''' </summary>
    Private Sub PLoadDataDS()
        Dim ThisRow As DataRow

        PGetShowDesktopPopedom(2)
        ' The exit comes before the panel is cleared, so with no permitted IDs the area keeps
        ' whatever controls it already had.
        If sCurrentArray Is Nothing OrElse sCurrentArray.Length = 0 Then Exit Sub

        ' Selects an empty varchar under JClassName so the column exists in the result and can be
        ' written with names from the fixed-info XML.
        Const sFieldsList As String = "convert(varchar,'') as JClassName,JFunctionID,JOrderID"

        ' The IN list is left open here and closed by the order-by argument. Example: user 7 with
        ' permitted "30100,31200" gives "... JFunctionID in (30100,31200" followed by ") order by
        ' JOrderID".
        oDeskTopDataDS = UISupportForm.objClientData.PSelectByOrderFields("TCustomDesksTop", sFieldsList, _
            " where JUserID =" & ClientPara.iUserID & " and JCustomType = 2 and JFunctionID in (" & sCurrentArray, ") order by JOrderID")

        pnl3bottomLeftFill.Controls.Clear()
        If oDeskTopDataDS Is Nothing = False Then
            If oDeskTopDataDS.Tables.Count > 0 Then
                For Each ThisRow In oDeskTopDataDS.Tables(0).Rows
                    ' IDs with no matching JID in the fixed-info table get an empty name.
                    ThisRow("JClassName") = PGetClassName(CInt(ThisRow("JFunctionID")))
                Next
                ' Must run before PSetDeskTopMenu, because it adds and fills the JXPoint and
                ' JYPoint columns that the panels are placed by.
                PMenuOrientation(2)

                '桌面显示组件
                PSetDeskTopMenu(2)
            End If
        End If
    End Sub
#End Region

#Region "PLoadMenuDS() 装入桌面常用功能DS"
    ''' <summary>
    ''' Loads area 1 (function shortcuts), following the same steps as PLoadDataDS but with custom
    ''' type 1 and the upper-left panel.
    ''' </summary>
    Private Sub PLoadMenuDS()
        Dim ThisRow As DataRow

        PGetShowDesktopPopedom(1)
        If sCurrentArray Is Nothing OrElse sCurrentArray.Length = 0 Then Exit Sub

        Const sFieldsList As String = "convert(varchar,'') as JClassName,JFunctionID,JOrderID"

        oDeskTopMenuDS = UISupportForm.objClientData.PSelectByOrderFields("TCustomDesksTop", sFieldsList, _
            " where JUserID =" & ClientPara.iUserID & "and JCustomType = 1 and JFunctionID in (" & sCurrentArray, ") order by JOrderID")

        pnl3TopLeftFill.Controls.Clear()
        If oDeskTopMenuDS Is Nothing = False Then
            If oDeskTopMenuDS.Tables.Count > 0 Then
                For Each ThisRow In oDeskTopMenuDS.Tables(0).Rows
                    ThisRow("JClassName") = PGetClassName(CInt(ThisRow("JFunctionID")))
                Next
                PMenuOrientation(1)

                '桌面显示组件
                PSetDeskTopMenu(1)
            End If
        End If
    End Sub
#End Region

#Region "PLoadReportDS() 装入常用报表DS"
    ''' <summary>
    ''' Loads the report list (type 3) into flgReport instead of building panels. No position
    ''' columns are involved, and the grid is not cleared when there are no permitted IDs.
    ''' </summary>
    Private Sub PLoadReportDS()
        Dim ThisRow As DataRow

        PGetShowDesktopPopedom(3)
        If sCurrentArray Is Nothing OrElse sCurrentArray.Length = 0 Then Exit Sub

        Const sFieldsList As String = "convert(varchar,'') as JClassName,JFunctionID,JOrderID"

        oDeskTopReportDS = UISupportForm.objClientData.PSelectByOrderFields("TCustomDesksTop", sFieldsList, _
            " where JUserID =" & ClientPara.iUserID & "and JCustomType = 3 and JFunctionID in (" & sCurrentArray, ") order by JOrderID")

        If oDeskTopReportDS Is Nothing = False Then
            If oDeskTopReportDS.Tables.Count > 0 Then
                For Each ThisRow In oDeskTopReportDS.Tables(0).Rows
                    ThisRow("JClassName") = PGetClassName(CInt(ThisRow("JFunctionID")))
                Next

                ' Binding comes first so the grid has the JClassName, JFunctionID and JOrderID
                ' columns that PSetFlexGridCol then configures by name.
                flgReport.DataSource = oDeskTopReportDS.Tables(0)

                '设置列
                PSetFlexGridCol()
            End If
        Else
        End If
    End Sub
#End Region

#Region "PGetShowDesktopPopedom(iThisCustomType As integer) 获取可在桌面显示的所有功能"
    ''' <summary>
    ''' Chooses the candidate ID list for one custom type from the version digit and industry ID,
    ''' then hands it to PPopedomControl. The arrays differ only in a few extra or missing IDs.
    ''' </summary>
    Private Sub PGetShowDesktopPopedom(ByVal iThisCustomType As Integer)
        Dim iFullArray() As Integer = {1301, 1101, 1299, 1404, 1501, 1302, 1201, 1199, 1402, 1502, 1205, 1102, 1202, 1104, 1204, _
                             1110, 1210, 1401, 1403, 1407, 1303, 1203, 1103, 1503, 1504, 1505, 1506, 1601, 20001, 1901}

        ' For this fixed registration code, the type-1 list for version 3 drops 1303, 1203 and
        ' 1103. The code ends in 3, so that is the only branch that uses it.
        If AboutSoftWare.iUserRegCode = 1009956943 Then
            Dim iLiteArray() As Integer = {1301, 1101, 1299, 1404, 1501, 1302, 1201, 1199, 1402, 1502, 1205, 1102, 1202, 1104, 1204, _
                                         1110, 1210, 1401, 1403, 1407, 1503, 1504, 1505, 1506, 1601, 20001, 1901}
            Erase iFullArray
            iFullArray = iLiteArray
        End If

        Dim iChineseArray() As Integer = {1301, 1101, 1299, 1404, 1501, 1302, 1201, 1199, 1402, 1502, 1205, 1102, 1202, 1104, 1204, _
                                      1110, 1210, 1401, 1403, 1407, 1303, 1203, 1103, 1503, 1504, 1505, 1506, 1601, 20001, 1901, _
                                      1304, 1307, 1310, _
                                      1311, 1309, 1106, 1206, 1507, 1508}

        Dim iSCMArray() As Integer = {30100, 31200, 30200, 30900, 30700, 30800, 30710, 30300, 30610, 31201}

        Dim iSCMLiteArray() As Integer = {30100, 31200, 30200, 30900, 30700, 30800, 30710, 30300, 30610, 31201, _
                                         30011, 30031}

        Dim iSCMChinessArray() As Integer = {30100, 31200, 30200, 30900, 30700, 30800, 30710, 30300, 30610, 31201, _
                                         30130, 30135}

        Dim iSCMSpicalArray() As Integer = {30100, 31200, 30200, 30900, 30700, 30800, 30710, 30300, 30610, 31201, _
                                            30011, 30031, _
                                            30130, 30135}

        '桌面使用频率最高的功能
        Dim iMostUsedArray() As Integer = {61507, 61601, 61506, 61103, 61104, 61503, 61501, 61517, 61516, 61208, 61206, _
                                           61504, 61502, 61805, 61803, 61801, _
                                           61902, 61903, 61908, 61904, 61910, 61914, _
                                           61701, 61702, 61228}


        Dim iMostUsedLiteArray() As Integer = {61507, 61601, 61506, 61103, 61104, 61503, 61501, 61517, 61519, 61516, 61211, 61208, 61206, _
                                          61504, 61502, 61805, 61821, 61803, 61801, _
                                          61902, 61903, 61908, 61904, 61910, 61914, _
                                          61701, 61702, 61518, 61519, 61211, 61228}

        ' Int floors the quotient. Example: iVerID 63 gives 6.3, and then industry 6.
        iIndustryID = CInt(Int(SystemPara.iVerID / 10))
        ' Example: a registration code ending in 5 gives 5, which selects the second branch below.
        ' CInt throws if the last character is not a digit.
        iVersionID = CInt(Strings.Right(AboutSoftWare.iUserRegCode, 1))

        ' Version 3 uses the base lists, while versions 5 and 8 use the extended ones. For any
        ' other version, iCurrentArray is not reassigned here and keeps its previous value.
        If iVersionID = 3 Then
            If iThisCustomType = 1 Then
                iCurrentArray = iFullArray
            ElseIf iThisCustomType = 2 Then
                If iIndustryID = 6 Then
                    iCurrentArray = iSCMLiteArray
                Else
                    iCurrentArray = iSCMArray
                End If
            ElseIf iThisCustomType = 3 Then
                iCurrentArray = iMostUsedArray
            End If
        ElseIf iVersionID = 5 Or iVersionID = 8 Then
            If iThisCustomType = 1 Then
                iCurrentArray = iChineseArray
            ElseIf iThisCustomType = 2 Then
                If iIndustryID = 6 Then
                    iCurrentArray = iSCMSpicalArray
                Else
                    iCurrentArray = iSCMChinessArray
                End If
            ElseIf iThisCustomType = 3 Then
                iCurrentArray = iMostUsedLiteArray
            End If
        End If
        ' Replaces iCurrentArray with its permitted subset and builds sCurrentArray from it.
        PPopedomControl()
    End Sub
#End Region

#Region "PGetClassName(ByVal iFunctionID As Integer) As String 读取固定顺序文件，转换功能编号为输出显示值，以供界面显示；"
    ''' <summary>
    ''' Filters the first table of oFixInfoDS on JID and returns the first match's JClassName, or ""
    ''' if there is no match.
    ''' </summary>
    Private Function PGetClassName(ByVal iFunctionID As Integer) As String
        Dim NewRows As DataRow()
        NewRows = oFixInfoDS.Tables(0).Select("JID = " & iFunctionID)
        If NewRows.Length > 0 Then Return CStr(NewRows(0)("JClassName"))
        Return ""
    End Function
#End Region

#Region "PSetDeskTopMenu() 设置桌面常用功能菜单"
    ''' <summary>
    ''' Builds one 140x40 panel per row, holding a 40x34 picture and a label. The panel, picture and
    ''' label all carry the function ID in Tag, and the picture and label share Object_Click.
    ''' Positions come from JXPoint and JYPoint, so PMenuOrientation must have run first. The shared
    ''' fields end up holding the last row's controls.
    ''' </summary>
    Private Sub PSetDeskTopMenu(ByVal iCustomtype As Integer)
        Dim ThisRow As DataRow
        Dim strFullClassName As String

        Select Case iCustomtype
            Case 1
                pnl3TopLeftFill.Controls.Clear()

                For Each ThisRow In oDeskTopMenuDS.Tables(0).Rows
                    lblMenu = New Label 'Instantiate a new Label object.
                    lblMenu.Size = New System.Drawing.Size(78, 17)
                    ' AutoSize overrides the fixed size set just above. Area 2 leaves AutoSize off
                    ' and keeps 78x17.
                    lblMenu.AutoSize = True
                    lblMenu.Name = "lbl" & CStr(ThisRow("JFunctionID"))
                    lblMenu.Tag = ThisRow("JFunctionID")
                    lblMenu.Text = CStr(ThisRow("JClassName"))
                    lblMenu.Location = New Point(40, 12)
                    lblMenu.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
                    lblMenu.Cursor = System.Windows.Forms.Cursors.Hand
                    AddHandler lblMenu.Click, AddressOf Object_Click
                    'Initialize the PictureBox, specify the path, and subscribe to
                    ptbMenu = New PictureBox
                    ptbMenu.Size = New System.Drawing.Size(40, 34)
                    ptbMenu.Name = "ptb" & CStr(ThisRow("JFunctionID"))
                    ptbMenu.Tag = ThisRow("JFunctionID")

                    ptbMenu.Location = New Point(0, 3)
                    ptbMenu.Cursor = System.Windows.Forms.Cursors.Hand
                    ' PDrawShapesOnForm picks the image from Tag, so Tag must be set before this
                    ' call.
                    PDrawShapesOnForm(ptbMenu)
                    '集中注册
                    AddHandler ptbMenu.Click, AddressOf Object_Click
                    pnlMenu = New Panel()
                    pnlMenu.Size = New System.Drawing.Size(140, 40)
                    pnlMenu.Name = "pnl" & CStr(ThisRow("JFunctionID"))
                    pnlMenu.Tag = ThisRow("JFunctionID")

                    pnlMenu.Controls.Add(ptbMenu)
                    pnlMenu.Controls.Add(lblMenu)
                    ''Set the Location property of the panel to set it's location in relation to it's parent.
                    pnlMenu.Location = New Point(CInt(ThisRow("JXPoint")), CInt(ThisRow("JYPoint")))

                    pnl3TopLeftFill.Controls.Add(pnlMenu)
                Next

            Case 2
                pnl3bottomLeftFill.Controls.Clear()

                For Each ThisRow In oDeskTopDataDS.Tables(0).Rows
                    lblMenu = New Label 'Instantiate a new Label object.
                    lblMenu.Size = New System.Drawing.Size(78, 17)
                    lblMenu.Name = "lbl" & CStr(ThisRow("JFunctionID"))
                    lblMenu.Tag = ThisRow("JFunctionID")

                    strFullClassName = CStr(ThisRow("JClassName"))
                    ' Drops the two-character suffix checked here from the displayed name.
                    ' Example: a six-character name ending in it shows only its first four
                    ' characters.
                    If Not Strings.Right(strFullClassName, 2) = "资料" Then
                        lblMenu.Text = strFullClassName
                    Else
                        lblMenu.Text = Mid(strFullClassName, 1, Len(strFullClassName) - 2)
                    End If
                    lblMenu.Location = New Point(38, 13)
                    lblMenu.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
                    lblMenu.Cursor = System.Windows.Forms.Cursors.Hand
                    AddHandler lblMenu.Click, AddressOf Object_Click

                    'Initialize the PictureBox, specify the path, and subscribe to
                    ptbMenu = New PictureBox
                    ptbMenu.Size = New System.Drawing.Size(40, 34)
                    ptbMenu.Name = "ptb" & CStr(ThisRow("JFunctionID"))
                    ptbMenu.Tag = ThisRow("JFunctionID")

                    ptbMenu.Location = New Point(0, 2)
                    ptbMenu.Cursor = System.Windows.Forms.Cursors.Hand
                    PDrawShapesOnForm(ptbMenu)
                    '集中注册
                    AddHandler ptbMenu.Click, AddressOf Object_Click
                    pnlMenu = New Panel()
                    pnlMenu.Size = New System.Drawing.Size(140, 40)
                    pnlMenu.Name = "pnl" & CStr(ThisRow("JFunctionID"))
                    pnlMenu.Tag = ThisRow("JFunctionID")

                    pnlMenu.Controls.Add(ptbMenu)
                    pnlMenu.Controls.Add(lblMenu)
                    ''Set the Location property of the panel to set it's location in relation to it's parent.
                    pnlMenu.Location = New Point(CInt(ThisRow("JXPoint")), CInt(ThisRow("JYPoint")))
                    pnl3bottomLeftFill.Controls.Add(pnlMenu)
                Next
        End Select

    End Sub
#End Region

#Region "PMenuOrientation() 根据窗体大小设置适当的菜单"
    ''' <summary>
    ''' Lays out the rows in a grid. The column count is the panel width divided by (140 + gap),
    ''' rounded, with a minimum of 1. Each item's row is the ceiling of its position divided by the
    ''' column count, and its column is the remainder. Example: width 500 with gap 63 gives
    ''' CInt(2.46) = 2 columns. Item 3 is then at row 2, column 1, giving X = 63 and Y = 65 + 25 =
    ''' 90.
    ''' </summary>
    Private Sub PMenuOrientation(ByVal iCustomType As Integer)
        Dim iValue, iRowsnum, iPonit As Integer
        Dim ThisRow As DataRow
        Dim decRowsPerColumn As Decimal

        Dim my_ds As New DataSet

        '屏幕的宽与高
        Dim lwidth As Integer = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width
        Dim lHeight As Integer = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height
        If lwidth > 800 And lHeight > 600 Then
            iXPoint = 63
            iYPoint = 25
            iXPoint2 = 22
            iYPoint2 = 15
        Else
            iXPoint = 25
            iYPoint = 15
            iXPoint2 = 25
            iYPoint2 = 10
        End If

        Select Case iCustomType
            Case 1
                my_ds = oDeskTopMenuDS
                iThisPnlWidth = pnl3TopLeftFill.Size.Width
                iThisPnlHeight = pnl3TopLeftFill.Size.Height
            Case 2
                my_ds = oDeskTopDataDS
                iThisPnlWidth = pnl3bottomLeftFill.Size.Width
                iThisPnlHeight = pnl3bottomLeftFill.Size.Height
        End Select

        iRowsnum = my_ds.Tables(0).Rows.Count
        If iCustomType = 1 Then
            iXCount1 = CInt((iThisPnlWidth - iXStartPosition) / (140 + iXPoint))
            iXCount0 = iXCount1
        ElseIf iCustomType = 2 Then
            iXCount2 = CInt((iThisPnlWidth - iXStartPosition) / (140 + iXPoint2))
            iXCount0 = iXCount2
        End If

        If iXCount0 < 1 Then iXCount0 = 1
        ' CInt rounds, and the comparison below bumps up any fractional result, so this gives the
        ' ceiling. Example: 5 rows over 2 columns gives CInt(2.5) = 2, then 3.
        iYCount = CInt(iRowsnum / iXCount0)
        decRowsPerColumn = CDec(iRowsnum / iXCount0)
        If decRowsPerColumn > iYCount Then iYCount = iYCount + 1


        ' On a normal load the table is new from the query and lacks these columns. During a
        ' splitter relayout they already exist, and adding them again would raise a
        ' duplicate-column error.
        If iIsMoved < 1 Then
            my_ds.Tables(0).Columns.Add(New DataColumn("JXPoint", Type.GetType("System.Int32")))
            my_ds.Tables(0).Columns.Add(New DataColumn("JYPoint", Type.GetType("System.Int32")))
        End If


        For Each ThisRow In my_ds.Tables(0).Rows
            iPonit = iPonit + 1
            ' Ceiling of iPonit / iXCount0. Example with 2 columns: item 1 gives CInt(0.5) = 0,
            ' raised to 1; item 5 gives 2, and because 2.5 > 2 it becomes 3.
            iValue = CInt(iPonit / iXCount0)
            If iValue < 1 Then
                iValue = 1
            ElseIf iPonit / iXCount0 > iValue Then
                iValue = iValue + 1
            End If

            Dim iPonit2 As Integer = iPonit
            ' Reduces the position to its column, 1 to iXCount0. Example: item 5 with 2 columns
            ' ends at column 1.
            Do While iPonit2 > iXCount0
                iPonit2 = iPonit2 - iXCount0
            Loop

            If iCustomType = 1 Then
                ' Each cell is the panel size plus the gap, with one leading gap. Example: column
                ' 2 in area 1 on a large screen gives X = 203 + 63 = 266.
                ThisRow("JXPoint") = (iPonit2 - 1) * (iXPoint + 140) + iXPoint + iXStartPosition
                ThisRow("JYPoint") = (iValue - 1) * (iYPoint + 40) + iYPoint + iYStartPosition
            ElseIf iCustomType = 2 Then
                ThisRow("JXPoint") = (iPonit2 - 1) * (iXPoint2 + 140) + iXPoint2 + iXStartPosition
                ThisRow("JYPoint") = (iValue - 1) * (iYPoint2 + 40) + iYPoint2 + iYStartPosition
            End If
        Next
    End Sub

#End Region

#Region "btnSetMenu_Click 启动桌面菜单自定义设置"
    ''' <summary>
    ''' Opens the setup dialog modally for area 1. Because ShowDialog blocks, iSaved is read only
    ''' after the dialog has closed.
    ''' </summary>
    Private Sub btnSetMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetMenu.Click
        Dim oSetCustomDeskTop As New BasicEdit.SetDeskTopVisibleForm

        oSetCustomDeskTop.iUserID = ClientPara.iUserID
        iCustomType = 1
        oSetCustomDeskTop.iCustomType = 1
        oSetCustomDeskTop.oBackForm = Me
        oSetCustomDeskTop.oPopedomForm = oPopedomForm
        oSetCustomDeskTop.iVersionID = CInt(Strings.Right(AboutSoftWare.iUserRegCode, 1))
        oSetCustomDeskTop.ShowDialog()

        ' Reloads only when something was saved, then resets the flag for the next dialog.
        If iSaved > 0 Then
            PLoadMenuDS()
            iSaved = 0
        End If
    End Sub
#End Region

#Region "btnSetData_Click 启动桌面资料表自定义设置"
    Private Sub btnSetData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetData.Click
        Dim oSetCustomDeskTop As New BasicEdit.SetDeskTopVisibleForm

        oSetCustomDeskTop.iUserID = ClientPara.iUserID
        iCustomType = 2
        oSetCustomDeskTop.iCustomType = 2
        oSetCustomDeskTop.oBackForm = Me
        oSetCustomDeskTop.oPopedomForm = oPopedomForm
        oSetCustomDeskTop.iVersionID = CInt(Strings.Right(AboutSoftWare.iUserRegCode, 1))
        oSetCustomDeskTop.ShowDialog()

        If iSaved > 0 Then
            PLoadDataDS()
            iSaved = 0
        End If
    End Sub
#End Region

#Region "btnSetReport_Click 启动桌面报表自定义设置，设置常用报表"
    Private Sub btnSetReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetReport.Click

        Dim oSetCustomDeskTop As New BasicEdit.SetDeskTopVisibleForm

        oSetCustomDeskTop.iUserID = ClientPara.iUserID
        iCustomType = 3
        oSetCustomDeskTop.iCustomType = 3
        oSetCustomDeskTop.oBackForm = Me
        oSetCustomDeskTop.oPopedomForm = oPopedomForm
        oSetCustomDeskTop.iVersionID = CInt(Strings.Right(AboutSoftWare.iUserRegCode, 1))
        oSetCustomDeskTop.ShowDialog()

        If iSaved > 0 Then
            PLoadReportDS()
            iSaved = 0
        End If
    End Sub

#End Region

#Region "PSetFlexGridCol() 设置网格控件的列"
    ''' <summary>
    ''' Numbers the grid rows from 1 in column 0, since row 0 is the header. It then captions and
    ''' sizes the name column and hides the ID and order columns, which stay available to the
    ''' double-click handler.
    ''' </summary>
    Private Sub PSetFlexGridCol()
        Dim iRowIndex As Integer
        Dim ThisRow As DataRow
        Dim ThisColumn As DataColumn

        flgReport.Cols(0).Width = 24
        flgReport.Cols(0).TextAlign = TextAlignEnum.CenterCenter

        If oDeskTopReportDS Is Nothing = False Then
            For Each ThisRow In oDeskTopReportDS.Tables(0).Rows
                iRowIndex = iRowIndex + 1
                flgReport.Rows(iRowIndex).Item(0) = iRowIndex
                ThisRow("JClassName") = ThisRow("JClassName")
            Next

            For Each ThisColumn In oDeskTopReportDS.Tables(0).Columns
                Select Case ThisColumn.ColumnName
                    Case "JClassName"
                        flgReport.Cols("JClassName").Caption = "我的报表"
                        flgReport.Cols("JClassName").Width = 250
                        flgReport.Cols("JClassName").TextAlignFixed = TextAlignEnum.CenterCenter
                        flgReport.Cols("JClassName").TextAlign = TextAlignEnum.LeftCenter
                        flgReport.Cols("JClassName").AllowEditing = False

                    Case "JFunctionID"
                        Me.flgReport.Cols("JFunctionID").Visible = False
                    Case "JOrderID"
                        Me.flgReport.Cols("JOrderID").Visible = False
                End Select
            Next
        End If
    End Sub

#End Region

#Region "btnClose_Click 关闭桌面消息窗体"
    ''' <summary>
    ''' Setting the width to 0 collapses the message area. The splitter handler is then called
    ''' directly so area 1 is re-laid out for the new width; it ignores its arguments, so Nothing is
    ''' passed.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click

        pnl3TopRightRight.Width = 0
        Splitter1.Visible = False
        Splitter3.Visible = False
        Splitter1_SplitterMoved(Nothing, Nothing)
        bMsgFormShow = False

        ' Late-bound call that empties the message display.
        oMsgExchangeForm.rtxdisplay.clear()

    End Sub
#End Region

#Region " 画面KEY事件  "
#Region "  画面KeyDown事件  "
    Private Sub MDIForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
    End Sub


#End Region
#End Region

#Region "PDealKey()  重写  "
    ''' <summary>
    ''' Enter has an empty case, so it goes to base handling like any other key.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, _
                            ByVal keyData As System.Windows.Forms.Keys) As Boolean
        Select Case keyData
            Case Keys.Enter

            ' Ctrl+S is passed to the message form as the value of Keys.S. The key then still goes
            ' through normal processing.
            Case Keys.S Or Keys.Control
                oMsgExchangeForm.PMyInvokeMethod(CInt(Keys.S))
        End Select
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function
#End Region

#Region "  画面窗口的排他性  "
    ''' <summary>
    ''' Shared by all instances, with 33 slots (indexes 0 to 32). GetInstance passes the ID and this
    ''' array to SystemLogic.PAddIntToArray and returns its result.
    ''' </summary>
    Private Shared iInstanceID(32) As Integer
    Public Shared Function GetInstance(ByVal myInstanceID As Integer) As Boolean
        Return SystemLogic.PAddIntToArray(myInstanceID, iInstanceID)
    End Function

#End Region

#Region "  画面加载客户个性化标识    "
    ''' <summary>
    ''' Shows the text of logo.txt from the startup folder, read with the system default encoding.
    ''' The label is centred horizontally 20 px above the form's bottom edge. Example: a 1024 px
    ''' form and a 200 px label give X = 412.
    ''' </summary>
    Private Sub PSetClientLogo()
        Dim sr As StreamReader
        If File.Exists(Application.StartupPath & "\logo.txt") Then
            sr = New System.IO.StreamReader(Application.StartupPath & "\logo.txt", System.Text.Encoding.Default)
            lblLogo.Text = sr.ReadToEnd()
            sr.Close()
            lblLogo.Location = New Point((Me.Width - lblLogo.Width) / 2, Me.Height - 20)
        End If
    End Sub

#End Region

#Region "窗体关闭"
    ''' <summary>
    ''' Calls UISupportForm.DelInstance with the ID 111 when the form closes.
    ''' </summary>
    Private Sub BackForm_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        UISupportForm.DelInstance(111)
    End Sub
#End Region

#Region "Splitter1_SplitterMoved 重排桌面常用功能"
    ''' <summary>
    ''' Recomputes area 1's column count with the same formula as PMenuOrientation and rebuilds only
    ''' when it differs from iXCount1 and menu data exists. Example: with gap 63, widening from 500
    ''' to 700 gives 3 columns instead of 2, so the area is rebuilt.
    ''' </summary>
    Sub Splitter1_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles Splitter1.SplitterMoved
        Dim iNowXcount As Integer


        iThisPnlWidth = pnl3TopLeftFill.Size.Width
        iThisPnlHeight = pnl3TopLeftFill.Size.Height

        iNowXcount = CInt((iThisPnlWidth - iXStartPosition) / (140 + iXPoint))
        If iNowXcount < 1 Then iNowXcount = 1

        If iNowXcount <> iXCount1 AndAlso oDeskTopMenuDS IsNot Nothing AndAlso oDeskTopMenuDS.Tables.Count > 0 Then
            ' Set only around the rebuild, so the existing position columns are reused rather than
            ' added again.
            iIsMoved = 1
            PMenuOrientation(1)
            PSetDeskTopMenu(1)
            iIsMoved = 0
        End If

    End Sub
#End Region

#Region "Splitter4_SplitterMoved 重排桌面资料"
    ''' <summary>
    ''' The same check for area 2, using iXPoint2 and iXCount2 on the lower-left panel.
    ''' </summary>
    Private Sub Splitter4_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles Splitter4.SplitterMoved
        Dim iNowXcount As Integer

        iThisPnlWidth = pnl3bottomLeftFill.Size.Width
        iThisPnlHeight = pnl3bottomLeftFill.Size.Height

        iNowXcount = CInt((iThisPnlWidth - iXStartPosition) / (140 + iXPoint2))
        If iNowXcount < 1 Then iNowXcount = 1

        If iNowXcount <> iXCount2 AndAlso oDeskTopDataDS IsNot Nothing AndAlso oDeskTopDataDS.Tables.Count > 0 Then
            iIsMoved = 1
            PMenuOrientation(2)
            PSetDeskTopMenu(2)
            iIsMoved = 0
        End If
    End Sub
#End Region


#Region "flgReport_DoubleClick 鼠标双击 跳转"
    ''' <summary>
    ''' Reads the hidden JFunctionID of the current row and passes it to the MDI form.
    ''' </summary>
    Private Sub flgReport_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles flgReport.DoubleClick
        oGetMDIForm.peventinterface(flgReport.Rows(flgReport.Row).Item("JFunctionID"))
    End Sub
#End Region

#Region "Object_Click 鼠标单击 跳转"
    ''' <summary>
    ''' Serves both the label and the picture of each shortcut. The late-bound Tag holds the row's
    ''' function ID.
    ''' </summary>
    Private Sub Object_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        oGetMDIForm.peventinterface(sender.tag)
    End Sub
#End Region

#Region "PDrawShapesOnForm 添加菜单图片"
    ''' <summary>
    ''' Maps the Tag ID to an embedded GIF, with many IDs sharing the same image.
    ''' </summary>
    Private Sub PDrawShapesOnForm(ByVal PictureBox As PictureBox)

        Try
            Dim myAssembly As [Assembly] = [Assembly].GetExecutingAssembly
            Dim myStream As Stream = Nothing

            ' Resource names carry the MELVARIX namespace prefix of the manifest. An ID with no
            ' Case leaves myStream as Nothing, Image.FromStream then fails, and the catch leaves
            ' the picture box without an image.
            Select Case Convert.ToInt32(PictureBox.Tag)
                Case 1301, 1101, 1303, 1130, 1106
                    myStream = myAssembly.GetManifestResourceStream("MELVARIX.CaiGouKaiPiao.gif")
                Case 1299
                    myStream = myAssembly.GetManifestResourceStream("MELVARIX.CaiGouKaiPiao.gif")
                Case 1404, 1901
                    myStream = myAssembly.GetManifestResourceStream("MELVARIX.CaiGouKaiPiao.gif")
                Case 1501, 1503, 1507
                    myStream = myAssembly.GetManifestResourceStream("MELVARIX.FuKuanDan.gif")
                Case 1302, 1201, 1206
                    myStream = myAssembly.GetManifestResourceStream("MELVARIX.RuKuDan.gif")
                Case 1199
                    myStream = myAssembly.GetManifestResourceStream("MELVARIX.RuKuDan.gif")
                Case 1402, 1311, 1309
                    myStream = myAssembly.GetManifestResourceStream("MELVARIX.RuKuDan.gif")
                Case 1502, 1504, 1505, 1506, 1601, 1508
                    myStream = myAssembly.GetManifestResourceStream("MELVARIX.ShouKuanDan.gif")
                Case 1205, 1104, 1203
                    myStream = myAssembly.GetManifestResourceStream("MELVARIX.XiaoShouKaiPiao.gif")
                Case 1102, 1204, 1407, 1103
                    myStream = myAssembly.GetManifestResourceStream("MELVARIX.XiaoShouKaiPiao.gif")
                Case 1202, 1210
                    myStream = myAssembly.GetManifestResourceStream("MELVARIX.XiaoShouKaiPiao.gif")
                Case 1110, 1403
                    myStream = myAssembly.GetManifestResourceStream("MELVARIX.XiaoShouKaiPiao.gif")
                Case 1401
                    myStream = myAssembly.GetManifestResourceStream("MELVARIX.XiaoShouKaiPiao.gif")
                Case 20001
                    myStream = myAssembly.GetManifestResourceStream("MELVARIX.CanShuSheZhi.gif")
                Case 1304
                    myStream = myAssembly.GetManifestResourceStream("MELVARIX.XiaoShouKaiPiao.gif")
                Case 1307
                    myStream = myAssembly.GetManifestResourceStream("MELVARIX.XiaoShouKaiPiao.gif")
                Case 1310
                    myStream = myAssembly.GetManifestResourceStream("MELVARIX.XiaoShouKaiPiao.gif")
                Case 30100, 31200, 30200, 30900, 30800, 30800, 30700, 30710, 30300, 11009, 30610, 31201, 30011, 30031, 30130, 30135
                    myStream = myAssembly.GetManifestResourceStream("MELVARIX.ziliao.gif")
                Case 100000
                    myStream = myAssembly.GetManifestResourceStream("MELVARIX.Clogo.gif")
                Case 100001
                    myStream = myAssembly.GetManifestResourceStream("MELVARIX.ptbFaceRight.gif")

            End Select
            ' The stream is left open, as GDI+ needs for an image read from a stream.
            PictureBox.Image = Image.FromStream(myStream)
        Catch ex As Exception
            ex.ToString()
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Marks the link as visited and opens it through the shell. Any failure shows a message box.
    ''' </summary>
    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Try
            LinkLabel1.LinkVisited = True
            System.Diagnostics.Process.Start("http://www.vendor.example")
        Catch ex As Exception
            MessageBox.Show("Unable to open link that was clicked.")
        End Try
    End Sub

#Region " btnInfo_Click "
    ''' <summary>
    ''' Uses the same routing as the shortcuts, with a fixed function ID.
    ''' </summary>
    Private Sub btnInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInfo.Click
        oGetMDIForm.peventinterface(80011)
    End Sub
#End Region

#Region " 处理丢失焦点之后最大化 "
    ''' <summary>
    ''' Sets the window state back to Normal every time the form loses focus.
    ''' </summary>
    Private Sub BackForm_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.LostFocus
        Me.WindowState = FormWindowState.Normal
    End Sub
#End Region

#Region " 权限处理 "
    ''' <summary>
    ''' Keeps only the candidate IDs for which PPassByPopedom returns true, building the array and
    ''' the comma string together. Example: candidates {1301, 1101, 1299} with 1101 denied give
    ''' {1301, 1299} and "1301,1299".
    ''' </summary>
    Private Sub PPopedomControl()
        Dim i As Integer

        Dim myAllowArray() As Integer

        sCurrentArray = Nothing

        For i = 0 To iCurrentArray.Length - 1
            If oPopedomForm.PPassByPopedom(iCurrentArray(i)) Then
                If myAllowArray Is Nothing Then
                    ReDim Preserve myAllowArray(0)
                Else
                    ' The new upper bound equals the old length, so the array grows by exactly one
                    ' slot.
                    ReDim Preserve myAllowArray(myAllowArray.Length)
                End If
                myAllowArray(myAllowArray.Length - 1) = iCurrentArray(i)

                If sCurrentArray Is Nothing Then
                    sCurrentArray = CStr(iCurrentArray(i))
                Else
                    sCurrentArray = sCurrentArray & "," & iCurrentArray(i)
                End If
            End If
        Next
        ' With nothing permitted, the array becomes a single zero and sCurrentArray stays Nothing,
        ' so the loaders exit early.
        If myAllowArray Is Nothing Then ReDim Preserve myAllowArray(0)
        iCurrentArray = myAllowArray
    End Sub
#End Region

End Class
