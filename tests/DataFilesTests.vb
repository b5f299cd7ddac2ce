Imports SystemShare
Imports Xunit

' The data files 012 ships beside the programs (AMsgList.xml, AStationPara.dat), read by 012's own code from the
' program folder, which the build fills and the runner runs from.
<Collection("AStationPara.dat")>
Public Class DataFilesTests

    <Fact>
    Public Sub MessageTextsByID()
        Dim o As New MsgShow
        Assert.Equal("系统提示", o.PReadMsgXml(60267)) ' every dialog's caption
        Assert.Equal("请输入用户号！", o.PReadMsgXml(60148))
        ' the middle layer's negative return codes are shown by their absolute value
        Assert.Equal("客户端与服务器的版本不一致，请升级客户端程序！", o.PReadMsgXml(-25224))
        Assert.Equal("抛出消息失败！ 12345", o.PReadMsgXml(12345))
        ' IDs the code picks through IIf or variables: 记账/反记账 (006 AccData.PChargeAccount), the log-in's station refusals (001 TransXml)
        For Each iID In {60407, 6083, 60470, 60471}
            Assert.DoesNotContain("抛出消息失败", o.PReadMsgXml(iID))
        Next
    End Sub

    <Fact>
    Public Sub StationFilePointsAtThisMachine()
        Dim sStation = IO.Path.Combine(Application.StartupPath, "AStationPara.dat")
        Dim o As New RegLogic
        o.PChkLocalReg()
        Assert.True(RegLogic.bLocalReg)
        Assert.Equal("8088", o.sPort)
        Assert.Equal("127.0.0.1", o.sIP)
        Assert.Equal("1000012965", IO.File.ReadAllLines(sStation)(0)) ' the trial unit number
    End Sub
End Class
