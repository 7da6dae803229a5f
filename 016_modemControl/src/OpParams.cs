using System.Windows.Forms;

namespace modemControl
{
    /// <summary>
    /// 통신사의 접속파라메터값들을 보관하는 모임이다.
    /// 이 모임을 왜 OperatorInfo라고 이름지어서는 안되는가? 클라스의 역할에서 볼 때 Operator는 일부 파라메터에 불과하지만 상기와 같이 정의시는 이를 Operator로 착각해서 개발할수 있다.  
    /// </summary>
    public class OpParams
    {
        //Defined in Rasdlg.h
        public string Country = string.Empty;//szUserType
        public string Operator = string.Empty;//szIsp
        public string APN = string.Empty;//szServiceName
        public string UserName = string.Empty;//szUserName
        public string Password = string.Empty;//szPassword
        public string Domain = string.Empty;//szRasDomain
        /// <summary>
        /// MCC and MNC default to 0, which is also the value stored when a code cannot be parsed.
        /// </summary>
        public int MCC;
        public int MNC;
        public string PhoneNum = string.Empty;//szPhoneNumber
        public bool DHCP = true;//bUseDHCP
        public string IPAddress = string.Empty;//szIPAddress
        public string PrimaryDNS = string.Empty;//szPrimaryDNS
        public string SecondaryDNS = string.Empty;//szSecondaryDNS

        public string Local = string.Empty;
        public string Distance = string.Empty;
        public string International = string.Empty;

        /// <summary>
        /// PhoneNum defaults to "*99#", which differs from the "*99***1#" that setDefaultValues
        /// writes for a new profile.
        /// </summary>
        public OpParams()
        {
            this.PhoneNum = "*99#";
            this.Local = "G";
            this.Distance = "G";
            this.International = "G";
        }

        /// <summary>
        /// Must restore the same values as the field initializers and the constructor. When a field
        /// is added, change all three together.
        /// </summary>
        public void resetContents()
        {
            this.Country = string.Empty;
            this.Operator = string.Empty;
            this.APN = string.Empty;
            this.UserName = string.Empty;
            this.Password = string.Empty;
            this.Domain = string.Empty;
            this.MCC = 0;
            this.MNC = 0;
            this.PhoneNum = "*99#";
            this.DHCP = true;
            this.IPAddress = string.Empty;
            this.PrimaryDNS = string.Empty;
            this.SecondaryDNS = string.Empty;
            this.Local = "G";
            this.Distance = "G";
            this.International = "G";
        }
    }
}
