''' <summary>
''' 报表抬头的条件标签排版：PSingleDisplay 记下要显示或隐去的控件，PAutoDispose 把显示的控件按列自动排开
''' （起点 x、y，列距 ixRemove，行距 iyRemove），再按内容调整容器高度与下方控件位置。
''' </summary>
Public Class ControlFix

    Public x As Integer
    Public y As Integer
    Public ixRemove As Integer
    Public iyRemove As Integer
    ' 被隐去的控件（窗体未显示前 Visible 读不出设定值，故另记）
    Private oHidden As New List(Of Control)

    Public Sub PSingleDisplay(ByVal oControl As Control, ByVal bDisplay As Boolean)
        oControl.Visible = bDisplay
        oHidden.Remove(oControl)
        If Not bDisplay Then oHidden.Add(oControl)
    End Sub

    ''' <summary>容器中未隐去的控件按原来的先后（自上而下、自左而右）每行 iCols 个排开。</summary>
    Public Sub PAutoDispose(ByVal oContainer As Control, ByVal iCols As Integer)
        Dim oShown As List(Of Control) = oContainer.Controls.Cast(Of Control).Where(Function(c) Not oHidden.Contains(c)).OrderBy(Function(c) c.Top).ThenBy(Function(c) c.Left).ToList
        For i As Integer = 0 To oShown.Count - 1
            oShown(i).Location = New Point(x + (i Mod iCols) * ixRemove, y + (i \ iCols) * iyRemove)
        Next
    End Sub

    ''' <summary>容器高度收到最下面一个显示的控件为止，再加 iAdd。</summary>
    Public Sub PGetHightOfContainer(ByVal oContainer As Control, ByVal iAdd As Integer)
        Dim iBottom As Integer = 0
        For Each oControl As Control In oContainer.Controls
            If Not oHidden.Contains(oControl) Then iBottom = Math.Max(iBottom, oControl.Bottom)
        Next
        oContainer.Height = iBottom + iAdd
    End Sub

    ''' <summary>外层容器高度到内层容器底边为止，再加 iAdd。</summary>
    Public Sub PContainerHeight(ByVal oOuter As Control, ByVal oInner As Control, ByVal iAdd As Integer)
        oOuter.Height = oInner.Bottom + iAdd
    End Sub

    ''' <summary>控件移到参照控件底边之下（iAdd 为间距）。</summary>
    Public Sub PChangeYToLastControl(ByVal oControl As Control, ByVal oAbove As Control, ByVal iAdd As Integer)
        oControl.Top = oAbove.Bottom + iAdd
    End Sub

End Class
