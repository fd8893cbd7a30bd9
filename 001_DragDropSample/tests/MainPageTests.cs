/*
 * Starts the app in the text host and checks its two item views: each begins with fifteen items, a
 * drag from one view to the other moves that item to the end of the other, and a drop onto its own
 * view leaves both unchanged.
 */
using System;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using DragDropSampleVB.DragDropSample.ViewModels;
using Xunit;

namespace DragDropSample.Tests
{
    public class MainPageTests
    {
        /// <summary>
        /// Reads the Title of every item bound to the view with that name, throwing if any item is
        /// not a MyViewModel.
        /// </summary>
        static string[] Titles(string view) =>
            ((ItemsControl)Application.Current.RootVisual.FindName(view)).ItemsSource.Cast<MyViewModel>().Select(m => m.Title).ToArray();

        [Fact]
        public void StartShowsFifteenItemsInEachView()
        {
            Host.Start(typeof(App).Assembly);

            var lines = Host.Show().Split(Environment.NewLine);
            Assert.Equal("listBox", lines[0]);
            Assert.Equal("gridView", lines[16]);
            for (var i = 1; i <= 15; i++)
            {
                Assert.Equal(i + " " + typeof(MyViewModel), lines[i]);
                // A grid row joins all its property values with " | ", so the title has to be the
                // last of them.
                Assert.EndsWith("| GridView Item " + i, lines[16 + i]);
            }
            Assert.Equal(Enumerable.Range(1, 15).Select(i => "ListBox Item " + i), Titles("listBox"));
        }

        [Fact]
        public void DragMovesAnItemToTheOtherView()
        {
            Host.Start(typeof(App).Assembly);

            Host.Gesture("listBox 3 gridView");
            Assert.DoesNotContain("ListBox Item 3", Titles("listBox"));
            Assert.Equal("ListBox Item 3", Titles("gridView").Last());

            Host.Gesture("gridView 1 listBox");
            Assert.DoesNotContain("GridView Item 1", Titles("gridView"));
            Assert.Equal("GridView Item 1", Titles("listBox").Last());
        }

        [Fact]
        public void DropOntoTheViewItCameFromChangesNothing()
        {
            Host.Start(typeof(App).Assembly);

            Host.Gesture("listBox 3 listBox");
            Host.Gesture("gridView 3 gridView");
            Assert.Equal(Enumerable.Range(1, 15).Select(i => "ListBox Item " + i), Titles("listBox"));
            Assert.Equal(Enumerable.Range(1, 15).Select(i => "GridView Item " + i), Titles("gridView"));
        }
    }
}
