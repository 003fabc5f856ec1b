// Stand-in for the host library that tiles 003, 004, 006, 007, 009, 010 and 011 derive from: the
// host program is not part of this repository. It holds only the members those tiles call or
// override, and shows flyouts and options in plain windows.
using System;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using System.Xml.Linq;

namespace TileLib
{
    public class BaseTile
    {
        private string caption;

        /// <summary>
        /// Raised at each change of Caption, so the host can show the new text.
        /// </summary>
        public event EventHandler CaptionChanged;

        public string Caption
        {
            get { return caption; }
            set
            {
                caption = value;
                if (CaptionChanged != null)
                    CaptionChanged(this, EventArgs.Empty);
            }
        }

        public ImageSource Icon { get; set; }

        public UserControl FlyoutContent { get; set; }

        public UserControl OptionsContent { get; set; }

        public virtual UserControl Load()
        {
            return null;
        }

        public virtual void Unload()
        {
        }

        public virtual void ShowFlyout()
        {
            ShowInWindow(FlyoutContent);
        }

        public virtual void ShowOptions()
        {
            ShowInWindow(OptionsContent);
        }

        public virtual void ChangeSide(int side)
        {
        }

        private void ShowInWindow(UserControl content)
        {
            if (content == null)
                return;
            // A control already shown has its window brought forward, not a second one.
            Window shown = content.Parent as Window;
            if (shown != null)
            {
                shown.Activate();
                return;
            }
            Window window = new Window();
            window.WindowStyle = WindowStyle.ToolWindow;
            window.Title = Caption;
            window.SizeToContent = SizeToContent.WidthAndHeight;
            window.Content = content;
            // Releases the content, so a tile may show the same control again later.
            window.Closed += delegate { window.Content = null; };
            window.Show();
        }

        /// <summary>
        /// Settings of every tile, kept with their types in one file beside this assembly.
        /// </summary>
        private static string SettingsPath
        {
            get { return Path.Combine(Path.GetDirectoryName(typeof(BaseTile).Assembly.Location), "TileLib.settings.xml"); }
        }

        private static XElement FindSetting(XDocument doc, string section, string key)
        {
            return doc.Root.Elements("setting").FirstOrDefault(
                e => (string)e.Attribute("section") == section && (string)e.Attribute("key") == key);
        }

        /// <summary>
        /// Returns the value last written under section and key, with the type it had, or null
        /// when none was written.
        /// </summary>
        public object ReadSetting(string section, string key)
        {
            if (!File.Exists(SettingsPath))
                return null;
            XElement setting = FindSetting(XDocument.Load(SettingsPath), section, key);
            if (setting == null || setting.Attribute("type") == null)
                return null;
            Type type = Type.GetType((string)setting.Attribute("type"));
            return Convert.ChangeType(setting.Value, type, CultureInfo.InvariantCulture);
        }

        public void WriteSetting(string section, string key, object value)
        {
            XDocument doc = File.Exists(SettingsPath) ? XDocument.Load(SettingsPath) : new XDocument(new XElement("settings"));
            XElement setting = FindSetting(doc, section, key);
            if (setting != null)
                setting.Remove();
            setting = new XElement("setting", new XAttribute("section", section), new XAttribute("key", key));
            if (value != null)
            {
                setting.Add(new XAttribute("type", value.GetType().FullName));
                setting.Value = Convert.ToString(value, CultureInfo.InvariantCulture);
            }
            doc.Root.Add(setting);
            doc.Save(SettingsPath);
        }
    }
}
