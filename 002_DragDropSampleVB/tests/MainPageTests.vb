Public Class MainPageTests
    <Fact>
    Public Sub StartShowsFifteenItemsInEachView()
        Host.Start(GetType(App).Assembly)

        Dim lines = Host.Show().Split(Environment.NewLine)
        Assert.Equal("listBoxElement", lines(0))
        Assert.Equal("gridViewElement", lines(16))
        For i = 1 To 15
            Assert.Equal(i & " ListBox Item " & i, lines(i))
            Assert.EndsWith("| GridView Item " & i, lines(16 + i))
        Next
    End Sub
End Class
