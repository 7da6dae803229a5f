/*
 * Gives lazy access to this assembly's "RFID_IndicateRSSI.Properties.Resources" resources through
 * a ResourceManager, and holds a culture that callers can set.
 */
using System.Globalization;

namespace RFID_IndicateRSSI.Properties
{
    internal class Resources
    {
        private static global::System.Resources.ResourceManager _resMgr;
        private static global::System.Globalization.CultureInfo _resCulture;
        internal Resources() { }
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        public static global::System.Resources.ResourceManager ResourceManager
        {
            get
            {
                // The manager is built on the first read of the property, and later reads return
                // that same instance.
                if ((_resMgr == null))
                {
                    global::System.Resources.ResourceManager temp =
                       new global::System.Resources.ResourceManager(
                                                              "RFID_IndicateRSSI.Properties.Resources",
                                                              typeof(Resources).Assembly);
                    _resMgr = temp;
                }
                return _resMgr;
            }
        }
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        public static global::System.Globalization.CultureInfo Culture
        {
            get
            {
                // The culture is only stored and returned here; nothing in this class passes it to
                // the ResourceManager.
                return _resCulture;
            }
            set
            {
                _resCulture = value;
            }
        }
    }
}
