/*
 * Sidebar tile that declares a flyout and no configuration window. It creates each content control
 * lazily on first request and returns that same instance on every later request.
 */
using Applications.Sidebar;
using System.Windows;

namespace SampleTile
{
    /// <summary>
    /// Sidebar tile that shows the user's picture and name, with a flyout
    /// </summary>
    public class Tile : BaseTile
    {
        Controls.SidebarContent sidebar;
        Controls.FlyoutContent flyout;

        public Tile()
        {
            // Sets the base class's flags. ConfigurationWindow is not overridden, so it keeps
            // returning null, in line with hasConfigWindow being false.
            hasConfigWindow = false;
            hasFlyout = true;
        }

        public override FrameworkElement FlyoutContent
        {
            get
            {
                // Built on first access only, so repeated reads of FlyoutContent return one
                // control.
                if (flyout == null)
                {
                    flyout = new Controls.FlyoutContent();
                }
                return flyout;
            }
        }

        public override FrameworkElement SidebarContent
        {
            get
            {
                if (sidebar == null)
                {
                    sidebar = new Controls.SidebarContent();
                }
                return sidebar;
            }
        }
    }
}
