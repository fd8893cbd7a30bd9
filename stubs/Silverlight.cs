// Stand-in for the Silverlight classes that the programs use: plain objects, no rendering and no
// layout. Application.LoadComponent loads an embedded XAML file into the element tree at run time.
using System.Collections;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Linq;
using System.Windows.Threading;
using System.Xml.Linq;

namespace System.Windows
{
    public class Application
    {
        public Application() { Current = this; }

        public static Application Current { get; private set; }
        public FrameworkElement RootVisual { get; set; }
        public ResourceDictionary Resources { get; } = new();

        public event EventHandler<StartupEventArgs> Startup;
        public event EventHandler Exit;
        public event EventHandler<ApplicationUnhandledExceptionEventArgs> UnhandledException;

        internal void OnStartup() => Startup?.Invoke(this, new StartupEventArgs());
        internal void OnExit() => Exit?.Invoke(this, EventArgs.Empty);
        internal void OnUnhandledException(ApplicationUnhandledExceptionEventArgs e) => UnhandledException?.Invoke(this, e);

        // The locator is "/Assembly;component/Path", Path being the resource name of the embedded XAML.
        public static void LoadComponent(object component, Uri resourceLocator)
        {
            var path = resourceLocator.OriginalString.Split(";component/")[1];
            using var stream = component.GetType().Assembly.GetManifestResourceStream(path);
            Xaml.Load(component, XElement.Load(stream));
        }
    }

    public class StartupEventArgs : EventArgs { }

    public class ApplicationUnhandledExceptionEventArgs : EventArgs
    {
        public ApplicationUnhandledExceptionEventArgs(Exception ex, bool handled) { ExceptionObject = ex; Handled = handled; }
        public Exception ExceptionObject { get; }
        public bool Handled { get; set; }
    }

    public class ResourceDictionary : Dictionary<object, object> { }

    public class Deployment
    {
        public static Deployment Current { get; } = new();
        public Dispatcher Dispatcher { get; } = new();
    }

    public class FrameworkElement
    {
        // Attached property values and the drag and drop handlers, by name.
        internal readonly Dictionary<string, object> Values = new();

        public string Name { get; set; }
        public object DataContext { get; set; }
        /// <summary>
        /// Margin, Grid.Background and ColumnDefinition.Width are plain strings here, where
        /// Silverlight uses Thickness, Brush and GridLength; this loader converts attribute text
        /// only through Convert.ChangeType or a type name.
        /// </summary>
        public string Margin { get; set; }
        public FrameworkElement Parent { get; internal set; }

        internal virtual IEnumerable<FrameworkElement> Visuals => Enumerable.Empty<FrameworkElement>();
        internal IEnumerable<FrameworkElement> Tree() => Visuals.SelectMany(v => v.Tree()).Prepend(this);

        public object FindName(string name) => Tree().FirstOrDefault(e => e.Name == name);
    }

    public class Style
    {
        public Type TargetType { get; set; }
        public List<Setter> Setters { get; } = new();

        internal void Apply(FrameworkElement element)
        {
            foreach (var setter in Setters)
                Xaml.Set(element, setter.Property, setter.Value.ToString());
        }
    }

    public class Setter
    {
        public string Property { get; set; }
        public object Value { get; set; }
    }

    internal static class Xaml
    {
        static readonly XNamespace X = "http://schemas.microsoft.com/winfx/2006/xaml";

        internal static void Load(object target, XElement element)
        {
            foreach (var attribute in element.Attributes().Where(a => !a.IsNamespaceDeclaration))
                if (attribute.Name == X + "Name")
                    ((FrameworkElement)target).Name = attribute.Value;
                else if (attribute.Name.Namespace != X)
                    Set(target, attribute.Name.LocalName, attribute.Value);
            foreach (var child in element.Elements())
            {
                var names = child.Name.LocalName.Split('.');
                if (names.Length == 1)
                {
                    Add(target, Create(child));
                    continue;
                }
                var property = target.GetType().GetProperty(names[1]);
                foreach (var value in child.Elements().Select(Create))
                    if (property.GetValue(target) is IList list)
                        list.Add(value);
                    else
                        property.SetValue(target, value);
            }
        }

        static object Create(XElement element)
        {
            var created = Activator.CreateInstance(Type(element.Name.LocalName));
            Load(created, element);
            return created;
        }

