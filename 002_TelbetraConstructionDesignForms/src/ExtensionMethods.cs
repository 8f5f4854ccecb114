using System;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using Telbetra.Construction.Design.Shared;

namespace Telbetra.Construction.Design.Forms
{
    public static class ExtensionMethods
    {
        /// <summary>
        /// Reads the number at the end of a control's or tool strip item's name, for controls kept
        /// as numbered sets.
        /// </summary>
        public static short GetIndex(this object instance)
        {

            string instanceName = string.Empty;
            Control ctl = null;
            ToolStripItem tsi = null;

            // Controls and tool strip items are the only kinds with a name here; any other object
            // leaves the name empty.
            ctl = instance as Control;

            if (ctl == null)
            {
                tsi = instance as ToolStripItem;

                if (tsi != null)
                {
                    instanceName = tsi.Name;
                }

            }
            else
            {
                instanceName = ctl.Name;
            }
            // Takes the trailing digits of the name, skipping underscores before them;
            // "picHilfe_0" gives 0 and "cmd12" gives 12. A name with no trailing digits, or a null
            // instance, leaves the empty string and throws.
            Group groupIndex = Regex.Match(instanceName, "_*(?<index>[0-9]+)$").Groups["index"];
            if (!groupIndex.Success)
            {
                throw new ArgumentException(string.Format("The index of the control '{0}' cannot be parsed.", instanceName), "instance");
            }

            // Digits beyond the range of short, such as "_40000", make Parse throw an
            // OverflowException.
            return short.Parse(groupIndex.Value);
        }

        /// <summary>
        /// Returns every descendant control, not just the direct children; a null instance gives an
        /// empty array.
        /// </summary>
        public static Control[] GetChildControls(this Control instance)
        {
            List<Control> result = new List<Control>();

            if (instance != null)
            {
                // Depth-first and pre-order: each child comes before its own descendants, and the
                // instance itself is not included.
                foreach (Control child in instance.Controls)
                {
                    result.Add(child);
                    //Recurse
                    result.AddRange(GetChildControls(child));
                }
            }

            return result.ToArray();
        }

        /// <summary>
        /// A null control is ignored rather than passed to the registry.
        /// </summary>
        public static void SetToolTipText(this Control instance, string value)
        {
            if (instance != null)
            {
                Framework.SingletonBase<ToolTipRegistry, Lazy<ToolTipRegistry>>.Instance.SetText(instance, value);
            }
        }

        public static string GetToolTipText(this Control instance)
        {
            if (instance != null)
            {
                // A null control gives an empty string rather than a registry lookup.
                return Framework.SingletonBase<ToolTipRegistry, Lazy<ToolTipRegistry>>.Instance.GetText(instance);
            }

            return string.Empty;
        }

        /// <summary>
        /// Returns the Top position of the ListViewItem object's bounds. 
        /// </summary>
        /// <param name="instance">ListViewItem object that contains the bounds needed to retrieve the Top</param>
        /// <returns>The Top bounds</returns>
        public static int Top(this ListViewItem instance)
        {
            if (instance != null)
            {
                return instance.Bounds.Top;
            }

            return 0;
        }

        /// <summary>
        /// Returns the Height of the ListViewItem object's bounds.
        /// </summary>
        /// <param name="instance">ListViewItem object that contains the bounds needed to retrieve the Height.</param>
        /// <returns>The Height of the ListViewItem object's bounds</returns>
        public static int Height(this ListViewItem instance)
        {
            if (instance != null)
            {
                return instance.Bounds.Height;
            }

            return 0;
        }

        /// <summary>
        /// Gets the visible usable width of the control including any scrollbars.
        /// </summary>
        /// <param name="instance">Control</param>
        /// <returns></returns>
        public static int GetUsableWidth(this Control instance)
        {
            int width = 0;

            if (instance != null)
            {
                width = instance.Width;
            }

            // A null instance fails both checks, so the width stays 0.
            ScrollableControl scrollableControl = instance as ScrollableControl;
            if (scrollableControl != null && scrollableControl.AutoScroll)
            {
                //make sure we can get the size of the auto scroll minimum
                width = Math.Max(scrollableControl.AutoScrollMinSize.Width, width);
            }

            return width;
        }

        /// <summary>
        /// Gets the visible usable height of the control including any scrollbars.
        /// </summary>
        /// <param name="instance">Control</param>
        /// <returns></returns>
        public static int GetUsableHeight(this Control instance)
        {
            int height = 0;

            if (instance != null)
            {
                height = instance.Height;
            }

            ScrollableControl scrollableControl = instance as ScrollableControl;
            // Same rule as the width: with AutoScroll on, the larger of height and scroll minimum
            // wins, and a null instance gives 0.
            if (scrollableControl != null && scrollableControl.AutoScroll)
            {
                //make sure we can get the size of the auto scroll minimum
                height = Math.Max(scrollableControl.AutoScrollMinSize.Height, height);
            }

            return height;
        }

        /// <summary>
        /// Checks if ScrollableControl should scroll to control (eg for autoscroll functionality). NOTE: ListViews should
        /// not allow autoscroll otherwise all the contents jumps to correct position
        /// </summary>
        /// <param name="instance">ScrollableControl</param>
        /// <param name="activeControl"></param>
        /// <returns></returns>
        public static bool ShouldScrollToControl(this ScrollableControl instance, Control activeControl)
        {
            bool shouldScroll = true;

            //don't scroll to list views
            if (typeof(System.Windows.Forms.ListView).IsInstanceOfType(activeControl))
            {
                shouldScroll = false;
            }

            return shouldScroll;
        }

        public static void SetPanelBackColorFromTheme(this Control instance)
        {
            if (instance != null)
            {
                instance.BackColor = Framework.Interop.Mfc.AfxGlobalData.ColorBarFace;
            }
        }
    }
}
