using System;
using System.Collections;
using System.Collections.Generic;

namespace prileno.vRDCommonLib.Params
{
    /// <summary>
    /// One configuration value, so that a table of values can be written to the offline data file.
    /// </summary>
    [Serializable]
    public class ConfigKeyParams
    {
        public string Key;
        public string Value;

        public static List<ConfigKeyParams> TransformHashtableToList(Hashtable values)
        {
            List<ConfigKeyParams> list = new List<ConfigKeyParams>();
            foreach (DictionaryEntry entry in values)
                list.Add(new ConfigKeyParams { Key = Convert.ToString(entry.Key), Value = Convert.ToString(entry.Value) });
            return list;
        }

        public static Hashtable TransformListToHashtable(List<ConfigKeyParams> list)
        {
            Hashtable values = new Hashtable();
            foreach (ConfigKeyParams item in list)
                values[item.Key] = item.Value;
            return values;
        }
    }
}
