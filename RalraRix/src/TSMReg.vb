' Shows and records the mobile licence registration. On load it reads SMobileLicence.xml beside
' the executable, creating it on first run with an empty table that carries its schema, and locks
' the form if the stored user ID and code pass PChkMobileReg. Clicking register checks the typed
' code the same way, then replaces the file's single row and saves it with its schema, so the next
' load reads typed columns.
Imports System.Xml
Imports SystemShare

Public Class TSMReg
    Inherits UISer
    Private objSysFunc As New sysFunction
    Private objDS As New DataSet
    Private sFilePath As String = Application.StartupPath & _
                                      "\SMobileLicence.xml"
    Private objMsg As New MsgShow
    ''' <summary>
    ''' 窗体加载
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub TSMReg_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim iRegCode As Integer
        Dim iUserID As Integer = ServerMangBasic.iUnitID
        ' The default "0" fails the 15-character check below, so a missing or empty licence leaves
        ' the registration panel open.
        Dim [sTep] As String = "0"
        Dim mSTempDT As DataTable
        If IO.File.Exists(sFilePath) = False Then
            ' The handle from File.Create is closed at once so that WriteXml can reopen the path.
            IO.File.Create(sFilePath).Close()
            mSTempDT = New DataTable("TMobileLicence")
            mSTempDT.Columns.Add(New DataColumn("JUserID", GetType(Integer)))
            mSTempDT.Columns.Add(New DataColumn("JRegCode", GetType(String)))
            mSTempDT.AcceptChanges()
            mSTempDT.WriteXml(sFilePath, XmlWriteMode.WriteSchema)
        End If
        objDS.ReadXml(sFilePath)
        If objDS.Tables(0).Rows.Count > 0 Then
            iUserID = CInt(objDS.Tables(0).Rows(0).Item("JUserID"))
            [sTep] = CStr(objDS.Tables(0).Rows(0).Item("JRegCode"))
        End If

        ' The numeric part is the 10 characters after the first 3, dropping the last 2: for
        ' "ABC0000012345XY", Substring(3, 10) gives "0000012345", which parses to 12345; a
        ' non-negative PChkMobileReg result counts as registered.
        If Len([sTep]) = 15 AndAlso _
            Integer.TryParse([sTep].Substring(3, Len([sTep]) - 5), iRegCode) AndAlso _
            objSysFunc.PChkMobileReg(iUserID, CInt([sTep].Substring(3, Len([sTep]) - 5))) >= 0 Then
            pnlReg.Enabled = False
            txtUserCode.Text = iUserID.ToString
            txtRegCode.Text = [sTep]
            Me.Text = "已经注册"
        Else
            pnlReg.Enabled = True
            txtUserCode.Text = CStr(ServerMangBasic.iUnitID)
        End If
    End Sub
    ''' <summary>
    ''' 注册
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnReg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReg.Click
        Dim iNewRegCode As Integer
        Dim sNewRegCode As String
        sNewRegCode = txtRegCode.Text.Trim
        If Len(sNewRegCode) <> 15 Then
            objMsg.PMsgIDFromXml(CStr(60775))
            Exit Sub
        End If
        If Integer.TryParse(sNewRegCode.Substring(3, Len(sNewRegCode) - 5), iNewRegCode) Then
            If objSysFunc.PChkMobileReg(CInt(txtUserCode.Text), iNewRegCode) >= 0 Then
                ' Clearing first keeps the file to one row, which is the only row the load handler
                ' reads.
                objDS.Tables(0).Rows.Clear()
                Dim objNewRow As DataRow = objDS.Tables(0).NewRow
                objNewRow.Item(0) = txtUserCode.Text
                objNewRow.Item(1) = sNewRegCode
                objDS.Tables(0).Rows.Add(objNewRow)
                objDS.AcceptChanges()
                objDS.WriteXml(sFilePath, XmlWriteMode.WriteSchema)
                objMsg.PMsgIDFromXml(CStr(60778))
                Me.Close()
                Exit Sub
            End If
            objMsg.PMsgIDFromXml(CStr(60776))
            Exit Sub
        End If

        objMsg.PMsgIDFromXml(CStr(60775))
    End Sub
End Class
