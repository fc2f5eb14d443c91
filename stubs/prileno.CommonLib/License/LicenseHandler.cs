// Stand-in for the maker's shared library prileno.CommonLib (licence reading and verification); written from the callers in this program.
using System;
using System.Globalization;
using System.Xml;

namespace prileno.CommonLib.License
{
    /// <summary>
    /// Reads licence texts. A licence is XML:
    /// <code>
    /// &lt;License&gt;
    ///   &lt;ProductType&gt;Enterprise&lt;/ProductType&gt; &lt;EvalLicense&gt;false&lt;/EvalLicense&gt;
    ///   &lt;ExpireDays/&gt; &lt;ExpireDate/&gt; &lt;MaxServers/&gt; &lt;MaxClients/&gt; &lt;MaxObjects/&gt; (each optional)
    ///   &lt;vCustomerId/&gt; &lt;wCustomerId/&gt; &lt;MaintenanceStart/&gt; &lt;MaintenanceEnd/&gt; &lt;Hosts&gt;&lt;Host/&gt;&lt;/Hosts&gt;
    ///   &lt;ObjectType Id="2104" MaxAmount="5"/&gt;
    ///   &lt;Modules&gt;&lt;Module DllName="x.dll" UniqueName="Core" Version="7.0"&gt;&lt;ObjectType .../&gt;&lt;/Module&gt;&lt;/Modules&gt;
    ///   &lt;TimeBomb InstallDate="ticks" LastLogonDate="ticks"/&gt; (trial licences only)
    /// &lt;/License&gt;
    /// </code>
    /// The maker's licence verification cannot be had, and no key is made for it: verifyLicense
    /// refuses every licence.
    /// </summary>
    public static class LicenseHandler
    {
        /// <summary>
        /// Folder of the assemblies when the code runs inside a web application; empty for the
        /// desktop application.
        /// </summary>
        public static string WebAppFolder { get; set; }

        /// <summary>
        /// Parses a licence text; throws when the text is no licence.
        /// </summary>
        public static LicenseClass readLicense(string licenseText)
        {
            return new LicenseClass(Load(licenseText).DocumentElement);
        }

        /// <summary>
        /// Checks the licence's integrity. Every licence is refused.
        /// </summary>
        public static bool verifyLicense(string licenseText)
        {
            return false;
        }

        /// <summary>
        /// Returns the trial data of a licence, or null when the licence has none.
        /// </summary>
        public static TimeBomb GetTimeBombInfoFromLicense(string licenseText)
        {
            XmlElement bomb = Load(licenseText).DocumentElement["TimeBomb"];
            if (bomb == null)
            {
                return null;
            }
            return new TimeBomb(new DateTime(Convert.ToInt64(bomb.GetAttribute("InstallDate"))),
                new DateTime(Convert.ToInt64(bomb.GetAttribute("LastLogonDate"))));
        }

        /// <summary>
        /// Returns the licence text with the trial data replaced by the given one.
        /// </summary>
        public static string SetTimeBombInfoToLicense(string licenseText, TimeBomb bomb)
        {
            XmlDocument doc = Load(licenseText);
            XmlElement element = doc.DocumentElement["TimeBomb"];
            if (element == null)
            {
                element = (XmlElement)doc.DocumentElement.AppendChild(doc.CreateElement("TimeBomb"));
            }
            element.SetAttribute("InstallDate", bomb.InstallDate.Ticks.ToString(CultureInfo.InvariantCulture));
            element.SetAttribute("LastLogonDate", bomb.LastLogonDate.Ticks.ToString(CultureInfo.InvariantCulture));
            return doc.OuterXml;
        }

        private static XmlDocument Load(string licenseText)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(licenseText);
            if (doc.DocumentElement.Name != "License")
            {
                throw new FormatException("The text is no licence.");
            }
            return doc;
        }
    }
}
