''' <summary>
''' Checks MyViewModel's sample data and its change notices: GetItems should build fifteen numbered
''' items, and each setter should raise PropertyChanged only when the value changes.
''' </summary>
Public Class MyViewModelTests
    <Fact>
    Public Sub GetItemsGivesTitlesPricesAndDates()
        Dim items = MyViewModel.GetItems("Item")

        Assert.Equal(15, items.Count)
        For i = 1 To 15
            Assert.Equal("Item " & i, items(i - 1).Title)
            ' The / operator gives a floating-point result, so for i = 3 the expected price is
            ' 300.03.
            Assert.Equal(i * 100 + i / 100, items(i - 1).Price)
            ' Dates go back 0 to 4 days in a cycle; i = 7 gives two days before today.
            Assert.Equal(Date.Today.AddDays(-(i Mod 5)), items(i - 1).DateCreated)
        Next
    End Sub

    <Fact>
    Public Sub PropertyChangedIsRaisedForANewValueOnly()
        Dim item As New MyViewModel()
        Dim changed As New List(Of String)
        AddHandler item.PropertyChanged, Sub(sender, e) changed.Add(e.PropertyName)

        item.Title = "a"
        item.Title = "a"
        item.Price = 1
        item.Price = 1
        item.DateCreated = Date.Today
        item.DateCreated = Date.Today

        Assert.Equal({"Title", "Price", "DateCreated"}, changed)
    End Sub
End Class
