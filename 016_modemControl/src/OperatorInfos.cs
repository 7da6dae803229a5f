/*
 * Reads and extends an operator list held in one XmlDocument that the constructor loads. Countries
 * under the root and operators under a country are found among direct children by their Name
 * attribute through findChild, while Entry elements are gathered with GetElementsByTagName, which
 * searches all descendants of the operator. getOperatorParms turns each Entry into an OpParams,
 * and updateOperatorParms builds missing Country, Operator and Entry elements through findOrAdd.
 * Changes stay in memory until SaveXml.
 */
using System;
using System.Collections.Generic;
using System.Xml;

namespace modemControl
{
    /// <summary>
    /// The operator list (ApnList.xml): Country elements hold Operator elements, which hold one
    /// Entry element per access point. Country and Operator carry a Name attribute; an Entry
    /// carries its parameters as attributes named as in PARAM_NAME.
    /// </summary>
    public class OperatorInfos
    {
        private string xmlPath;
        private XmlDocument xmlDoc;

        public OperatorInfos(string xmlPath)
        {
            this.xmlPath = xmlPath;
            this.xmlDoc = new XmlDocument();
            // Load throws if the file is missing or is not well-formed XML, so no object is
            // created then.
            this.xmlDoc.Load(xmlPath);
        }

        public List<string> getCountries()
        {
            return getNames(xmlDoc.DocumentElement, "Country");
        }

        public List<string> getOperators(string country)
        {
            // An unknown country makes findChild return null, and getNames then returns an empty
            // list.
            return getNames(findChild(xmlDoc.DocumentElement, "Country", country), "Operator");
        }

        public List<OpParams> getOperatorParms(string country, string op)
        {
            List<OpParams> list = new List<OpParams>();
            // If the country is unknown the inner call returns null and the outer one returns null
            // too, so an unknown country or operator yields an empty list.
            XmlElement opElement = findChild(findChild(xmlDoc.DocumentElement, "Country", country), "Operator", op);
            if (opElement == null)
                return list;

            foreach (XmlElement entry in opElement.GetElementsByTagName("Entry"))
            {
                OpParams opParams = new OpParams();
                opParams.Country = country;
                opParams.Operator = op;
                opParams.APN = entry.GetAttribute(PARAM_NAME.APN);
                opParams.UserName = entry.GetAttribute(PARAM_NAME.USERNAME);
                opParams.Password = entry.GetAttribute(PARAM_NAME.PASSWORD);
                opParams.Domain = entry.GetAttribute(PARAM_NAME.DOMAIN);
                // A missing attribute reads as an empty string, which Convert.ToInt32 rejects;
                // that or any other failure, such as "abc", stores 0.
                try { opParams.MCC = Convert.ToInt32(entry.GetAttribute(PARAM_NAME.MCC)); }
                catch (Exception) { opParams.MCC = 0; }
                try { opParams.MNC = Convert.ToInt32(entry.GetAttribute(PARAM_NAME.MNC)); }
                catch (Exception) { opParams.MNC = 0; }
                // Only this attribute is tested for presence, so when it is missing PhoneNum keeps
                // whatever the new OpParams holds.
                if (entry.HasAttribute(PARAM_NAME.PHONENUMBER))
                    opParams.PhoneNum = entry.GetAttribute(PARAM_NAME.PHONENUMBER);
                // Only the text "0" means off; a missing attribute reads as "" and counts as DHCP
                // on, as does "1" or any other value.
                opParams.DHCP = (entry.GetAttribute(PARAM_NAME.USEDHCP) != "0");
                opParams.IPAddress = entry.GetAttribute(PARAM_NAME.IPADDRESS);
                opParams.PrimaryDNS = entry.GetAttribute(PARAM_NAME.PRIMARYDNS);
                opParams.SecondaryDNS = entry.GetAttribute(PARAM_NAME.SECONDARYDNS);
                list.Add(opParams);
            }
            return list;
        }

        /// <summary>
        /// Adds an entry for the country, operator and APN when the list has none yet, and returns
        /// true only then. An entry already listed is left as it is.
        /// </summary>
        public bool updateOperatorParms(OpParams opParams)
        {
            // The country and operator are added to the document here, even when the method then
            // returns false because the APN is listed.
            XmlElement country = findOrAdd(xmlDoc.DocumentElement, "Country", opParams.Country);
            XmlElement op = findOrAdd(country, "Operator", opParams.Operator);
            // Duplicates are judged by APN alone, compared with case; an entry with the same APN
            // but other settings is not replaced.
            foreach (XmlElement listed in op.GetElementsByTagName("Entry"))
            {
                if (listed.GetAttribute(PARAM_NAME.APN) == opParams.APN)
                    return false;
            }

            XmlElement entry = xmlDoc.CreateElement("Entry");
            entry.SetAttribute(PARAM_NAME.APN, opParams.APN);
            entry.SetAttribute(PARAM_NAME.USERNAME, opParams.UserName);
            entry.SetAttribute(PARAM_NAME.PASSWORD, opParams.Password);
            entry.SetAttribute(PARAM_NAME.DOMAIN, opParams.Domain);
            entry.SetAttribute(PARAM_NAME.MCC, opParams.MCC.ToString());
            entry.SetAttribute(PARAM_NAME.MNC, opParams.MNC.ToString());
            entry.SetAttribute(PARAM_NAME.PHONENUMBER, opParams.PhoneNum);
            // Written as "1" or "0", matching the read side, which treats only "0" as off.
            entry.SetAttribute(PARAM_NAME.USEDHCP, (opParams.DHCP == true ? "1" : "0"));
            entry.SetAttribute(PARAM_NAME.IPADDRESS, opParams.IPAddress);
            entry.SetAttribute(PARAM_NAME.PRIMARYDNS, opParams.PrimaryDNS);
            entry.SetAttribute(PARAM_NAME.SECONDARYDNS, opParams.SecondaryDNS);
            op.AppendChild(entry);
            return true;
        }

        /// <summary>
        /// Writes the list back to the file it was loaded from.
        /// </summary>
        public void SaveXml()
        {
            xmlDoc.Save(xmlPath);
        }

        private List<string> getNames(XmlElement parent, string tag)
        {
            List<string> names = new List<string>();
            if (parent != null)
            {
                foreach (XmlNode node in parent.ChildNodes)
                {
                    // Only direct child elements with this tag count; an element without a Name
                    // attribute yields an empty string.
                    if (node is XmlElement && node.Name == tag)
                        names.Add(((XmlElement)node).GetAttribute("Name"));
                }
            }
            return names;
        }

        private XmlElement findChild(XmlElement parent, string tag, string name)
        {
            if (parent != null)
            {
                foreach (XmlNode node in parent.ChildNodes)
                {
                    // Returns the first child with this tag whose Name matches exactly, case
                    // included.
                    if (node is XmlElement && node.Name == tag && ((XmlElement)node).GetAttribute("Name") == name)
                        return (XmlElement)node;
                }
            }
            return null;
        }

        private XmlElement findOrAdd(XmlElement parent, string tag, string name)
        {
            XmlElement element = findChild(parent, tag, name);
            if (element == null)
            {
                // New elements are appended last, after the countries or operators already in the
                // file.
                element = xmlDoc.CreateElement(tag);
                element.SetAttribute("Name", name);
                parent.AppendChild(element);
            }
            return element;
        }
    }
}
