/*
 * Puts a single SearchBox into a sidebar tile: the constructor builds it once and SidebarContent
 * returns that same instance on every read.
 */
#region Using Directives

using System.Windows;
using System.Windows.Controls;
using System.Data.OleDb;
using System.Windows.Automation;
using SearchAPI;
using Applications.Sidebar;

#endregion

namespace SearchTile
{
    public class SearchTile:BaseTile
    {
        private SearchBox sb;

        public SearchTile()
        {
            hasConfigWindow = true;
            sb = new SearchBox();
            sb.Margin = new Thickness(0, 0, 0, 5);
        }

        public override FrameworkElement SidebarContent
        {
            get
            {
                return sb;
            }
        }

        public override Window ConfigurationWindow
        {
            get
            {
                // Each read creates a new, empty Window.
                return new Window();
            }
        }
    }
}
