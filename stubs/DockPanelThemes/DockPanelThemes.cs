// Stands for the DockPanelSuite theme packages (ThemeVS2005 and ThemeVS2015), which are not served
// here. A DockPanel shows no content until its theme has set every factory of its extender; these
// themes take the factories of the DockPanelSuite core's own plain theme, with tab strips,
// captions and auto-hide strips of their own (PlainStrips.cs), and the VS2015 one reads its
// colours from a .vstheme file.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Reflection;
using System.Xml;
using WeifenLuo.WinFormsUI.Docking;

namespace WeifenLuo.WinFormsUI.Docking
{
    /// <summary>
    /// Base of the stand-in themes: takes the factories, painting and image services of the core's
    /// own plain theme.
    /// </summary>
    public abstract class PlainThemeBase : ThemeBase
    {
        protected PlainThemeBase()
        {
            Type plainType = typeof(ThemeBase).Assembly.GetType("WeifenLuo.WinFormsUI.Docking.DefaultTheme");
            ThemeBase plain = (ThemeBase)Activator.CreateInstance(plainType, true);
            foreach (PropertyInfo p in typeof(DockPanelExtender).GetProperties())
            {
                if (p.CanRead && p.CanWrite)
                    p.SetValue(Extender, p.GetValue(plain.Extender, null), null);
            }
            // The core's own strips and captions are empty placeholders; these draw tabs and titles.
            PlainStripFactory strips = new PlainStripFactory();
            Extender.AutoHideStripFactory = strips;
            Extender.DockPaneCaptionFactory = strips;
            Extender.DockPaneStripFactory = strips;
            ColorPalette = plain.ColorPalette;
            PaintingService = plain.PaintingService;
            ImageService = plain.ImageService;
            Skin = plain.Skin;
        }

        /// <summary>Ground of the strips.</summary>
        public Color StripBack { get; set; } = SystemColors.ControlLight;
        public Color CaptionActiveBack { get; set; } = SystemColors.ActiveCaption;
        public Color CaptionActiveText { get; set; } = SystemColors.ActiveCaptionText;
        public Color CaptionInactiveBack { get; set; } = SystemColors.InactiveCaption;
        public Color CaptionInactiveText { get; set; } = SystemColors.InactiveCaptionText;
        public Color TabActiveBack { get; set; } = SystemColors.Window;
        public Color TabInactiveBack { get; set; } = SystemColors.Control;
        public Color TabText { get; set; } = SystemColors.ControlText;
    }

    /// <summary>The classic (Visual Studio 2005 look) theme.</summary>
    public class VS2005Theme : PlainThemeBase
    {
    }
}

namespace WeifenLuo.WinFormsUI.ThemeVS2015
{
    /// <summary>
    /// The flat (Visual Studio 2015 look) theme, coloured from the bytes of a .vstheme file: its
    /// Environment colours give the window, tab and caption colours of the palette.
    /// </summary>
    public class VS2015ThemeBase : PlainThemeBase
    {
        public VS2015ThemeBase(byte[] themeXml)
        {
            if (themeXml == null || themeXml.Length == 0)
                return;
            Dictionary<string, Color> colors = ReadColors(themeXml);
            Color c;
            if (colors.TryGetValue("Background", out c)) StripBack = c;
            if (colors.TryGetValue("ToolWindowCaptionActive", out c)) CaptionActiveBack = c;
            if (colors.TryGetValue("ToolWindowCaptionActiveText", out c)) CaptionActiveText = c;
            if (colors.TryGetValue("ToolWindowCaptionInactive", out c)) CaptionInactiveBack = c;
            if (colors.TryGetValue("ToolWindowCaptionInactiveText", out c)) CaptionInactiveText = c;
            if (colors.TryGetValue("FileTabSelected", out c)) TabActiveBack = c;
            if (colors.TryGetValue("FileTabInactive", out c)) TabInactiveBack = c;
        }

        /// <summary>
        /// Colours of the Environment category: &lt;Color Name="X"&gt;&lt;Background Type=".." Source="AARRGGBB"/&gt;,
        /// and "XText" for a Foreground element.
        /// </summary>
        private static Dictionary<string, Color> ReadColors(byte[] themeXml)
        {
            Dictionary<string, Color> colors = new Dictionary<string, Color>();
            XmlDocument doc = new XmlDocument();
            using (MemoryStream ms = new MemoryStream(themeXml))
                doc.Load(ms);
            foreach (XmlElement category in doc.GetElementsByTagName("Category"))
            {
                if (category.GetAttribute("Name") != "Environment")
                    continue;
                foreach (XmlElement color in category.GetElementsByTagName("Color"))
                {
                    string name = color.GetAttribute("Name");
                    foreach (XmlNode part in color.ChildNodes)
                    {
                        XmlElement e = part as XmlElement;
                        uint argb;
                        if (e == null || !uint.TryParse(e.GetAttribute("Source"), NumberStyles.HexNumber, CultureInfo.InvariantCulture, out argb))
                            continue;
                        colors[e.Name == "Foreground" ? name + "Text" : name] = Color.FromArgb(unchecked((int)argb));
                    }
                }
            }
            return colors;
        }
    }
}
