// Stand-in for the maker's shared library prileno.CommonLib (parsed licence); written from the callers in this program.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.Xml;

namespace prileno.CommonLib.License
{
    /// <summary>
    /// A licence as read by LicenseHandler.readLicense. Limits that the licence text leaves out
    /// are int.MaxValue (no limit), a missing expiry date is DateTime.MaxValue.
    /// </summary>
    public class LicenseClass
    {
        private readonly IDictionary m_MaxAmounts;
        private readonly List<string> m_Hosts = new List<string>();

        internal LicenseClass(XmlElement license)
        {
            ProdLicType = (ProductType)Enum.Parse(typeof(ProductType), Text(license, "ProductType", "Enterprise"), true);
            EvalLicense = Convert.ToBoolean(Text(license, "EvalLicense", "false"));
            IsTimeBombed = license["TimeBomb"] != null;
            ExpireDays = Number(license, "ExpireDays");
            ExpireDate = Date(license, "ExpireDate", DateTime.MaxValue);
            MaxServers = Number(license, "MaxServers");
            MaxClients = Number(license, "MaxClients");
            MaxObjects = Number(license, "MaxObjects");
            vCustomerId = Text(license, "vCustomerId", string.Empty);
            wCustomerId = Text(license, "wCustomerId", string.Empty);
            MaintenanceStart = Date(license, "MaintenanceStart", DateTime.MinValue);
            MaintenanceEnd = Date(license, "MaintenanceEnd", DateTime.MaxValue);
            m_MaxAmounts = ReadMaxAmounts(license);
            foreach (XmlElement host in license.SelectNodes("Hosts/Host"))
            {
                m_Hosts.Add(host.InnerText.Trim());
            }

            List<LicenseModule> modules = new List<LicenseModule>();
            foreach (XmlElement module in license.SelectNodes("Modules/Module"))
            {
                modules.Add(new LicenseModule(module.GetAttribute("DllName"), module.GetAttribute("UniqueName"),
                    module.GetAttribute("Version"), module.GetAttribute("Description"), ReadMaxAmounts(module),
                    MaxServers, MaxClients, EvalLicense, ProdLicType));
            }
            Modules = modules.ToArray();
        }

        #region Properties

        public LicenseModule[] Modules { get; private set; }

        public ProductType ProdLicType { get; private set; }

        public bool EvalLicense { get; private set; }

        public bool IsTimeBombed { get; private set; }

        public int ExpireDays { get; private set; }

        public DateTime ExpireDate { get; private set; }

        public int MaxServers { get; private set; }

        public int MaxClients { get; private set; }

        public int MaxObjects { get; private set; }

        public string vCustomerId { get; private set; }

        public string wCustomerId { get; private set; }

        public DateTime MaintenanceStart { get; private set; }

        public DateTime MaintenanceEnd { get; private set; }

        #endregion

        #region Methods

        /// <summary>
        /// A licence without a Hosts list holds for every host; otherwise the machine name must be
        /// listed (ignoring case).
        /// </summary>
        public bool IsAllowedForCurrentHost()
        {
            return m_Hosts.Count == 0 || m_Hosts.Exists(h => string.Equals(h, Environment.MachineName, StringComparison.OrdinalIgnoreCase));
        }

        public int GetMaxAmountForObjectType(int objectType)
        {
            return GetMaxAmount(m_MaxAmounts, objectType);
        }

        internal static int GetMaxAmount(IDictionary maxAmounts, int objectType)
        {
            if (maxAmounts != null && maxAmounts.Contains(objectType))
            {
                return Convert.ToInt32(maxAmounts[objectType]);
            }
            return int.MaxValue;
        }

        private static IDictionary ReadMaxAmounts(XmlElement parent)
        {
            Hashtable amounts = new Hashtable();
            foreach (XmlElement objectType in parent.SelectNodes("ObjectType"))
            {
                amounts[Convert.ToInt32(objectType.GetAttribute("Id"))] = Convert.ToInt32(objectType.GetAttribute("MaxAmount"));
            }
            return amounts;
        }

        private static string Text(XmlElement parent, string name, string defaultValue)
        {
            XmlElement child = parent[name];
            return child == null ? defaultValue : child.InnerText.Trim();
        }

        private static int Number(XmlElement parent, string name)
        {
            return Convert.ToInt32(Text(parent, name, int.MaxValue.ToString()), CultureInfo.InvariantCulture);
        }

        private static DateTime Date(XmlElement parent, string name, DateTime defaultValue)
        {
            XmlElement child = parent[name];
            return child == null ? defaultValue : DateTime.Parse(child.InnerText, CultureInfo.InvariantCulture);
        }

        #endregion
    }
}
