// Stand-in for the Silverlight browser plug-in: starts the App of the assembly named on the
// command line, prints its items views as text, passes on a typed pointer gesture a line
// ("<from view's x:Name> <item number as printed> <to view's x:Name>") and raises Exit when
// standard input ends.
using System;
using System.Linq;
using System.Reflection;
using System.Text;
using System.Windows;
using System.Windows.Controls;
using Telerik.Windows.Controls;
using Telerik.Windows.Controls.DragDrop;

public static class Host
{
    static int Main(string[] args)
    {
        try
        {
            var app = Start(Assembly.LoadFrom(args[0]));
            Console.Write(Show());
            for (string line; (line = Console.ReadLine()) != null; Console.Write(Show()))
                Gesture(line);
            app.OnExit();
            return 0;
        }
        catch (Exception e)
        {
            Console.Error.WriteLine(e);
            return 1;
        }
    }

    public static Application Start(Assembly assembly)
    {
        var app = (Application)Activator.CreateInstance(assembly.GetTypes().First(t => t.IsSubclassOf(typeof(Application))));
        Run(app.OnStartup);
        return app;
    }

    // An exception that escapes a step raises UnhandledException; unless a handler marks it
    // Handled, it ends the host. Work posted to the dispatcher runs after the step.
    public static void Run(Action step)
    {
        try { step(); }
        catch (Exception e) when (Handled(e)) { }
        Deployment.Current.Dispatcher.Run();
    }

    static bool Handled(Exception e)
    {
        var args = new ApplicationUnhandledExceptionEventArgs(e, false);
        Application.Current.OnUnhandledException(args);
        return args.Handled;
    }

    // A press on the item's container, a move beyond the threshold, a move over the target view
    // and the release there.
    public static void Gesture(string line)
    {
        var words = line.Split(' ');
        var root = Application.Current.RootVisual;
        var item = ((ItemsControl)root.FindName(words[0])).Containers[int.Parse(words[1]) - 1];
        var target = (FrameworkElement)root.FindName(words[2]);
        Run(() =>
        {
            RadDragAndDropManager.Press(item);
            RadDragAndDropManager.Move(item, RadDragAndDropManager.DragStartThreshold + 1);
            RadDragAndDropManager.Move(target, RadDragAndDropManager.DragStartThreshold + 1);
            RadDragAndDropManager.Release();
        });
    }

    // Each items view's x:Name, then a numbered line per item as the view shows it.
    public static string Show()
    {
        var text = new StringBuilder();
        foreach (var view in Application.Current.RootVisual.Tree().OfType<ItemsControl>())
        {
            text.AppendLine(view.Name);
            for (var i = 0; i < view.Containers.Count; i++)
                text.AppendLine(i + 1 + " " + Text(view, view.Containers[i].DataContext));
        }
        return text.ToString();
    }

    static string Text(ItemsControl view, object item) =>
        view is RadGridView ? string.Join(" | ", item.GetType().GetProperties().Select(p => p.GetValue(item)))
        : view.DisplayMemberPath == null ? item.ToString()
        : item.GetType().GetProperty(view.DisplayMemberPath).GetValue(item).ToString();
}
