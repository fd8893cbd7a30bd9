/*
 * Lets items be dragged between a list box and a Telerik grid view, moving each item's data object
 * from one control's list to the other's. The constructor fills both controls and registers four
 * drag-and-drop handlers on the page. The drag query chooses the payload, the drop query refuses
 * drops back onto the source, the drop info adds the payload to the destination list, and the drag
 * info removes it from the source list.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using Telerik.Windows.Controls;
using Telerik.Windows.Controls.DragDrop;
using DragDropSampleVB.DragDropSample.ViewModels;
using Telerik.Windows.Controls.GridView;

namespace DragDropSample
{
    public partial class MainPage : UserControl
    {
        public MainPage()
        {
            RadDragAndDropManager.DragStartThreshold = 2;

            InitializeComponent();

            // The handlers cast each ItemsSource to IList to add and remove items, so these lists
            // must accept changes.
            this.listBox.ItemsSource = MyViewModel.GetItems("ListBox Item");
            this.gridView.ItemsSource = MyViewModel.GetItems("GridView Item");

            RadDragAndDropManager.AddDragQueryHandler(this, OnDragQuery);
            RadDragAndDropManager.AddDragInfoHandler(this, OnDragInfo);
            RadDragAndDropManager.AddDropQueryHandler(this, OnDropQuery);
            RadDragAndDropManager.AddDropInfoHandler(this, OnDropInfo);
        }

        void OnDropQuery(object sender, DragDropQueryEventArgs e)
        {
            if (e.Options.Status == DragStatus.DropDestinationQuery)
            {
                // A drop is allowed only onto a different control, so dropping a list box item
                // back onto the list box is refused.
                e.QueryResult = !object.Equals(e.Options.Destination, e.Options.Source);
                e.Handled = true;
            }
        }

        void OnDropInfo(object sender, DragDropEventArgs e)
        {
            if (e.Options.Status == DragStatus.DropComplete)
            {
                System.Collections.IList items = null;
                // Any destination that is not a ListBox is treated as a RadGridView.
                if (e.Options.Destination is ListBox)
                {
                    items = (e.Options.Destination as ListBox).ItemsSource as System.Collections.IList;
                }
                else
                {
                    items = (e.Options.Destination as RadGridView).ItemsSource as System.Collections.IList;
                }
                items.Add(e.Options.Payload);
            }
        }

        void OnDragInfo(object sender, DragDropEventArgs e)
        {
            if (e.Options.Status == DragStatus.DragComplete)
            {
                System.Collections.IList items = null;
                if (e.Options.Source is ListBox)
                {
                    items = (e.Options.Source as ListBox).ItemsSource as System.Collections.IList;
                }
                else
                {
                    items = (e.Options.Source as RadGridView).ItemsSource as System.Collections.IList;
                }
                // This removes the same object that the drop added to the destination list,
                // completing the move.
                items.Remove(e.Options.Payload);
            }
        }
        void OnDragQuery(object sender, DragDropQueryEventArgs e)
        {
            if (e.Options.Status == DragStatus.DragQuery)
            {
                e.QueryResult = true;
                e.Handled = true;
                // The payload is the dragged element's DataContext, which is the bound item
                // object.
                e.Options.Payload = ((FrameworkElement)e.Source).DataContext;
                e.Options.ArrowCue = RadDragAndDropManager.GenerateArrowCue();
            }
            // The source always agrees to release the item.
            if (e.Options.Status == DragStatus.DropSourceQuery)
            {
                e.QueryResult = true;
                e.Handled = true;
            }
        }
    }
}
