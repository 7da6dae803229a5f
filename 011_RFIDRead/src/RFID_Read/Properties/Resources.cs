/*
 * Creates one ResourceManager for the "RFID_Read.Properties.Resources" resources of this assembly
 * on first use and hands out that cached instance afterward. The Culture property only stores and
 * returns a value, and nothing in this class passes it on to the manager.
 */
using System.Resources;
using System.ComponentModel;
using System.Globalization;

namespace RFID_Read.Properties
{
    class Resources
    {
        static ResourceManager _resMgr;
        static CultureInfo _resCulture;

        internal Resources()
        {
        }

        [EditorBrowsable(EditorBrowsableState.Advanced)]
        public static ResourceManager ResourceManager
        {
            get
            {
                // Built on the first read of the property, and later reads return the same stored
                // instance.
                if (((object)_resMgr) == null)
                {
                    ResourceManager temp = new ResourceManager("RFID_Read.Properties.Resources", typeof(Resources).Assembly);
                    _resMgr = temp;
                }
                return _resMgr;
            }
        }

        [EditorBrowsable(EditorBrowsableState.Advanced)]
        public static CultureInfo Culture
        {
            get
            {
                return _resCulture;
            }
            set
            {
                _resCulture = value;
            }
        }
    }
}
