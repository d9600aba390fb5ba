Imports Xunit

Public Class StartTests
    <Fact>
    Public Sub MainWindowOpensOverTheDatabaseItCreated()
        Assert.NotNull(AppFixture.OnUI(Function() AppFixture.Main.DataManager))
        ' Saved() in the schedule tests reopens the first qsp600.vdb3 under UserData, so there
        ' must be exactly one.
        Assert.Single(IO.Directory.GetFiles(AppFixture.UserData, "qsp600.vdb3", IO.SearchOption.AllDirectories))
        Assert.True(AppFixture.OnUI(Function() AppFixture.Main.Visible))
    End Sub
End Class
