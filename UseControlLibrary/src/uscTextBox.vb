Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Security.Permissions
Imports System.Drawing
<ToolboxItem(False)> _
Public Class uscTextBox

    ''' <summary>
    ''' Each text box has its own UscControlShare, but all of them reach the same shared ClientData.
    ''' </summary>
    Dim oSqlDBAccess As New UscControlShare
    ''' <summary>
    ''' sEnterText holds the text captured on focus or after a chooser pick. The Leave handler
    ''' compares it with sLeaveText to decide whether a new lookup is needed.
    ''' </summary>
    Dim sEnterText, sLeaveText As String

    <Description("单击按钮时发生。"), Category("操作")> _
    Public Event ButtonClick As ButtonClickEventHandler
    Public Delegate Sub ButtonClickEventHandler(ByVal sender As Object, ByVal e As System.EventArgs)

    Sub New()
        ' 此调用是设计器所必需的。
        InitializeComponent()
        ' 在 InitializeComponent() 调用之后添加任何初始化。

    End Sub
    <Browsable(True), Category("杂项")> _
    Public Property WatermarkText() As String
        Get
            Return _watermarktext
        End Get
        Set(ByVal value As String)
            _watermarktext = value
            ' Refresh repaints the box so the new watermark shows at once.
            Me.Refresh()
        End Set
    End Property
    Private _watermarktext As String
    <Browsable(True), Category("杂项")> _
    Public Property WatermarkColor() As Color
        Get
            Return _watermarkcolor
        End Get
        Set(ByVal value As Color)
            _watermarkcolor = value

            Me.Refresh()

        End Set
    End Property
    Private _watermarkcolor As Color
    <Browsable(True), Category("杂项")> _
Public Property NotForField() As Boolean
        Get
            Return _notforfield
        End Get
        Set(ByVal value As Boolean)
            _notforfield = value
        End Set
    End Property
    ''' <summary>
    ''' When True, the box acts as a plain input. Focus and leave run no lookup, and the button
    ''' raises ButtonClick instead of opening the chooser.
    ''' </summary>
    Private _notforfield As Boolean

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)

        ' The base handler paints first, so the watermark drawn afterwards on WM_PAINT lands on
        ' top of the native text rendering.
        MyBase.WndProc(m)

        Select Case m.Msg
            Case &HF ' WM_PAINT
                WatermarkPaint()
        End Select

    End Sub

    Private Sub WatermarkPaint()

        ' The watermark is drawn only while the box is empty, a watermark text is set and the box
        ' does not have focus.
        If Not String.IsNullOrEmpty(Me.Text) OrElse String.IsNullOrEmpty(Me.WatermarkText) OrElse Me.Focused Then
            Exit Sub
        End If

        Using g As Graphics = Graphics.FromHwnd(Me.Handle)
            Dim flags As TextFormatFlags = TextFormatFlags.EndEllipsis Or TextFormatFlags.VerticalCenter

            ' In right-to-left layouts the hint is aligned to, and drawn from, the right edge.
            If Me.RightToLeft = RightToLeft.Yes Then
                flags = flags Or TextFormatFlags.RightToLeft Or TextFormatFlags.Right
            End If

            TextRenderer.DrawText(g, Me.WatermarkText, Me.Font, Me.ClientRectangle, Me.WatermarkColor, flags)
        End Using

    End Sub
    Private bIsPass As Boolean = False
    <Category("UscControl"), Description("是否通过查找(在代码改变此值)")> _
    Public Property IsPass() As Boolean
        Get
            Return bIsPass
        End Get
        Set(ByVal Value As Boolean)
            bIsPass = Value
        End Set
    End Property
    Private sTableName As String
    <Category("UscControl"), Description("对应数据表的名称.")> _
    Public Property uTableName() As String
        Get
            Return sTableName
        End Get
        Set(ByVal Value As String)
            sTableName = Value
        End Set
    End Property
    Private sAppendCondition As String
    <Category("UscControl"), Description("从数据表查找数据的附加条件.")> _
    Public Property uAppendCondition() As String
        Get
            Return sAppendCondition
        End Get
        Set(ByVal Value As String)
            sAppendCondition = Value
        End Set
    End Property
    Private sCodeField As String
    <Description("编码对应列名."), Category("UscControl")> _
    Public Property uCodeField() As String
        Get
            Return sCodeField
        End Get
        Set(ByVal Value As String)
            sCodeField = Value
        End Set
    End Property
    Private sNameField As String
    <Category("UscControl"), Description("名称对应列名.")> _
     Public Property uNameField() As String
        Get
            Return sNameField
        End Get
        Set(ByVal Value As String)
            sNameField = Value
        End Set
    End Property
    Private bButton As Boolean = True
    <Category("UscControl"), Description("是否使用Button按钮,True表示使用.")> _
     Public Property uButton() As Boolean
        Get
            Return bButton
        End Get
        Set(ByVal Value As Boolean)
            bButton = Value
            ' Visibility follows the flag at once, whatever Enabled or ReadOnly is. The handlers
            ' below apply bButton again when the box becomes enabled or editable.
            If Value Then
                Button1.Visible = True
            Else
                Button1.Visible = False
            End If
        End Set
    End Property
    Private iValue As Integer
    <Description("该字段保存ID值"), Category("UscControl")> _
     Public Property uValue() As Integer
        Get
            Return iValue
        End Get
        Set(ByVal Value As Integer)
            ' A lookup by JID runs only when a new nonzero ID is assigned to a box that has no
            ' text and no ID yet. For example, setting 5 on a fresh box loads that row's name, but
            ' setting 5 when Text is already filled only stores it. A negative ID is stored, but
            ' PSeleColName runs no query because it needs uValue > 0.
            If iValue <> Value And iValue = 0 And Text = "" Then
                iValue = Value
                oSqlDBAccess.PSeleColName(Me)
            ElseIf iValue <> Value Then
                iValue = Value
            End If
        End Set
    End Property
    Private sFieldsColName As String = ""
    <Category("UscControl"), Description("要显示的字段名,与属性uFieldsColCaption的列顺序对应.")> _
    Public Property uFieldsColName() As String
        Get
            Return sFieldsColName
        End Get
        Set(ByVal Value As String)
            sFieldsColName = Value
        End Set
    End Property
    Private sFieldsColCaption As String = ""
    <Category("UscControl"), Description("要显示的中文名,与属性uFieldsColName的列顺序对应.")> _
    Public Property uFieldsColCaption() As String
        Get
            Return sFieldsColCaption
        End Get
        Set(ByVal Value As String)
            sFieldsColCaption = Value
        End Set
    End Property
    Private sColName As String = "JID"
    <Category("UscControl"), DefaultValue("JID"), Description("")> _
    Public Property uColName() As String
        Get
            Return sColName
        End Get
        Set(ByVal Value As String)
            ' An empty value or Nothing falls back to JID, because VB treats Nothing as equal to
            ' "". PSeleColName reads the ID from this column.
            If Value = String.Empty Then
                sColName = "JID"
            Else
                sColName = Value
            End If
        End Set
    End Property
    Protected Overrides Sub OnEnabledChanged(ByVal e As System.EventArgs)
        MyBase.OnEnabledChanged(e)
        ' When the box is enabled again, the button follows bButton without checking ReadOnly.
        If Enabled Then
            Button1.Visible = bButton
        Else
            Button1.Visible = False
        End If
    End Sub
    Protected Overrides Sub OnReadOnlyChanged(ByVal e As System.EventArgs)
        MyBase.OnReadOnlyChanged(e)
        If Me.ReadOnly Then
            Button1.Visible = False
        Else
            Button1.Visible = bButton
        End If
    End Sub
    Private Sub uscTextBox_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.GotFocus
        If Me.NotForField = False Then sEnterText = Me.Text
    End Sub

    Private Sub uscTextBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Leave
        If Me.NotForField = False Then
            sLeaveText = Me.Text
            ' Clearing the box clears the ID and resets sEnterText. The comparison below then
            ' finds the two texts equal, so no query runs for empty text.
            If sLeaveText = "" Then
                sEnterText = ""
                Me.uValue = 0
            End If
            ' For example, entering with "A01" and leaving with "A02" runs a lookup by code, but
            ' leaving with "A01" does not.
            If sEnterText <> sLeaveText Then
                oSqlDBAccess.PSeleColName(Me)
            End If
        End If
    End Sub
    ''' <summary>
    ''' This empty overridable handler is wired to the control's own ButtonClick, so a derived class
    ''' can override it to react when NotForField is True.
    ''' </summary>
    Public Overridable Sub Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ButtonClick

    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        With Me
            If Me.NotForField = False Then

                sEnterText = Me.Text
                PShowfrmChooseGrid(Me)
                ' The chooser sets sEnterText to the picked name. The Tab sent here moves focus
                ' away, and the Leave handler then sees unchanged text and skips a second lookup.
                SendKeys.Send("{tab}")
            Else
                RaiseEvent ButtonClick(sender, e)
            End If
        End With
    End Sub
    Public Sub PShowfrmChooseGrid(ByVal oControl As Object)
        Try
            Using frmChoose As New frmChooseGrid
                With frmChoose
                    .uTableName = oControl.uTableName
                    .uFieldsColName = oControl.uFieldsColName
                    .uFieldsColCaption = oControl.uFieldsColCaption
                    .uCodeField = oControl.uCodeField
                    .uNameField = oControl.uNameField
                    .uAppendCondition = oControl.uAppendcondition
                    ' ShowDialog blocks until the chooser closes, and only then is uReturnRow
                    ' read. Nothing there means no row was chosen.
                    .ShowDialog(Me)
                    Dim drReturnRow As DataRowView
                    drReturnRow = .uReturnRow
                    If Not drReturnRow Is Nothing Then
                        sEnterText = drReturnRow.Item(oControl.uNameField)
                        ' Text is assigned before uValue, so the uValue setter only stores the ID
                        ' and does not query again.
                        oControl.Text = drReturnRow.Item(oControl.uNameField)
                        ' The ID here comes from the JID column, not from uColName.
                        oControl.uValue = drReturnRow("JID")
                        bIsPass = True
                        Me.Modified = True
                    End If
                End With
            End Using
        Catch ex As Exception
            ' Any failure while setting up, showing or reading the chooser is shown as the full
            ' exception text instead of being passed up to the caller.
            MsgBox(ex.ToString)
        End Try
    End Sub

    Private Sub Button1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Button1.Paint
        Dim g As Graphics = e.Graphics

        ' A new resource manager is created on every paint to fetch the BkgImage resource.
        Dim vImg As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(uscTextBox))
        Using br As New SolidBrush(Me.BackColor)
            ' The button face is first filled with the text box's back colour, so only the icon
            ' stands out.
            g.FillRectangle(br, Button1.ClientRectangle)
        End Using
        Using img As System.Drawing.Image = CType(vImg.GetObject("BkgImage"), System.Drawing.Image)
            ' The 14x14 icon is centred. For example, a width of 21 gives (21-14)/2 = 3.5, which
            ' CInt rounds to the even number 4, while a width of 20 gives 3.
            g.DrawImage(img, CInt((Button1.ClientSize.Width - 14) / 2), CInt((Button1.ClientSize.Height - 14) / 2), 14, 14)
        End Using
    End Sub

End Class
