Imports System.Windows.Forms
Imports Xunit

' 014's start (Sub Main picks the main window from AStationPara.dat) and its dispatcher
' (PEventInterface opens the class a function ID stands for), under Xvfb. A timer notes the type of
' every form that opens and closes it, so the log-in and the program's dialogs do not wait.
Public Class MelvarixTests

    Private Shared Function PRunClosing(ByVal fAct As Action) As List(Of Type)
        Dim lSeen As New List(Of Type)
        Dim lOld = Application.OpenForms.Cast(Of Form).ToList
        Dim t As New Timer With {.Interval = 300}
        AddHandler t.Tick, Sub()
                               ClientDataManage.ClientPara.iStartStep = 0 ' closing asks nothing
                               For Each f As Form In Application.OpenForms.Cast(Of Form).Except(lOld).ToList
                                   lSeen.Add(f.GetType) : f.Close()
                               Next
                           End Sub
        t.Start()
        Try
            fAct()
        Finally
            t.Stop()
        End Try
        Return lSeen
    End Function

    <Theory>
    <InlineData("1000012962", "", "MDIForm5")>
    <InlineData("1000012966", "", "MDIForm4")>
    <InlineData("1000012965", "", "MDIForm3")>
    <InlineData("1000012965", "1", "MDIForm")>
    Public Sub StationFilePicksMainWindow(ByVal sLine1 As String, ByVal sLine4 As String, ByVal sForm As String)
        Dim sFile = IO.Path.Combine(Application.StartupPath, "AStationPara.dat")
        Dim sOld = If(IO.File.Exists(sFile), IO.File.ReadAllText(sFile), Nothing)
        IO.File.WriteAllText(sFile, sLine1 & vbCrLf & vbCrLf & vbCrLf & sLine4 & vbCrLf)
        Try
            Dim oMain = GetType(MELVARIX.MDIForm).Assembly.GetType("MELVARIX.SubMain").GetMethod("Main")
            Dim lSeen = PRunClosing(Sub() oMain.Invoke(Nothing, Nothing))
            Assert.Equal(sForm, lSeen.First(Function(x) x.Namespace = "MELVARIX").Name)
        Finally
            If sOld Is Nothing Then IO.File.Delete(sFile) Else IO.File.WriteAllText(sFile, sOld)
        End Try
    End Sub

    ' 30631 is a card-integral job in MDIForm3 and the bill query in the other three windows.
    <Theory>
    <InlineData(GetType(MELVARIX.MDIForm3), GetType(ClientShare.ClearCardIntegral))>
    <InlineData(GetType(MELVARIX.MDIForm4), GetType(ClientShare.TSBillQueryConditionForm))>
    <InlineData(GetType(MELVARIX.MDIForm5), GetType(ClientShare.TSBillQueryConditionForm))>
    <InlineData(GetType(MELVARIX.MDIForm), GetType(ClientShare.TSBillQueryConditionForm))>
    Public Sub DispatcherOpensTheFunctionsClass(ByVal tWindow As Type, ByVal tTarget As Type)
        Dim f As Form = Activator.CreateInstance(tWindow)
        Dim lSeen = PRunClosing(Sub() tWindow.GetMethod("PEventInterface").Invoke(f, {30631}))
        Assert.Equal({tTarget}, lSeen.Distinct)
        f.Dispose()
    End Sub

    ' MDIForm4 with its start page open: a desktop item (PEventInterface) looks among the open windows by number
    ' (PShowHider) and then opens its form.
    <Fact>
    Public Sub Mdi4DesktopItemOpensBesideStartPage()
        Dim f As New MELVARIX.MDIForm4
        GetType(MELVARIX.MDIForm4).GetMethod("PShowLsvInForm", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, Nothing)
        Assert.NotEmpty(f.MdiChildren)
        Dim lSeen = PRunClosing(Sub() f.PEventInterface(30631))
        Assert.Contains(GetType(ClientShare.TSBillQueryConditionForm), lSeen)
        f.Dispose()
    End Sub

    Private Shared Function PCall(ByVal o As Object, ByVal sName As String, ByVal ParamArray args() As Object) As Object
        Return o.GetType().GetMethod(sName, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(o, args)
    End Function

    ' MDIForm3's window menu with eleven windows open: closing the first renumbers the others by their whole
    ' number (LinkDeleted), so "&11  W11" becomes "&10  W11".
    <Fact>
    Public Sub Mdi3WindowMenuRenumbersTwoDigitEntries()
        Dim f As New MELVARIX.MDIForm3
        Dim lForms = Enumerable.Range(1, 11).Select(Function(i) New Form With {.Text = "W" & i}).ToList
        For i = 0 To 10 : PCall(f, "PShowChildForm", lForms(i), i + 1) : Next
        lForms(0).Close()
        Dim oLinks = CType(GetType(MELVARIX.MDIForm3).GetField("_bsiWindowForm", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(f), DevExpress.XtraBars.BarSubItem).ItemLinks
        Assert.Equal(Enumerable.Range(1, 10).Select(Function(k) "&" & k & "  W" & (k + 1)),
                     Enumerable.Range(4, oLinks.Count - 4).Select(Function(k) oLinks(k).Item.Caption))
        lForms.ForEach(Sub(x) x.Dispose()) : f.Dispose()
    End Sub

    ' MDIForm5's message panel: each received message is appended once, not after a copy of the history.
    <Fact>
    Public Sub Mdi5ReceivedMessageAppendedOnce()
        Dim f As New MELVARIX.MDIForm5
        f.sText = "A" : PCall(f, "PDisplayRecMsg", False)
        f.sText = "B" : PCall(f, "PDisplayRecMsg", False)
        Assert.Equal("AB", f.rtxDisplay.Text)
        f.Dispose()
    End Sub

    ' A user with no desktop functions (PLoadMenuDS leaves the menu DataSet without tables) moves the splitter or
    ' closes the message panel: the desktop is not laid out again, and nothing throws.
    <Fact>
    Public Sub BackFormWithoutDesktopFunctionsSplitterMoves()
        Using f As New MELVARIX.BackForm
            f.Splitter1_SplitterMoved(Nothing, Nothing)
        End Using
    End Sub

End Class
