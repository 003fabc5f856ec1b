/*
 * Wraps a SlideShow control as a tile: Load builds the control and sets caption and icon,
 * ShowOptions passes the control's options to the base, and Unload runs the base teardown before
 * the control's own.
 */
using System;
using TileLib;
using System.Windows.Controls;
using System.Windows.Media.Animation;
using System.Windows;
using System.Windows.Media.Imaging;

namespace SlideShow
{
    public class Tile : TileLib.BaseTile
    {
        /// <summary>
        /// Set only by Load; ShowOptions and Unload dereference it, so Load must run first.
        /// </summary>
        SlideShow Content;

        public override UserControl Load()
        {
            Content = new SlideShow();
            Caption = "SlideShow";
            Icon = new BitmapImage(new Uri("/SlideShow;component/Resources/SlideShow RC Small Icon.png", UriKind.Relative));
            return Content;
        }

        public override void ShowFlyout()
        {
 	        base.ShowFlyout();
        }

        public override void ShowOptions()
        {
            // Assigned before the base call so the base works with this control's options.
            OptionsContent = Content.options;
 	        base.ShowOptions();
        }

        public override void ChangeSide(int side)
        {

            base.ChangeSide(side);
        }

        public override void Unload()
        {
            base.Unload();
            Content.Unload();
        }
    }
}
