''' <summary>
''' Starts the app through Host and checks its two item views: each begins with fifteen items,
''' dragging an item moves it to the end of the other view, and dropping an item on the view it came
''' from leaves the shown output unchanged. Each test calls Host.Start again before it acts.
''' </summary>
Public Class MainPageTests
    Private Shared Function Titles(view As String) As IEnumerable(Of String)
        ' Looks up the named element in the root visual, casts it to ItemsControl and copies its
        ' MyViewModel titles into an array, so later gestures don't change the result.
        Return CType(Application.Current.RootVisual.FindName(view), ItemsControl).ItemsSource.Cast(Of MyViewModel)().Select(Function(m) m.Title).ToArray()
    End Function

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

    <Fact>
    Public Sub DragMovesAnItemToTheOtherView()
        Host.Start(GetType(App).Assembly)

        ' The gesture gives the source view, an item number and the target view; item 3 should
        ' leave the list box and become the last item in the grid.
        Host.Gesture("listBoxElement 3 gridViewElement")
        Assert.DoesNotContain("ListBox Item 3", Titles("listBoxElement"))
        Assert.Equal("ListBox Item 3", Titles("gridViewElement").Last())

        Host.Gesture("gridViewElement 1 listBoxElement")
        Assert.DoesNotContain("GridView Item 1", Titles("gridViewElement"))
        Assert.Equal("GridView Item 1", Titles("listBoxElement").Last())
    End Sub

    <Fact>
    Public Sub DropOntoTheViewItCameFromChangesNothing()
        Host.Start(GetType(App).Assembly)

        Dim shown = Host.Show()
        Host.Gesture("listBoxElement 3 listBoxElement")
        Host.Gesture("gridViewElement 3 gridViewElement")
        Assert.Equal(shown, Host.Show())
    End Sub
End Class