        static void Add(object parent, object child)
        {
            if (child is FrameworkElement element)
                element.Parent = (FrameworkElement)parent;
            // A child element is accepted only under a Grid, a Style or a UserControl; under any
            // other parent this stub throws, whereas the Silverlight XAML parser fills the
            // parent's content property.
            if (parent is Controls.Grid grid)
                grid.Children.Add((FrameworkElement)child);
            else if (parent is Style style)
                style.Setters.Add((Setter)child);
            else
                ((Controls.UserControl)parent).Content = (FrameworkElement)child;
        }

        // An attached property "Owner.Property" goes through Owner.SetProperty(element, value).
        internal static void Set(object target, string name, string value)
        {
            var names = name.Split(':').Last().Split('.');
            if (names.Length == 2)
            {
                var setter = Type(names[0]).GetMethod("Set" + names[1]);
                setter.Invoke(null, new[] { target, Convert(value, setter.GetParameters()[1].ParameterType) });
            }
            else
            {
                var property = target.GetType().GetProperty(name);
                property.SetValue(target, Convert(value, property.PropertyType));
            }
        }

        static object Convert(string value, Type type) =>
            type == typeof(Type) ? Type(value) : System.Convert.ChangeType(value, type);

        static Type Type(string name) =>
            typeof(Xaml).Assembly.GetTypes().First(t => t.Name == name.Split(':').Last());
    }
}

namespace System.Windows.Controls
{
    public class UserControl : FrameworkElement
    {
        public FrameworkElement Content { get; set; }
        internal override IEnumerable<FrameworkElement> Visuals => Content == null ? base.Visuals : new[] { Content };
    }

    public class Grid : FrameworkElement
    {
        public List<FrameworkElement> Children { get; } = new();
        public List<ColumnDefinition> ColumnDefinitions { get; } = new();
        public string Background { get; set; }
        internal override IEnumerable<FrameworkElement> Visuals => Children;

        public static void SetColumn(FrameworkElement element, int value) => element.Values["Grid.Column"] = value;
    }

    public class ColumnDefinition
    {
        public string Width { get; set; }
    }

    // Makes one container per item of ItemsSource, whose DataContext is the item and to which
    // ContainerStyle is applied; a change of an ObservableCollection makes them again.
    public abstract class ItemsControl : FrameworkElement
    {
        IEnumerable itemsSource;
        internal List<FrameworkElement> Containers = new();

        public string DisplayMemberPath { get; set; }
        public Style ItemContainerStyle { get; set; }

        public IEnumerable ItemsSource
        {
            get => itemsSource;
            set
            {
                itemsSource = value;
                if (value is INotifyCollectionChanged collection)
                    collection.CollectionChanged += (sender, e) => MakeContainers();
                MakeContainers();
            }
        }

        internal override IEnumerable<FrameworkElement> Visuals => Containers;
        internal virtual Style ContainerStyle => ItemContainerStyle;
        internal abstract FrameworkElement NewContainer();

        void MakeContainers()
        {
            // An ItemsSource set to null throws here when the containers are made, unlike
            // Silverlight, which then shows the control's Items.
            Containers = itemsSource.Cast<object>().Select(item =>
            {
                var container = NewContainer();
                container.DataContext = item;
                container.Parent = this;
                ContainerStyle?.Apply(container);
                return container;
            }).ToList();
        }
    }

    public class ListBox : ItemsControl
    {
        internal override FrameworkElement NewContainer() => new ListBoxItem();
    }

    public class ListBoxItem : FrameworkElement { }
}

namespace System.Windows.Threading
{
    // Work posted with BeginInvoke waits in the queue until the host runs it, after the step that posted it.
    public class Dispatcher
    {
        readonly Queue<Action> queue = new();

        /// <summary>
        /// Returns nothing, unlike Silverlight's BeginInvoke, which returns a DispatcherOperation;
        /// this one only queues the delegate.
        /// </summary>
        public void BeginInvoke(Delegate method, params object[] args) => queue.Enqueue(() => method.DynamicInvoke(args));

        internal void Run()
        {
            while (queue.Count > 0)
                queue.Dequeue()();
        }
    }
}

namespace System.Windows.Browser
{
    public static class HtmlPage
    {
        public static HtmlWindow Window { get; } = new();
    }

    // Stand-in for the browser window: the script is written to standard error, not run.
    public class HtmlWindow
    {
        public object Eval(string code)
        {
            Console.Error.WriteLine(code);
            // Returns null whatever the script, where Silverlight returns the script's result.
            return null;
        }
    }
}
