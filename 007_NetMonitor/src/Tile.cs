/*
 * Adapts the NetMonitor panel to TileLib's BaseTile. Load creates the panel, sets the caption and
 * fills it with interfaces before returning it. The remaining overrides only call the base
 * behaviour.
 */
using TileLib;
using System.Windows.Controls;

namespace NetMonitor
{
    public class Tile : BaseTile
    {
        NetMonitor Content;

        public override UserControl Load()
        {
            // Each Load call creates a new panel and replaces the stored Content.
            Content = new NetMonitor();
            this.Caption = "NetMonitor";
            Content.Load();
            return Content;
        }

        public override void ShowFlyout()
        {
            base.ShowFlyout();
        }

        public override void ShowOptions()
        {
            base.ShowOptions();
        }

        public override void ChangeSide(int side)
        {
            base.ChangeSide(side);
        }

        public override void Unload()
        {
            base.Unload();
        }
    }
}
