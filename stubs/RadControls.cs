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

    // A press on an AllowDrag element, or inside one, and a move of more than DragStartThreshold
    // start a drag. DragQuery and DragInfo travel from the root down to the dragged element,
    // DropQuery and DropInfo from the destination up to the root; Handled ends the route.
    public static class RadDragAndDropManager
    {
        static FrameworkElement pressed, dragged;
        static DragDropOptions options;
        static bool dropPossible;

        public static double DragStartThreshold { get; set; }

        internal static void Press(FrameworkElement element)
        {
            pressed = Nearest(element, "AllowDrag");
            dragged = null;
        }

        // A move over an element, the given distance in pixels away from the press.
        internal static void Move(FrameworkElement over, double distance)
        {
            if (dragged == null && pressed != null && distance > DragStartThreshold)
            {
                dragged = pressed;
                options = new DragDropOptions { Source = Nearest(dragged, "AllowDrop") };
                if (!Raise("DragQuery", DragStatus.DragQuery))
                    dragged = pressed = null;
            }
            if (dragged == null)
                return;
            options.Destination = Nearest(over, "AllowDrop");
            dropPossible = Raise("DropQuery", DragStatus.DropDestinationQuery) && Raise("DragQuery", DragStatus.DropSourceQuery);
            Raise("DropInfo", dropPossible ? DragStatus.DropPossible : DragStatus.DropImpossible);
        }

        internal static void Release()
        {
            if (dragged != null && dropPossible)
            {
                Raise("DropInfo", DragStatus.DropComplete);
                Raise("DragInfo", DragStatus.DragComplete);
            }
            pressed = dragged = null;
            dropPossible = false;
        }

        // The element and its parents up to the root.
        static IEnumerable<FrameworkElement> Route(FrameworkElement element)
        {
            for (; element != null; element = element.Parent)
                yield return element;
        }

        // The element, or the nearest of its parents, on which the attached property is True.
        static FrameworkElement Nearest(FrameworkElement element, string allow) =>
            Route(element).FirstOrDefault(e => e.Values.GetValueOrDefault(allow) is true);

        static bool Raise(string name, DragStatus status)
        {
            options.Status = status;
            var e = name.EndsWith("Query") ? new DragDropQueryEventArgs() : new DragDropEventArgs();
            e.Options = options;
            e.Source = e.OriginalSource = dragged;
            var down = name.StartsWith("Drag");
            var route = Route(down ? dragged : options.Destination).ToList();
            if (down)
                route.Reverse();
            foreach (var element in route)
            {
                (element.Values.GetValueOrDefault(name) as EventHandler<DragDropEventArgs>)?.Invoke(element, e);
                if (e.Handled)
                    break;
            }
            return e is DragDropQueryEventArgs { QueryResult: true };
        }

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
