/*
 * Sidebar tile that offers only main content, with no configuration window or flyout.
 */
using Applications.Sidebar;
using System.Windows;

namespace BuddyListTile
{
	/// <summary>
	/// Sidebar tile that shows the messenger contact list
	/// </summary>
	public class WlmTile : BaseTile
	{
        MsnSidebarContent content;
		public WlmTile()
		{
			hasConfigWindow = false;
			hasFlyout = false;
		}

		public override Window ConfigurationWindow
		{
			get
            {
                return null;
            }
		}

		public override FrameworkElement FlyoutContent
		{
			get
            {
                return null;
            }
		}

		public override FrameworkElement SidebarContent
		{
			get
			{
				// Created once on first access and then reused, so the tile keeps a single content
				// control and a single refresh timer.
				if (content == null)
				{
                    content = new MsnSidebarContent();
                }
                return content;
            }
		}

    }
}
