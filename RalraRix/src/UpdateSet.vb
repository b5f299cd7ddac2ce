' Keeps an automatic-update interval in AutoUpdateSet.xml beside the executable, creating that
' file with one all-zero row when it is missing. On load, a JDay of zero selects rdbMode2 and
' disables the interval panel; any other value selects rdbMode1 and shows the day count.
' Confirming writes the choice back through the same DataSet filled at load, then starts or stops
' the server form's upgrade timer, shows a message and closes.
Imports SystemShare
Imports System.Data
Imports System.IO

Public Class UpdateSet

    Dim sFilePath As String = Application.StartupPath & "\AutoUpdateSet.xml"
    Dim objDS As DataSet = New DataSet
    Dim iDay As Integer
    Dim iIndex As Integer

    Private objMsg As MsgShow = New MsgShow

    Private Sub UpdateSet_Load(ByVal sender As System.Object, _
                               ByVal e As System.EventArgs) Handles MyBase.Load


        If File.Exists(sFilePath) = False Then
            ' Close releases the handle from File.Create so that WriteXml can open the same file.
            File.Create(sFilePath).Close()

            'Create data table
            Dim tabAutoUpdateSet As DataTable = New DataTable("TAutoUpdateSet")
            tabAutoUpdateSet.Columns.Add(New DataColumn("JDay", GetType(Integer)))
            tabAutoUpdateSet.Columns.Add(New DataColumn("JUpTime", GetType(String)))

            Dim drNew As DataRow
            drNew = tabAutoUpdateSet.NewRow
            drNew.Item(0) = 0
            drNew.Item(1) = 0
            tabAutoUpdateSet.Rows.Add(drNew)
            tabAutoUpdateSet.AcceptChanges()

            tabAutoUpdateSet.WriteXml(sFilePath, XmlWriteMode.WriteSchema)
        End If

        ' Because the file is written with WriteSchema, JDay reads back as Integer, and
        ' btnSure_Click relies on objDS having been filled here.
        objDS.ReadXml(sFilePath)
        If objDS.Tables(0).Rows.Count > 0 Then

            iDay = CType(objDS.Tables(0).Rows(0).Item("JDay"), Integer)

            If iDay = 0 Then
                rdbMode2.Checked = True
                pnlUpdate.Enabled = False
            Else
                rdbMode1.Checked = True
                pnlUpdate.Enabled = True
                nudUpdate.Value = iDay
            End If
        End If

    End Sub

    Private Sub btnSure_Click(ByVal sender As System.Object, _
                              ByVal e As System.EventArgs) Handles btnSure.Click

        '更新XML中相对应属性值
        If rdbMode1.Checked = True Then
            iDay = Convert.ToInt32(nudUpdate.Value)

        Else
            iDay = 0
        End If

        ' With no rows, nothing is changed, but the file is still rewritten below.
        If objDS.Tables(0).Rows.Count > 0 Then

            objDS.Tables(0).Rows(0).Item("JDay") = iDay
            ' TimeSpan.Parse reads a bare integer as days, so iDay 3 gives the date three days
            ' from now and 0 gives today.
            objDS.Tables(0).Rows(0).Item("JUpTime") = DateTime.Now.Add(TimeSpan.Parse(iDay.ToString())).Date.ToString()
        End If
        objDS.AcceptChanges()

        objDS.WriteXml(sFilePath, XmlWriteMode.WriteSchema)

        ' BeginInvoke queues PEnableTem on the form's message loop instead of running it
        ' immediately.
        Me.BeginInvoke(New PTmeEnable(AddressOf PEnableTem))
        objMsg.PMsgIDFromXml(CStr(60020))
        Me.Close()

    End Sub

    Private Delegate Sub PTmeEnable()
    Private Sub PEnableTem()
        If rdbMode1.Checked = True Then
            ServerManagerForm.tmeAutoUpgrade.Start()
        Else
            ServerManagerForm.tmeAutoUpgrade.Stop()
        End If

    End Sub

    Private Sub rdbMode2_CheckedChanged(ByVal sender As System.Object, _
                                        ByVal e As System.EventArgs) Handles rdbMode2.CheckedChanged
        pnlUpdate.Enabled = False
    End Sub

    Private Sub rdbMode1_CheckedChanged(ByVal sender As System.Object, _
                                        ByVal e As System.EventArgs) Handles rdbMode1.CheckedChanged
        pnlUpdate.Enabled = True
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
End Class
