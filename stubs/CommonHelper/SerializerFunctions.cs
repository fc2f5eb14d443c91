// Stand-in for the maker's shared library CommonHelper (CommonHelper.Helper.SerializerFunctions): XML serialisation of property objects.
using System;
using System.IO;
using System.Xml.Serialization;

namespace CommonHelper.Helper
{
    /// <summary>
    /// Turns objects into XML strings and back with the XmlSerializer.
    /// </summary>
    public static class SerializerFunctions
    {
        /// <summary>
        /// Returns the object read from the XML string, or null when the string can't be read as the type.
        /// </summary>
        public static object GetObjectFromXmlString(Type type, string xml)
        {
            try
            {
                using (var reader = new StringReader(xml))
                    return new XmlSerializer(type).Deserialize(reader);
            }
            catch (Exception)
            {
                return null;
            }
        }

        /// <summary>
        /// Returns the XML string of the object, or an empty string when it can't be serialised.
        /// </summary>
        public static string GetXmlStringForObject(Type type, object value)
        {
            try
            {
                using (var writer = new StringWriter())
                {
                    new XmlSerializer(type).Serialize(writer, value);
                    return writer.ToString();
                }
            }
            catch (Exception)
            {
                return string.Empty;
            }
        }
    }
}
