Imports Xunit

Public Class TDownLoadTests

    <Fact>
    Public Sub PosListDependsOnNumType()
        Dim o As New TDownLoad.TransDownLoad
        Assert.Contains("TortaNo.exe", o.PUpGradeBag(80008, False, 2))
        Dim other = o.PUpGradeBag(80008, False, 1)
        Assert.Contains("TSPOS.EXE", other)
        Assert.DoesNotContain("TortaNo.exe", other)
        Assert.Null(o.PUpGradeBag(12345, False, 2))
    End Sub

    <Fact>
    Public Sub ReadStreamFileReadsOnlyInsideUpgradeFolder()
        Dim dir = IO.Path.Combine(Windows.Forms.Application.StartupPath, "Upgrade")
        IO.Directory.CreateDirectory(dir)
        IO.File.WriteAllText(IO.Path.Combine(dir, "t.txt"), "abc")
        IO.File.WriteAllText(IO.Path.Combine(Windows.Forms.Application.StartupPath, "outside.txt"), "x")
        Dim o As New TDownLoad.TransDownLoad
        Dim n As Integer
        Assert.Equal(New Byte() {97, 98, 99}, o.PReadStreamFile("t.txt", n))
        Assert.Equal(3, n)
        Assert.Null(o.PReadStreamFile("../outside.txt", n))
    End Sub

End Class
