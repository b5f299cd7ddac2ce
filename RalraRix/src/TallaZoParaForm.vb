' Edits the JTallaZoPara1 value in the first row of SAdminCon.xml through a numeric box. OK saves
' it and sets iHandOverID and bOk for the caller to read after the form closes, while Cancel only
' clears bOk.
Option Strict Off
Option Explicit On

Public Class TallaZoParaForm
    Inherits UISer
    Public iHandOverID As Integer
    Public bOk As Boolean

    Public Sub New()
        MyBase.New()
        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()
    End Sub

    Private Sub TallaZoPara_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        objDataset = oServerData.PReadXML("SAdminCon.xml")
        ' Assumes SAdminCon.xml holds at least one row.
        objRow = objDataset.Tables(0).Rows(0)
        nudTimeHandOver.Value = objRow("JTallaZoPara1")
    End Sub
    Private Sub btnPOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPOK.Click
        objRow("JTallaZoPara1") = nudTimeHandOver.Value
        iHandOverID = CInt(nudTimeHandOver.Value)

        Call oServerData.PWriteXML("SAdminCon.xml", objDataset)
        bOk = True
        Me.Close()
    End Sub

    Private Sub btnPCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPCancel.Click
        bOk = False
        Me.Close()
    End Sub
End Class
