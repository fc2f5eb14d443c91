using System;
using System.Collections;
using prileno.vCCAPI.Common.Extensions;

namespace prileno.vCCAPI.Common
{
    /// <summary>
    /// Implementation of global helpfull functions to get extension values
    /// </summary>
    public static class ExtensionHelper
    {
        /// <summary>
        /// This function will take a hashtable an an enum. It will then find the value of the enum as 
        /// extensionId. After that it will try to get the matching string array from the hashtable and 
        /// parse the first element of the array to a string. 
        /// </summary>
        /// <param name="extensions">containing extension information</param>
        /// <param name="myEnum">containing extension id</param>
        /// <param name="throwError">indicates if an exception should be thrown or default values should be returned in case of error</param>
        /// <returns>the value of the extension</returns>
        public static string GetFirstStringFromExtArray(Hashtable extensions, Enum myEnum, bool throwError)
        {
            // With throwError true, a missing key, null table or empty array raises an exception;
            // with false those cases give an empty string.
            try
            {
                if (throwError == true)
                    return Convert.ToString(ExtensionHelper.GetExtArray(extensions, myEnum).GetValue(0));

                // The enum is turned into its integer value, so keys in the table must be boxed
                // ints: a key stored as long or as the enum itself is not found.
                if (extensions.ContainsKey(Convert.ToInt32(myEnum)) == true)
                    return Convert.ToString(ExtensionHelper.GetExtArray(extensions,myEnum).GetValue(0));

                return string.Empty;
            }
            catch (Exception ex)
            {
                // Rethrowing with throw ex resets the exception's stack trace to this method.
                if (throwError) throw ex;

                return string.Empty;
            }
        }

        /// <summary>
        /// This function will take a hashtable and an extension id. After that it will try to get the
        /// matching string array from the hashtable and parse the first element of the array to a string. 
        /// </summary>
        /// <param name="extensions">containing extension information</param>
        /// <param name="extensionId">containing extension id</param>
        /// <param name="throwError">indicates if an exception should be thrown or default values should be returned in case of error</param>
        /// <returns>the value of the extension</returns>
        public static string GetFirstStringFromExtArrayByInt(Hashtable extensions, int extensionId, bool throwError)
        {
            try
            {
                // The lookup returns null for a missing key, and GetValue on it throws, which is
                // the error this mode reports.
                if (throwError == true)
                    return Convert.ToString(((Array)extensions[extensionId]).GetValue(0));

                // A key that is present but holds an empty array still throws inside and falls to
                // the catch, returning empty.
                if (extensions.ContainsKey(extensionId) == true)
                    return Convert.ToString(((Array)extensions[extensionId]).GetValue(0));

                return string.Empty;
            }
            catch (Exception ex)
            {
                if (throwError) throw ex;

                return string.Empty;
            }
        }

        /// <summary>
        /// This function will take a hashtable an an enum. It will then find the value of the enum as 
        /// extensionId. After that it will try to get the matching string array from the hashtable and 
        /// parse the first element of the array to an integer value. 
        /// </summary>
        /// <param name="extensions">containing extension information</param>
        /// <param name="myEnum">containing extension id</param>
        /// <param name="throwError">indicates if an exception should be thrown or default values should be returned in case of error</param>
        /// <returns>the value of the extension</returns>
        public static int GetFirstInt32FromExtArray(Hashtable extensions, Enum myEnum, bool throwError)
        {
            // Same rules as the string form, but failures give 0, so a stored value of 0 cannot be
            // told apart from a missing one.
            try
            {
                if (throwError == true)
                    return Convert.ToInt32(ExtensionHelper.GetExtArray(extensions,myEnum).GetValue(0));

                // Convert.ToInt32 of a string like "12" gives 12, while a non-numeric string
                // throws and is turned into 0 here.
                if (extensions.ContainsKey(Convert.ToInt32(myEnum)) == true)
                    return Convert.ToInt32(ExtensionHelper.GetExtArray(extensions, myEnum).GetValue(0));

                return 0;
            }
            catch (Exception ex)
            {
                if (throwError) throw ex;

                return 0;
            }
        }

        /// <summary>
        /// This function will take a hashtable and an extension id. After that it will try to get the
        /// matching string array from the hashtable and parse the first element of the array to an integer value. 
        /// </summary>
        /// <param name="extensions">containing extension information</param>
        /// <param name="extensionId">containing extension id</param>
        /// <param name="throwError">indicates if an exception should be thrown or default values should be returned in case of error</param>
        /// <returns>the value of the extension</returns>
        public static int GetFirstInt32FromExtArrayByInt(Hashtable extensions, int extensionId, bool throwError)
        {
            // Missing keys give 0 without throwing, so check ContainsKey yourself when 0 is a
            // valid value.
            try
            {
                if (throwError == true)
                    return Convert.ToInt32(((Array)extensions[extensionId]).GetValue(0));

                if (extensions.ContainsKey(extensionId) == true)
                    return Convert.ToInt32(((Array)extensions[extensionId]).GetValue(0));

                return 0;
            }
            catch (Exception ex)
            {
                if (throwError) throw ex;

                return 0;
            }
        }

        /// <summary>
        /// Thic function takes a hashtable an an enum. It will then find the value of the enum as 
        /// extensionId. After that it will try to get the matching string array from the hashtable
        /// and return it as an array. 
        /// </summary>
        /// <param name="extensions">containing extension information</param>
        /// <param name="myEnum">containing extension id</param>
        /// <returns>string[] with the extension information</returns>
        public static Array GetExtArray(Hashtable extensions, Enum myEnum)
        {
            // Returns null when the key is absent, and throws InvalidCastException if the stored
            // value is not an Array.
            int iEnumValue = Convert.ToInt32(myEnum);
            return ((Array)extensions[iEnumValue]);
        }

        /// <summary>
        /// Gets the extension denoted by the given id. Always returns an empty string.
        /// </summary>
        /// <param name="ex">the server extensions</param>
        /// <param name="id">the extension id</param>
        /// <returns>an empty string</returns>
        public static string GetExtension(ExtensionsServerBM ex, int id)
        {
            // Both arguments are ignored.
            return string.Empty;
        }
    }

    public static class ExtensionAccessor
    {
        /// <summary>
        /// Write-once like the other accessors: the first non-null value is kept.
        /// </summary>
        private static IDataItemExtensions m_Extensions;

        #region public property

        public static IDataItemExtensions Extensions
        {
            get
            {
                return ExtensionAccessor.m_Extensions;
            }
            set
            {
                if (ExtensionAccessor.m_Extensions == null)
                    ExtensionAccessor.m_Extensions = value;
            }
        }
        #endregion
    }
}
