Imports System.Reflection
Imports Xunit
Imports ClientDataManage

' Messages, the SMS account and group SMS, system parameters, Excel export of yes/no columns, page setup and
' goods photos, through the clients' own forms against a new account set (001's AccountSet restores
' the template into the SQL Server stand-in) with the middle layer in-process. Needs PostgreSQL with role sa / password sa.
Public Class MessageTests
    Private Shared ReadOnly oServer As SqlServerStandIn.TdsServer = TestServer.PStartStandIn()
    Private Shared ReadOnly iCreate As Integer
    Private Shared ReadOnly sError As String = ""

    Shared Sub New()
        iCreate = TestServer.PCreateAccountSet("MELVARIX9950", sError)
        PExecute(oServer, "MELVARIX9950", "INSERT TUser (JUserCode,JUserName,JUserGroupID,JSendInformID) VALUES ('u2','张三',1,1),('u3','李四',1,1) " &
                 "INSERT TMemberCard (JEmpCode,JEmpName,JMobileNumber) VALUES ('M01','王五','13800000001'),('M02','赵六','13800000002')")
        TestServer.PUseMiddleLayer(9950, 1)
        For Each f In GetType(BasicClientData).GetFields().Where(Function(x) x.IsStatic AndAlso x.FieldType.IsInterface)
            If Runtime.Remoting.RemotingServices.IsTransparentProxy(f.GetValue(Nothing)) Then f.SetValue(Nothing, Nothing)
        Next
        ClientPara.iUserID = 1 : ClientPara.sUserName = "admin"
        ClientPara.iCurYear = 2024 : ClientPara.iCurMonth = 3
    End Sub

    ' Modal windows (message boxes, the photo window) are closed after a while; oShown gets each one's text.
    Private Shared Function PCloseModals(ByVal oShown As List(Of String)) As IDisposable
        Dim oTimer As New Windows.Forms.Timer With {.Interval = 1500}
        AddHandler oTimer.Tick, Sub()
                                    For Each f In Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form).Where(Function(x) x.Modal).ToArray
                                        Dim oText = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                                        Dim oPic = f.Controls.OfType(Of Windows.Forms.PictureBox).FirstOrDefault
                                        oShown.Add(If(oText IsNot Nothing, CStr(oText.GetValue(f)), If(oPic?.Image IsNot Nothing, "picture " & oPic.Image.Width, f.Text)))
                                        f.Close()
                                    Next
                                End Sub
        oTimer.Start()
        Return oTimer
    End Function

    ' A job whose windows show modal ones, on a thread of its own (its own message queue: a form that an earlier test
    ' closed can leave a quit in the test thread's queue, which would end the next modal window at once).
    Private Shared Sub PRunWithModals(ByVal oShown As List(Of String), ByVal oJob As Action)
        Dim oError As Exception = Nothing
        Dim oThread As New Threading.Thread(Sub()
                                                Try
                                                    Using PCloseModals(oShown) : oJob() : End Using
                                                Catch ex As Exception
                                                    oError = ex
                                                End Try
                                            End Sub)
        oThread.SetApartmentState(Threading.ApartmentState.STA)
        oThread.Start()
        oThread.Join()
        If oError IsNot Nothing Then Throw New Exception("in the job", oError)
    End Sub

    Private Shared Function PCall(ByVal o As Object, ByVal sName As String, ByVal ParamArray args() As Object) As Object
        Return o.GetType().GetMethod(sName, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(o, args)
    End Function

    Private Shared Function PField(ByVal o As Object, ByVal oType As Type, ByVal sName As String) As Object
        Return oType.GetField(sName, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(o)
    End Function

    ' 信息交流: a message to one user is read once by that user's receiving check; 全部用户 (10000) reaches every other user.
    <Fact>
    Public Sub MessagesReachTheirUsers()
        Assert.True(iCreate = 1, sError)
        UserManage.LoginSoftWare.objClientData = ClientShare.UISupportForm.objClientData
        Call New UserManage.LoginSoftWare().PGetDataForAllUserDS() ' the log-in's user list with 群发 900 and 全部 10000
        Dim f = ClientShare.MsgExchangeForm.getMyInstance
        f.Show()
        f.PLoad()
        f.cmbJUserID.SelectedValue = 2
        f.rtxInput.Text = "下午开会"
        f.btnPSend.PerformClick()
        Dim oData = ClientShare.UISupportForm.objClientData
        Assert.Contains("下午开会", oData.PClientChkMsg(2))
        Assert.Equal("", oData.PClientChkMsg(2))
        Assert.Equal("", oData.PClientChkMsg(3))
        f.cmbJUserID.SelectedValue = 10000
        PCall(f, "cmbJUserID_SelectionChangeCommitted", f, EventArgs.Empty)
        f.rtxInput.Text = "盘点"
        f.btnPSend.PerformClick()
        Assert.Contains("盘点", oData.PClientChkMsg(2))
        Assert.Contains("盘点", oData.PClientChkMsg(3))
        f.Close()
    End Sub

    ' 短信账户设置 (80113) saves the parameter rows though most of them hold ''; 群发短信 (80114) sends the typed text to the
    ' chosen members through SendMessage into the JL_ISP stand-in's sent file, and a wrong account is refused with PMessage's text.
    <Fact>
    Public Sub SmsAccountSavedAndGroupSmsSent()
        Assert.True(iCreate = 1, sError)
        Dim oShown As New List(Of String)
        Dim bSaved, bSentRefused As Boolean
        Dim sRefused As String = ""
        IO.File.Delete("JL_ISP_Sent.txt")
        PRunWithModals(oShown, Sub()
                                   Dim a As New BasicEdit.SMAccount
                                   PCall(a, "PLoadData")
                                   Dim t = CType(PField(a, GetType(ClientShare.UISupportForm), "objDataSet"), DataSet).Tables(0)
                                   t.Select("JID = 41101")(0)("JParaText") = "127.0.0.1" : t.Select("JID = 41101")(0)("JPara") = 8090
                                   t.Select("JID = 41102")(0)("JParaText") = "shop"
                                   bSaved = CBool(PCall(a, "PSave"))
                                   Using s As New BasicEdit.SMSend
                                       s.Show()
                                       Dim g = CType(PField(s, GetType(BasicEdit.BasicGridForm), "_flgBasic"), C1.Win.C1FlexGrid.C1FlexGrid)
                                       g.Row = g.Rows.Fixed : g.RowSel = g.Rows.Fixed + 1
                                       CType(PField(s, GetType(BasicEdit.SMSend), "_txtPText"), Windows.Forms.TextBox).Text = "新品到店"
                                       Dim btn = CType(PField(s, GetType(BasicEdit.SMSend), "_btnPSend"), Windows.Forms.Button)
                                       btn.PerformClick() ' no password yet
                                       sRefused = oShown.LastOrDefault
                                       bSentRefused = IO.File.Exists("JL_ISP_Sent.txt")
                                       PExecute(oServer, "MELVARIX9950", "UPDATE TSystemPara SET JParaText = 'secret' WHERE JID = 41103")
                                       btn.PerformClick()
                                   End Using
                               End Sub)
        Assert.True(bSaved, String.Join(" ", oShown))
        Assert.Equal(New SystemShare.MsgShow().PReadMsgXml(60347), sRefused)
        Assert.False(bSentRefused)
        Dim sSent = IO.File.ReadAllText("JL_ISP_Sent.txt")
        IO.File.Delete("JL_ISP_Sent.txt")
        Assert.Contains("13800000001", sSent)
        Assert.Contains("13800000002", sSent)
        Assert.Contains("新品到店", sSent)
    End Sub

    ' Excel export: a yes/no column is written as the number 1 or 0, not as True/False in a number cell.
    <Fact>
    Public Sub ExcelExportWritesYesNoAsNumbers()
        Dim t As New DataTable("T")
        t.Columns.Add("JName") : t.Columns.Add("JSex", GetType(Boolean))
        t.Rows.Add("a", True) : t.Rows.Add("b", False)
        Using g As New C1.Win.C1FlexGrid.C1FlexGrid
            Dim ds As New DataSet : ds.Tables.Add(t)
            g.SetDataBinding(ds, "T")
            Dim p As New ClientShare.Print With {.bThreadWaning = True}
            p.PExportExcelByReport(g, "ExportBool", New Windows.Forms.Control() {}, g.Rows.Fixed)
        End Using
        Dim sFile = IO.Path.Combine(IO.Path.GetTempPath, "ExportBool.xls")
        Dim sXml = IO.File.ReadAllText(sFile)
        IO.File.Delete(sFile)
        Assert.DoesNotContain(">True<", sXml)
        Assert.DoesNotContain(">False<", sXml)
        Assert.Contains("ss:Type=""Number"">1<", sXml)
        Assert.Contains("ss:Type=""Number"">0<", sXml)
    End Sub

    ' 销售统计表 (61206) prints: its page setup is read for the print preview.
    <Fact>
    Public Sub SaleStatisticsHasPageSetupForPreview()
        Assert.True(iCreate = 1, sError)
        Using f As New QueryClient.TSReportOutputForm With {.iReportJID = 61206, .bIsTransfer = True, .bStandard = True,
                .sVSelectCondition = " where JBillDate >= '2024-03-01' and JBillDate < '2024-04-01'", .sJBillDate1 = "2024-03-01", .sJBillDate2 = "2024-03-31"}
            f.Show()
            PCall(f, "PGetPrintPreviewValue")
            Dim t = CType(PField(f, GetType(QueryClient.TSReportOutputForm), "oDSPageSetup"), DataSet).Tables(0)
            Assert.Equal("A4", t.Rows(0)("JPaperName"))
        End Using
    End Sub

    ' A goods record takes a picture file into JPhoto and saves it; the report viewer's 图片 shows it, and says so where
    ' a goods has none.
    <Fact>
    Public Sub GoodsPhotoSavedAndShown()
        Assert.True(iCreate = 1, sError)
        Dim sFile = IO.Path.Combine(IO.Path.GetTempPath, "goods29.png")
        Using b As New Drawing.Bitmap(40, 30) : b.Save(sFile, Drawing.Imaging.ImageFormat.Png) : End Using
        Dim oShown As New List(Of String)
        Using PCloseModals(oShown)
            For Each sCode In {"P-01", "P-02"}
                Dim g As New BasicEdit.GoodsForm With {.iOperationID = 35010}
                PCall(g, "PLoadRecord")
                Dim r = CType(PField(g, GetType(ClientShare.UISupportForm), "objDataSet"), DataSet).Tables(0).Rows(0)
                r("JGoodsCode") = sCode : r("JGoodsName") = "相框"
                If sCode = "P-01" Then PCall(g, "PLoadPhoto", sFile)
                Assert.True(CBool(PCall(g, "PSave")))
            Next
        End Using
        PRunWithModals(oShown, Sub()
                                   Using f As New QueryClient.TSReportOutputForm
                                       PCall(f, "PUseDisplayPhoto", "P-01", "JGoodsCode")
                                       PCall(f, "PUseDisplayPhoto", "P-02", "JGoodsCode")
                                   End Using
                               End Sub)
        IO.File.Delete(sFile)
        Assert.Equal({"picture 40", "该货品没有照片。"}, oShown.ToArray)
    End Sub

    ' 删除本月以后数据 (MDIForm5's PDeleteNowMonth, answered Yes, by user 1 in 2024/3): a history bill of a later month
    ' goes with its detail rows.
    <Fact>
    Public Sub MonthDeleteTakesLaterHistoryDetailRows()
        Assert.True(iCreate = 1, sError)
        PExecute(oServer, "MELVARIX9950", "INSERT TPosBillHist (JBillID,JBillDate) VALUES (99504,'2024-04-10') INSERT TPosGridHist (JBillID,JGoodsID) VALUES (99504,1)")
        MELVARIX.MDIForm5.objClientData = ClientShare.UISupportForm.objClientData
        Dim oShown As New List(Of String)
        PRunWithModals(oShown, Sub()
                                   Dim oYes As New Windows.Forms.Timer With {.Interval = 300}
                                   AddHandler oYes.Tick, Sub()
                                                             For Each m In Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form).Where(Function(x) x.Modal).ToArray
                                                                 m.DialogResult = Windows.Forms.DialogResult.Yes
                                                             Next
                                                         End Sub
                                   oYes.Start()
                                   Using f As New MELVARIX.MDIForm5 : PCall(f, "PDeleteNowMonth") : End Using
                                   oYes.Stop()
                               End Sub)
        Using c As New Data.SqlClient.SqlConnection("data source=127.0.0.1," & oServer.iPort & ";initial Catalog=MELVARIX9950;user id=sa;password=sa")
            c.Open()
            Using cmd As New Data.SqlClient.SqlCommand("SELECT COUNT(*) FROM TPosGridHist WHERE JBillID = 99504", c)
                Assert.Equal(0, CInt(cmd.ExecuteScalar()))
            End Using
        End Using
    End Sub

End Class
