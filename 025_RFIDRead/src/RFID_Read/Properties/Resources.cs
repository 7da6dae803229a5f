/*
 * Builds one ResourceManager over the RFID_Read.Properties.Resources resources in this assembly on
 * first access and keeps it. It also holds a Culture value that callers may set; no resource
 * strings are read here.
 */
using System.Globalization;
using System.Resources;

namespace RFID_Read.Properties
{  
    /// <summary>
	/// Strongly-typed and parameterized string resources.
	/// </summary>
	internal class Resources
	{  
		private static ResourceManager _resMgr;
        private static CultureInfo _resCulture;
        
        internal Resources(){}
        
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        public static ResourceManager ResourceManager {
            get {
				// The manager is created on the first get, and every later get returns that same
				// instance.
				if ((_resMgr == null))
                {
                    ResourceManager temp = new ResourceManager("RFID_Read.Properties.Resources", typeof(Resources).Assembly);
                    _resMgr = temp;
                }
                return _resMgr;
            }
        }
        
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        public static CultureInfo Culture {
            get {
				// Null until a caller assigns it.
				return _resCulture;
            }
            set {
                _resCulture = value;
            }
        }
    }
}
