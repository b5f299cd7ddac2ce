' Shows a pick-list dialog: on load it selects the configured columns from the configured table,
' binds the first result table to the grid through oBindingSource, and labels the columns and
' search boxes from a comma-separated caption list. Typing in a search box filters the rows, and
' confirming or double-clicking stores the current row in uReturnRow before closing. The
' u-properties must be set before the form loads, and the caller reads uReturnRow after it closes.
Imports System.Data.SqlClient
Imports System.Drawing.Drawing2D

Public Class frmChooseGrid
    Private oSqlDBAccess As New UscControlShare()
    Private objDataSet As DataSet
    ''' <summary>
    ''' Sits between the loaded table and the grid, so its Filter narrows the visible rows and its
    ''' Current is the row handed back.
    ''' </summary>
    Public oBindingSource As New BindingSource

    ''' <summary>
    ''' Stays Nothing until a button or a double-click sets it, so closing the window any other way
    ''' leaves the earlier value.
    ''' </summary>
    Private oReturnRow As DataRowView
    Private sAppendCondition As String
    Private sTableName As String
    Private sFieldsColName As String = ""
    Private sFieldsColCaption As String = ""
    Private sCodeField As String
    Private sNameField As String

    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaintBackground(e)
        ' A LinearGradientBrush cannot be built on a rectangle with no width or height, so
        ' painting is skipped then.
        If Me.ClientRectangle <> New System.Drawing.Rectangle(0, 0, 0, 0) And Me.ClientSize.Width > 0 And Me.ClientSize.Height > 0 Then
            Using oBrush As New System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, _
                    Color.FromArgb(252, 252, 254), _
                    SystemColors.Control, _
                    45.0F)
                e.Graphics.FillRectangle(oBrush, Me.ClientRectangle)
            End Using
        End If

    End Sub

    ''' <summary>
    ''' Reads the u-properties, so they must be assigned before the form is shown; a failure in the
    ''' query or binding is shown in a message box instead of being raised.
    ''' </summary>
    Private Sub frmChooseGrid_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim iIndex As Integer
        Dim sFLD() As String
        Try
            ' The WHERE clause is added only for a non-empty condition; the column list and table
            ' name go in as given.
            If sAppendCondition <> "" Then
                objDataSet = oSqlDBAccess.PRunCmd("select " & sFieldsColName & " from " & sTableName & " WHERE " & sAppendCondition)
            Else
                objDataSet = oSqlDBAccess.PRunCmd("select " & sFieldsColName & " from " & sTableName)
            End If


            oBindingSource.DataSource = objDataSet.Tables(0)
            DataGridView1.DataSource = oBindingSource
            With sFieldsColCaption
                .Replace(",", ",")
                sFLD = Split(sFieldsColCaption, ",")
                Dim sFieldsName() As String
                Dim oColumn As DataGridViewColumn
                ' Captions pair with columns by position, and the hidden JID column still takes
                ' one: with columns "JID,Code,Name" and captions "Id,Code No,Name", Code gets
                ' "Code No" from index 1.
                For iIndex = 0 To DataGridView1.Columns.Count - 1
                    oColumn = DataGridView1.Columns.Item(iIndex)
                    If oColumn.DataPropertyName = "JID" Then
                        oColumn.Visible = False
                    Else
                        If sFLD.Length > iIndex Then

                            oColumn.HeaderText = sFLD(iIndex)
                        End If
                        oColumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                    End If
                Next

                sFieldsColName.Replace(",", ",")
                sFieldsName = Split(sFieldsColName, ",")
                ' Array.IndexOf needs an exact, case-sensitive match, so a space after a comma in
                ' uFieldsColName stops the field being found and the label keeps its designer
                ' text.
                iIndex = Array.IndexOf(sFieldsName, sCodeField)
                If iIndex >= 0 Then
                    If sFLD.Length > iIndex Then
                        lblJClassCode.Text = sFLD(iIndex)
                    End If
                End If
                iIndex = Array.IndexOf(sFieldsName, sNameField)
                If iIndex >= 0 Then
                    If sFLD.Length > iIndex Then
                        lblJClassName.Text = sFLD(iIndex)
                    End If
                End If
            End With
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Prepares typed text for a DataView LIKE pattern: brackets and the * and % wildcards are
    ''' wrapped in brackets so they match literally, and a single quote is doubled so it cannot end
    ''' the string literal; a%b'c becomes a[%]b''c.
    ''' </summary>
    Private Function EscapeLikeValue(ByVal sValue As String) As String
        Dim sb As New System.Text.StringBuilder()
        For Each ch As Char In sValue
            Select Case ch
                Case "["c, "]"c, "*"c, "%"c
                    sb.Append("[").Append(ch).Append("]")
                Case "'"c
                    sb.Append("''")
                Case Else
                    sb.Append(ch)
            End Select
        Next
        Return sb.ToString()
    End Function

    Private Sub txtJClassCode_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtJClassCode.TextChanged
        ' Each search box replaces the whole Filter, so typing here drops any filter set from the
        ' name box, and the reverse.
        oBindingSource.Filter = sCodeField + " like '%" + EscapeLikeValue(txtJClassCode.Text) + "%'"
    End Sub

    Private Sub txtJClassName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtJClassName.TextChanged
        oBindingSource.Filter = sNameField + " like '%" + EscapeLikeValue(txtJClassName.Text) + "%'"
    End Sub

    Private Sub btnSure_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSure.Click
        ' Current is Nothing when the filter leaves no rows, so the caller can receive Nothing
        ' even after confirming.
        Me.uReturnRow = oBindingSource.Current
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.uReturnRow = Nothing
        Me.Close()
    End Sub

    Public Property uReturnRow() As DataRowView
        Get
            uReturnRow = oReturnRow
        End Get
        Set(ByVal Value As DataRowView)
            oReturnRow = Value
        End Set
    End Property

    Public Property uAppendCondition() As String
        Get
            uAppendCondition = sAppendCondition
        End Get
        Set(ByVal Value As String)
            sAppendCondition = Value
        End Set
    End Property

    Public Property uTableName() As String
        Get
            uTableName = sTableName
        End Get
        Set(ByVal Value As String)
            sTableName = Value
        End Set
    End Property

    ''' <summary>
    ''' Inserted into the SELECT and also split on commas to find uCodeField and uNameField.
    ''' </summary>
    Public Property uFieldsColName() As String
        Get
            uFieldsColName = sFieldsColName
        End Get
        Set(ByVal Value As String)
            sFieldsColName = Value
        End Set
    End Property

    Public Property uFieldsColCaption() As String
        Get
            uFieldsColCaption = sFieldsColCaption
        End Get
        Set(ByVal Value As String)
            sFieldsColCaption = Value
        End Set
    End Property

    ''' <summary>
    ''' Column searched by the code box; it goes into the Filter expression unescaped.
    ''' </summary>
    Public Property uCodeField() As String
        Get
            uCodeField = sCodeField
        End Get
        Set(ByVal Value As String)
            sCodeField = Value
        End Set
    End Property

    Public Property uNameField() As String
        Get
            uNameField = sNameField
        End Get
        Set(ByVal Value As String)
            sNameField = Value
        End Set
    End Property

    Private Sub DataGridView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridView1.DoubleClick
        Me.uReturnRow = oBindingSource.Current
        Me.Close()
    End Sub
End Class
