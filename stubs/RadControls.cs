// Small working replacement of the RadControls that the pages use: RadGridView, its rows and
// RadDragAndDropManager.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using Telerik.Windows.Controls.GridView;

namespace Telerik.Windows.Controls
{
    // Shows a column per public property of each item; its rows are GridViewRows styled by RowStyle.
    public class RadGridView : ItemsControl
    {
        public Style RowStyle { get; set; }
        internal override Style ContainerStyle => RowStyle;
        internal override FrameworkElement NewContainer() => new GridViewRow();
    }
}

namespace Telerik.Windows.Controls.GridView
{
    public class GridViewRow : FrameworkElement { }
}

namespace Telerik.Windows.Controls.DragDrop
{
    public enum DragStatus { DragQuery, DropSourceQuery, DropDestinationQuery, DropPossible, DropImpossible, DropComplete, DragComplete }

    public class DragDropOptions
    {
        public DragStatus Status { get; internal set; }
        public FrameworkElement Source { get; internal set; }
        public FrameworkElement Destination { get; internal set; }
        public object Payload { get; set; }
        public object ArrowCue { get; set; }
    }

    public class DragDropEventArgs : EventArgs
    {
        public DragDropOptions Options { get; internal set; }
        public object OriginalSource { get; internal set; }
        public object Source { get; internal set; }
        public bool Handled { get; set; }
    }

    public class DragDropQueryEventArgs : DragDropEventArgs
    {
        public bool QueryResult { get; set; }
    }

    public static class RadDragAndDropManager
    {
        public static double DragStartThreshold { get; set; }

        public static void SetAllowDrop(FrameworkElement element, bool value) => element.Values["AllowDrop"] = value;
        public static void SetAllowDrag(FrameworkElement element, bool value) => element.Values["AllowDrag"] = value;

        // The drag visual; nothing is drawn here.
        public static FrameworkElement GenerateArrowCue() => new FrameworkElement();

        public static void AddDragQueryHandler(FrameworkElement element, EventHandler<DragDropQueryEventArgs> handler) => AddHandler(element, "DragQuery", (sender, e) => handler(sender, (DragDropQueryEventArgs)e));
        public static void AddDragInfoHandler(FrameworkElement element, EventHandler<DragDropEventArgs> handler) => AddHandler(element, "DragInfo", handler);
        public static void AddDropQueryHandler(FrameworkElement element, EventHandler<DragDropQueryEventArgs> handler) => AddHandler(element, "DropQuery", (sender, e) => handler(sender, (DragDropQueryEventArgs)e));
        public static void AddDropInfoHandler(FrameworkElement element, EventHandler<DragDropEventArgs> handler) => AddHandler(element, "DropInfo", handler);

        static void AddHandler(FrameworkElement element, string name, EventHandler<DragDropEventArgs> handler) =>
            element.Values[name] = (EventHandler<DragDropEventArgs>)element.Values.GetValueOrDefault(name) + handler;
    }
}
