' Extends ComboBox to keep its own copies of the selected index, text and integer value, refreshed
' on each selection change. uSetDataBinding sets bNoBinding to False while it assigns DataSource
' and the members, so selection changes raised by binding do not touch the copies, then sets it
' back to True.
Imports System.ComponentModel
Imports System.ComponentModel.Design

<ToolboxItem(False)> Public Class uscComboBox
    Inherits System.Windows.Forms.ComboBox
    Private iIndex As Integer
    Private sText As String
    Private iValue As Integer
    ''' <summary>
    ''' Starts True so selections made before any binding are still recorded.
    ''' </summary>
    Private bNoBinding As Boolean = True

    Public Sub New()
        MyBase.New()
        '通过调用 InitializeComponent()可启用组件设计器方法和将组件放到设计图面上。
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' uValue is updated only when SelectedValue is an Int32; with a string ValueMember, or none,
    ''' so that SelectedValue is the item itself, it keeps its earlier value, 0 at first.
    ''' </summary>
    Public Overridable Sub uscComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SelectedIndexChanged
        If bNoBinding Then
            Try
                uIndex = SelectedIndex
                uText = Text
                If SelectedValue IsNot Nothing AndAlso SelectedValue.GetType() Is System.Type.GetType("System.Int32") Then
                    uValue = SelectedValue
                End If
            Catch ex As Exception
                MsgBox(ex.ToString)
            End Try
        End If
    End Sub

    '##########################################################
    ' 功能   :	为索引赋值和取值
    '
    ' 参数   :	iIndex - 索引 Integer
    '##########################################################

    <Description("索引."), Category("UscControl")> _
    Public Property uIndex() As Integer
        Get
            uIndex = iIndex
        End Get
        Set(ByVal Value As Integer)
            iIndex = Value
        End Set
    End Property


    '##########################################################
    ' 功能   :	为text赋值和取值
    '
    ' 参数   :	sText - text String
    '##########################################################

    <Description("text值."), Category("UscControl")> _
   Public Property uText() As String
        Get
            uText = sText
        End Get
        Set(ByVal Value As String)
            sText = Value
        End Set
    End Property

    '##########################################################
    ' 功能   :	为value赋值和取值
    '
    ' 参数   :	iValue - value Integer
    '##########################################################

    <Description("value值."), Category("UscControl")> Public Property uValue() As Integer
        Get
            uValue = iValue
        End Get
        Set(ByVal Value As Integer)
            iValue = Value
        End Set
    End Property


    '##########################################################
    ' 功能   :	取值
    '
    ' 参数   :	bNoBinding As Boolean
    '##########################################################

    <Description("是否正在绑定,True表示已经绑定完成."), Category("UscControl")> Public ReadOnly Property uNoBinding() As Boolean
        Get
            uNoBinding = bNoBinding
        End Get
    End Property

    '##########################################################
    ' 功能   :	设置datasource/valuememmber/ displaymember
    '
    ' 参数   :	oDataSource - datasource，
    '           sDisplayMember - displaymember
    '           sValueMember - valuemember
    '##########################################################

    Overloads Sub uSetDataBinding(ByVal oDataSource As Object, ByVal sDisplayMember As String, Optional ByVal sValueMember As String = Nothing)
        ' Setting DataSource can raise SelectedIndexChanged before ValueMember and DisplayMember
        ' are set, so the handler is held off until all three are assigned. Passing Nothing for a
        ' member leaves its earlier setting.
        bNoBinding = False
        DataSource = oDataSource
        If sValueMember IsNot Nothing Then
            ValueMember = sValueMember
        End If
        If sDisplayMember IsNot Nothing Then
            DisplayMember = sDisplayMember
        End If
        bNoBinding = True
    End Sub

End Class
