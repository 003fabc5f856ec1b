// Stand-in for the base class of the sidebar host that loads tiles 001, 002, 008 and 012: the
// host itself is not part of this repository. It holds only what those tiles use.
using System.Windows;

namespace Applications.Sidebar
{
    public class BaseTile
    {
        protected bool hasConfigWindow;
        protected bool hasFlyout;

        public virtual Window ConfigurationWindow
        {
            get { return null; }
        }

        public virtual FrameworkElement FlyoutContent
        {
            get { return null; }
        }

        public virtual FrameworkElement SidebarContent
        {
            get { return null; }
        }
    }
}
