/*
 * Holds string constants that name the connection parameters: APN, credentials, domain, MCC and
 * MNC, phone number, DHCP, IP address and DNS servers.
 */
namespace modemControl
{
    public class PARAM_NAME
    {
        public const string APN = "APN";
        public const string USERNAME = "UserName";
        public const string PASSWORD = "Password";
        public const string DOMAIN = "Domain";
        public const string MCC = "MCC";
        public const string MNC = "MNC";
        public const string PHONENUMBER = "PhoneNumber";
        public const string USEDHCP = "UseDHCP";
        public const string IPADDRESS = "IPAddress";
        public const string PRIMARYDNS = "PrimaryDNS";
        public const string SECONDARYDNS = "SecondaryDNS";
    }
}
