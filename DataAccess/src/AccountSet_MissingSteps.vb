Partial Public Class AccountSet

#Region "缺失的升级步骤"
    ' PUpgradeDatabase (AccountSet_UpgradeDatabase) calls these steps; the first commit holds no body for them and
    ' nothing in the code shows what they changed, so each is empty, like PAfterCreate4_8_20050921.
    Private Sub PAfterCreate4_6_20050711()

    End Sub
    Private Sub PAfterCreate4_6_20050712()

    End Sub
    Private Sub PAfterCreate4_7_20050718()

    End Sub
    Private Sub PAfterCreate4_7_20050722()

    End Sub
    Private Sub PAfterCreate4_7_20050729()

    End Sub
    Private Sub PAfterCreate4_7_20050803()

    End Sub
    Private Sub PAfterCreate4_7_20050808()

    End Sub
    Private Sub PAfterCreate4_7_20050813()

    End Sub
    Private Sub PAfterCreate4_7_20050816()

    End Sub
    Private Sub PAfterCreate4_7_20050819()

    End Sub
    Private Sub PAfterCreate4_8_20050930()

    End Sub
    Private Sub PAfterCreate4_8_20051009()

    End Sub
    Private Sub PAfterCreate4_8_20051011()

    End Sub
    Private Sub PAfterCreate4_8_20051021()

    End Sub
    Private Sub PAfterCreate5_0_20051024()

    End Sub
    Private Sub PAfterCreate5_1_20051128()

    End Sub
    Private Sub PAfterCreate5_1_20051203()

    End Sub
    Private Sub PAfterCreate5_1_20051207()

    End Sub
    Private Sub PAfterCreate5_2_20051215()

    End Sub
    Private Sub PAfterCreate5_7_20060619()

    End Sub
    Private Sub PAfterCreate5_7_20060621()

    End Sub
    Private Sub PAfterCreate5_7_20060630()

    End Sub
    Private Sub PAfterCreate5_7_20060701()

    End Sub
    Private Sub PAfterCreate5_7_20060710()

    End Sub
    Private Sub PAfterCreate5_8_20060722()

    End Sub
    Private Sub PAfterCreate5_9_20060919()

    End Sub
    Private Sub PAfterCreate5_9_20060921()

    End Sub
    Private Sub PAfterCreate7_2_20070721()

    End Sub
    Private Sub PAfterCreate7_2_20070808()

    End Sub
    Private Sub PAfterCreate7_3_20070811()

    End Sub
    Private Sub PAfterCreate7_3_20070903()

    End Sub
    Private Sub PAfterCreate7_3_20070905()

    End Sub
    Private Sub PAfterCreate7_3_20070906()

    End Sub
    Private Sub PAfterCreate7_3_20070912()

    End Sub
    Private Sub PAfterCreate7_3_20070914()

    End Sub
    Private Sub PAfterCreate7_3_20070922()

    End Sub
    Private Sub PAfterCreate7_3_20070927()

    End Sub
    Private Sub PAfterCreate7_3_20071018()

    End Sub
    Private Sub PAfterCreate7_3_20071024()

    End Sub
    Private Sub PAfterCreate7_3_20071025()

    End Sub
    Private Sub PAfterCreate7_3_20071026()

    End Sub
    Private Sub PAfterCreate2010_12_20101210()

    End Sub
#End Region
End Class
