using System.Collections.Generic;
using prileno.vCCCommonLib.Security;

namespace prileno.vRDCommonLib.Params
{
    public static class SecurityParamHelper
    {
        /// <summary>
        /// Two assignment lists are equal when both are null, or both hold equal entries in the
        /// same order.
        /// </summary>
        public static bool Equals(List<SecurityGroupAssignments> list1, List<SecurityGroupAssignments> list2)
        {
            if (list1 == null || list2 == null)
                return list1 == list2;
            if (list1.Count != list2.Count)
                return false;
            for (int i = 0; i < list1.Count; i++)
            {
                if (!list1[i].Equals(list2[i]))
                    return false;
            }
            return true;
        }
    }
}
