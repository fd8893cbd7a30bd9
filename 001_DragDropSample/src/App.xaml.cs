/*
 * Makes a new MainPage the root visual when the application raises Startup.
 */
using System.Windows;

namespace DragDropSample
{
    public partial class App : Application
    {
        public App()
        {
            this.Startup += (sender, e) => this.RootVisual = new MainPage();
            InitializeComponent();
        }
    }
}
