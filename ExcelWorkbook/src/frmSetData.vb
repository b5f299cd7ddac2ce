''' <summary>
''' Lets the user pick a field from a DataTable shown in a grid, storing the chosen cell's text in
''' square brackets in sData before closing. The caller sets oDT and sLanguage before the form
''' loads; Load binds the table, then relabels the controls. Cancel closes with sData unchanged.
''' </summary>
Public Class frmSetData

    Public sData As String
    Public oDT As System.Data.DataTable
    ''' <summary>
    ''' "CN" keeps the designer's Simplified Chinese text, "TC" converts it to Traditional and any
    ''' other non-empty value switches to English; an empty value leaves the labels as designed.
    ''' </summary>
    Public sLanguage As String = "CN"

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub frmSetData_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Me.oDT IsNot Nothing Then
            dtgCellData.DataSource = Me.oDT
            ' The header is set only when a table is bound, since Columns(0) exists only then;
            ' PConvertLanguage may replace it afterwards.
            dtgCellData.Columns(0).HeaderText = "数据字段"
        End If
        PConvertLanguage()
    End Sub

    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaintBackground(e)
        ' Painting is skipped for an empty client area, because LinearGradientBrush throws on a
        ' rectangle with zero width or height.
        If Me.ClientRectangle <> New Rectangle(0, 0, 0, 0) And Me.ClientSize.Width > 0 And Me.ClientSize.Height > 0 Then
            Using oBrush As New Drawing2D.LinearGradientBrush(Me.ClientRectangle, Color.FromArgb(252, 252, 254), _
                                    Color.FromKnownColor(KnownColor.Control), 45)
                e.Graphics.FillRectangle(oBrush, Me.ClientRectangle)
            End Using
        End If
    End Sub

    Private Sub dtgCellData_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtgCellData.DoubleClick
        If dtgCellData.Rows.Count > 0 Then
            ' Uses whichever cell is current, in any column; a cell holding 部门 yields "[部门]".
            Me.sData = "[" & dtgCellData.CurrentCell.Value.ToString & "]"
            Me.Close()
        End If
    End Sub

    Private Sub PConvertLanguage()
        If sLanguage.Length > 0 Then
            Select Case sLanguage
                Case "CN"
                    ''不用转换
                Case "TC"
                    Me.btnOK.Text = StrConv(Me.btnOK.Text, VbStrConv.TraditionalChinese)
                    Me.btnCancel.Text = StrConv(Me.btnCancel.Text, VbStrConv.TraditionalChinese)
                    Me.Text = StrConv(Me.Text, VbStrConv.TraditionalChinese)
                    If Me.oDT IsNot Nothing Then
                        Me.dtgCellData.Columns(0).HeaderText = StrConv("数据字段", VbStrConv.TraditionalChinese)
                    End If
                Case Else
                    Me.btnOK.Text = "Ok"
                    Me.btnCancel.Text = "Cancel"
                    Me.Text = "choose data field"
                    If Me.oDT IsNot Nothing Then
                        Me.dtgCellData.Columns(0).HeaderText = "data field"
                    End If
            End Select
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' OK reuses the double-click logic, so it sets sData and closes only when the grid has
        ' rows; with no rows the form stays open.
        Me.dtgCellData_DoubleClick(Nothing, Nothing)
    End Sub
End Class
