' Lets the user add or edit a user group and pick its parent group from a drop-down list. Load
' fills the list, then either inserts a blank TUserGroup row (operation 35010) or loads the row
' for iUseGroupID, and binds the panel to that row. The selection handler keeps iCmbSeleID and
' iIdentityID matched to the chosen parent, and btnPSure writes both into the row before saving.
' When saving, the group's TUserGroupFunc rows may also be rebuilt from the parent, and both data
' sets go to PUpdate2 together.
Option Explicit On


Imports SystemShare
Imports System.Data
Imports System.Windows.Forms

Public Class UserGroupForm
    Inherits UIUser

    '所选择上层权限组ID
    Private iCmbSeleID As Integer
    '所修改的用户组原隶属组ID
    Private iModifyParentID As Integer
    '传入ID值 用于修改
    Public iUseGroupID As Integer
    ''' <summary>
    ''' Rows must stay in list order, because the selection handler reads them by SelectedIndex.
    ''' </summary>
    Private cmbDS As DataSet
    Private oFindRow() As DataRow
    Private objDataset2 As DataSet

    Private Sub UserGroupForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        '用户隶属组下拉
        If SystemShare.SystemPara.iVerID = 10 Then
            '仅酒店版 
            cmbDS = objClientData.PSelect("TUserGroup", "  Where JIdentityID > 0 and JID not in (3,10) ")
        ElseIf Strings.Right(SystemShare.AboutSoftWare.iUserRegCode, 1) = 6 Then
            '仅KTV版 
            cmbDS = objClientData.PSelect("TUserGroup", "  Where JID in (1,6) ")
        ElseIf iFunctionID = 80115 Then
            cmbDS = objClientData.PSelect("TUserGroup", " where JID not in (3,4,5,7,8) Order By JID")
        Else
            cmbDS = objClientData.PSelect("TUserGroup", "  Where JIdentityID > 0")
        End If

        cmbJParentGroupID.DataSource = cmbDS.Tables(0)
        cmbJParentGroupID.DisplayMember = "JGroupName"
        cmbJParentGroupID.ValueMember = "JID"

        ' A new row starts with an empty name and a zero parent and identity, and a positive
        ' iUseGroupID becomes the default parent.
        If iOperationID = 35010 Then
            objDataSet = objClientData.PBuildDataSet("TUserGroup")
            objRow = objSystemLogic.PInsertRows(objDataSet)
            objRow("JGroupName") = ""
            objRow("JParentGroupID") = 0
            objRow("JIdentityID") = 0

            If iUseGroupID > 0 Then
                cmbJParentGroupID.SelectedValue = iUseGroupID
            End If
        Else
            sSeleCon = " Where JID = " & iUseGroupID
            objDataSet = objClientData.PSelect("TUserGroup", sSeleCon)
            objRow = objDataSet.Tables(0).Rows(0)
            ' Holds the parent as it was loaded, so btnPSure can tell whether it changed.
            iModifyParentID = objRow("JParentGroupID")

            If cmbDS.Tables(0).Rows.Count > 0 Then
                oFindRow = cmbDS.Tables(0).Select("JID = " & objRow("JParentGroupID"))
                ' Setting Text on the drop-down list selects the matching item, which refreshes
                ' iCmbSeleID and iIdentityID to the current parent. A parent missing from the list
                ' keeps the stored values until another group is picked.
                If oFindRow.Length > 0 Then
                    cmbJParentGroupID.Text = oFindRow(0)("JGroupName")
                Else
                    iCmbSeleID = iModifyParentID
                    iIdentityID = objRow("JIdentityID")
                End If
            End If

            ' A group that is its own parent is shown read-only, with the confirm button off.
            If objRow("JParentGroupID") = objRow("JID") Then
                cmbJParentGroupID.Enabled = False
                txtJGroupName.Enabled = False
                btnPSure.Enabled = False
            Else
                cmbJParentGroupID.Enabled = True
            End If

        End If

        PAutoBind(pnlUIUser, objDataSet)
        ' Bound edits stay pending until btnPSure calls EndEdit.
        objRow.BeginEdit()
    End Sub


    Private Sub txtJGroupName_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtJGroupName.Leave
    End Sub

    Private Sub btnPSure_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPSure.Click
        Dim i As Integer
        '上层组ID
        objRow("JParentGroupID") = iCmbSeleID

        objRow("JIdentityID") = iIdentityID
        objRow.EndEdit()

        If iOperationID = 35010 Then
            '如果 是收银小组 直接保存 不进入权限
            If iIdentityID = 7 Then
                If objClientData.PUpdate(objDataSet) Then
                    objMsg.PMsgIDFromXml(60020)
                End If
                '非收银小组 初始化权限设置
            Else
                ' A new group's rights are built from the chosen parent with flag 1.
                objDataset2 = PSetUserPower(iCmbSeleID, "TUserGroupFunc", 1)
                objClientData.PUpdate2(objDataSet, objDataset2)
            End If
            '如果隶属组没改不调整权限
        ElseIf iCmbSeleID = iModifyParentID Then

            ' When the parent is unchanged, only the group row is saved and its rights stay as
            ' they are.
            If objClientData.PUpdate(objDataSet) Then
                objMsg.PMsgIDFromXml(60020)
            End If
        Else
            objMsg.PMsgIDFromXml(60100)
            Dim objDSPower As DataSet

            ' When the parent has changed, rights built from the new parent with flag 0 replace
            ' all of the group's existing rights.
            objDSPower = PSetUserPower(iCmbSeleID, "TUserGroupFunc", 0)

            objDataset2 = objClientData.PSelect("TUserGroupFunc", " Where JUserGroupID =" & objRow("JID"))
            ' Delete marks loaded rows as Deleted rather than removing them, so index i stays
            ' valid and the deletions reach PUpdate2.
            For i = 0 To objDataset2.Tables(0).Rows.Count - 1
                objDataset2.Tables(0).Rows(i).Delete()
            Next

            ' Merge adds the new rights, ignores columns that objDataset2 lacks, and keeps the
            ' Deleted marks.
            objDataset2.Merge(objDSPower, True, MissingSchemaAction.Ignore)


            objClientData.PUpdate2(objDataSet, objDataset2)

        End If
        ' The form closes on every path, whatever PUpdate returned.
        Me.Close()
    End Sub

    Private Sub btnPCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPCancel.Click
        Me.Close()
    End Sub

    Private Sub cmbJParentGroupID_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbJParentGroupID.SelectedIndexChanged
        If cmbDS.Tables(0).Rows.Count > 0 Then
            ' For example, picking the third list item reads Rows(2).
            iCmbSeleID = cmbDS.Tables(0).Rows(cmbJParentGroupID.SelectedIndex)("JID")
            iIdentityID = cmbDS.Tables(0).Rows(cmbJParentGroupID.SelectedIndex)("JIdentityID")
        End If
    End Sub
End Class
