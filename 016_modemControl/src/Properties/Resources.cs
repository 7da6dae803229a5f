/*
 * Hands out the tray icons by name, building each Icon from the assembly's embedded resource on
 * first request and returning the same instance on every later one. The lock lets several threads
 * ask at once without two of them creating the same icon.
 */
using System.Collections.Generic;
using System.Drawing;

namespace modemControl.Properties
{
    /// <summary>
    /// The tray icons, embedded from Properties\*.ico (blank placeholders). Each is loaded once, so
    /// the handle given to the tray stays valid.
    /// </summary>
    internal class Resources
    {
        /// <summary>
        /// Never emptied, so each loaded icon lives for the whole program.
        /// </summary>
        private static Dictionary<string, Icon> icons = new Dictionary<string, Icon>();

        private static Icon GetIcon(string name)
        {
            lock (icons)
            {
                Icon icon;
                if (!icons.TryGetValue(name, out icon))
                {
                    // The resource name is the property's name plus ".ico", e.g. lte_ico_on loads
                    // "lte_ico_on.ico"; the stream is not closed here.
                    icon = new Icon(typeof(Resources).Assembly.GetManifestResourceStream(name + ".ico"));
                    icons[name] = icon;
                }
                return icon;
            }
        }

        internal static Icon lte_ico_off_2 { get { return GetIcon("lte_ico_off_2"); } }
        internal static Icon lte_ico_on { get { return GetIcon("lte_ico_on"); } }
        internal static Icon disconnect { get { return GetIcon("disconnect"); } }
        internal static Icon _2g_ico_on { get { return GetIcon("_2g_ico_on"); } }
        internal static Icon _2g_ico_off { get { return GetIcon("_2g_ico_off"); } }
        internal static Icon _3g_ico_on { get { return GetIcon("_3g_ico_on"); } }
        internal static Icon _3g_ico_off { get { return GetIcon("_3g_ico_off"); } }
        internal static Icon arrow_ani01 { get { return GetIcon("arrow_ani01"); } }
        internal static Icon arrow_ani02 { get { return GetIcon("arrow_ani02"); } }
        internal static Icon arrow_ani03 { get { return GetIcon("arrow_ani03"); } }
    }
}
