Imports SystemShare

Partial Class UISer
    ''' <summary>各服务器窗体提示消息所用的对象名，均为本窗体的消息对象 c</summary>
    Protected ReadOnly Property oComponent() As MsgShow
        Get
            Return c
        End Get
    End Property
    Protected ReadOnly Property oCmnUIServer() As MsgShow
        Get
            Return c
        End Get
    End Property
    Protected ReadOnly Property oRalraRixClass() As MsgShow
        Get
            Return c
        End Get
    End Property

    Protected Sub PMsgIDFromXml(ByVal iMsgID As String)
        c.PMsgIDFromXml(iMsgID)
    End Sub

    Protected Function PMsgAskIDFromXmlBybtn2(ByVal iMsgID As String) As Boolean
        Return c.PMsgAskIDFromXmlBybtn2(iMsgID)
    End Function
End Class
