// Example host: a stand-in for the two sidebar programs that load these tiles. It takes tile
// assembly paths on its command line and shows each tile in a window of its own.
using System;
using System.Linq;
using System.Reflection;
using System.Windows;
using System.Windows.Controls;

namespace SidebarHost
{
    public static class Program
    {
        [STAThread]
        public static void Main(string[] args)
        {
            Application app = new Application();
            foreach (string path in args)
                ShowTile(Assembly.LoadFrom(path));
            app.Run();
        }

        private static void ShowTile(Assembly assembly)
        {
            Type[] types = assembly.GetTypes();
            Type type = types.First(t => !t.IsAbstract &&
                (typeof(TileLib.BaseTile).IsAssignableFrom(t) || typeof(Applications.Sidebar.BaseTile).IsAssignableFrom(t)));
            // Some tiles declare their tile class Friend, so it is created non-publicly.
            object tile = Activator.CreateInstance(type, true);
            StackPanel buttons = new StackPanel { Orientation = Orientation.Horizontal };
            DockPanel.SetDock(buttons, Dock.Bottom);
            DockPanel panel = new DockPanel();
            panel.Children.Add(buttons);
            Window window = new Window { SizeToContent = SizeToContent.WidthAndHeight, Content = panel, WindowStyle = WindowStyle.ToolWindow };

            TileLib.BaseTile tileLibTile = tile as TileLib.BaseTile;
            if (tileLibTile != null)
            {
                // GetInfo, where a tile offers it: element 0 is its name, 8 and 9 say whether it
                // has options and a flyout.
                MethodInfo getInfo = types.Select(t => t.GetMethod("GetInfo", BindingFlags.Public | BindingFlags.Static, null, Type.EmptyTypes, null))
                    .FirstOrDefault(m => m != null);
                object[] info = getInfo == null ? null : (object[])getInfo.Invoke(null, null);
                panel.Children.Add(tileLibTile.Load());
                Action setTitle = () => window.Title = info == null ? tileLibTile.Caption
                    : string.IsNullOrEmpty(tileLibTile.Caption) ? (string)info[0] : info[0] + " - " + tileLibTile.Caption;
                setTitle();
                tileLibTile.CaptionChanged += delegate { setTitle(); };
                if (info == null || (bool)info[8])
                    AddButton(buttons, "Options", tileLibTile.ShowOptions);
                if (info == null || (bool)info[9])
                    AddButton(buttons, "Flyout", tileLibTile.ShowFlyout);
                window.Closed += delegate { tileLibTile.Unload(); };
            }
            else
            {
                Applications.Sidebar.BaseTile sidebarTile = (Applications.Sidebar.BaseTile)tile;
                window.Title = type.Name;
                panel.Children.Add(sidebarTile.SidebarContent);
                if (sidebarTile.FlyoutContent != null)
                    AddButton(buttons, "Flyout", () =>
                    {
                        FrameworkElement content = sidebarTile.FlyoutContent;
                        // A control already shown has its window brought forward, not a second one.
                        Window shown = content.Parent as Window;
                        if (shown != null)
                        {
                            shown.Activate();
                            return;
                        }
                        Window flyout = new Window { SizeToContent = SizeToContent.WidthAndHeight, Content = content, WindowStyle = WindowStyle.ToolWindow };
                        // Releases the content, so the same control can be shown again.
                        flyout.Closed += delegate { flyout.Content = null; };
                        flyout.Show();
                    });
                // A tile may make a new window at each read, so the one read for this test is closed.
                Window configuration = sidebarTile.ConfigurationWindow;
                if (configuration != null)
                {
                    configuration.Close();
                    AddButton(buttons, "Options", () => sidebarTile.ConfigurationWindow.Show());
                }
            }
            window.Show();
        }

        private static void AddButton(Panel buttons, string text, Action click)
        {
            Button button = new Button { Content = text, Margin = new Thickness(2) };
            button.Click += delegate { click(); };
            buttons.Children.Add(button);
        }
    }
}
