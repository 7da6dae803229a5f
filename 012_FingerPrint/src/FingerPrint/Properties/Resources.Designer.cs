using System.Globalization;
using System.Resources;

namespace FingerPrint.Properties
{
    internal class Resources
    {
        static ResourceManager _resMgr;
        static CultureInfo _resCulture;
        internal Resources() { }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        public static ResourceManager ResourceManager
        {
            get
            {
                if ((object.ReferenceEquals(_resMgr, null)))
                {
                    ResourceManager temp = new ResourceManager("FingerPrint.Properties.Resources", typeof(Resources).Assembly);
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
                return _resCulture;
            }
            set
            {
                _resCulture = value;
            }
        }
    }
}
