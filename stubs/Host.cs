// Stand-in for the Silverlight browser plug-in: starts the App of the assembly named on the
// command line, prints its items views as text and raises Exit when standard input ends.
using System;
using System.Linq;
using System.Reflection;
using System.Text;
using System.Windows;
using System.Windows.Controls;
using Telerik.Windows.Controls;

public static class Host
{
    static int Main(string[] args)
    {
        try
        {
            var app = Start(Assembly.LoadFrom(args[0]));
            Console.Write(Show());
            while (Console.ReadLine() != null) { }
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
        app.OnStartup();
        return app;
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
