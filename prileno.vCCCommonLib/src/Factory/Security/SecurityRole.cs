/*
 * Models roles and the functions they can be granted. SecurityRole keeps its visible object types
 * and granted functions in untyped ArrayLists and searches them linearly; the tab-page restriction
 * is looked up through a TreeNodeItem's ObjectType cast to int. A function check matches the
 * role's own functions and their direct child functions only, and IsAdministrator skips the check
 * entirely. SecurityRolePredefined adds only the module and predefined role it came from.
 */
using System;
using System.Collections;
using prileno.vCCAPI.Modules;
using prileno.vCCAPI.TabPage;
using prileno.vCCCommonLib.Factory;

namespace prileno.vCCCommonLib.Factory.Security
{
    /// <summary>
    /// A role: the object types it may see (SecurityObjectType) and the functions it may use
    /// (SecurityFunction). An administrator role is allowed every function.
    /// </summary>
    [Serializable]
    public class SecurityRole
    {
        /// <summary>
        /// Leaves Name and Description as empty strings and all four lists empty, as the property
        /// initializers set them.
        /// </summary>
        public SecurityRole()
        {
        }

        /// <summary>
        /// The passed lists are stored as given, not copied, so later changes by the caller show in
        /// the role; a null argument replaces the empty default with null.
        /// </summary>
        public SecurityRole(string name, string description, ArrayList users, ArrayList groups, ArrayList objectTypes, ArrayList securityFunctions)
        {
            Name = name;
            Description = description;
            Users = users;
            Groups = groups;
            ObjectTypes = objectTypes;
            SecurityFunctions = securityFunctions;
        }

        public string Name { get; set; } = string.Empty;
        public string Description { get; set; } = string.Empty;
        public ArrayList Users { get; set; } = new ArrayList();
        public ArrayList Groups { get; set; } = new ArrayList();
        /// <summary>ArrayList of SecurityObjectType.</summary>
        public ArrayList ObjectTypes { get; set; } = new ArrayList();
        /// <summary>ArrayList of SecurityFunction.</summary>
        public ArrayList SecurityFunctions { get; set; } = new ArrayList();
        public bool IsAdministrator { get; set; }

        public bool ContainsObjectType(int typeId)
        {
            return GetObjectType(typeId) != null;
        }

        /// <summary>
        /// Returns the first entry with the id, so any later duplicate is ignored; returns null
        /// when there is none.
        /// </summary>
        private SecurityObjectType GetObjectType(int typeId)
        {
            foreach (SecurityObjectType type in ObjectTypes)
            {
                if (type.TypeId == typeId)
                {
                    return type;
                }
            }
            return null;
        }

        public TabPageSecurityTypes GetTabPageRestrictionForObjectType(TreeNodeItem item)
        {
            SecurityObjectType type = GetObjectType((int)item.ObjectType);
            // A type with no entry falls back to TabPageSecurityTypes.All.
            return type == null ? TabPageSecurityTypes.All : type.TabPageRestriction;
        }

        public void SetTabPageRestrictionForObjectType(TreeNodeItem item, TabPageSecurityTypes restriction)
        {
            SecurityObjectType type = GetObjectType((int)item.ObjectType);
            if (type == null)
            {
                // A missing type gets a new entry, while an existing one is updated in place, so
                // repeated calls keep one entry per type id.
                ObjectTypes.Add(new SecurityObjectType((int)item.ObjectType, restriction));
            }
            else
            {
                type.TabPageRestriction = restriction;
            }
        }

        public bool IsAllowedForFunction(string functionUniqueId)
        {
            // Administrators pass before the list is read, even when SecurityFunctions is empty.
            if (IsAdministrator)
            {
                return true;
            }
            foreach (SecurityFunction function in SecurityFunctions)
            {
                // If the role holds function A with child B, asking for B returns true. A child of
                // B is not reached, because ContainsChild looks one level down only.
                if (function.SecFunctionUniqueId == functionUniqueId || function.ContainsChild(functionUniqueId))
                {
                    return true;
                }
            }
            return false;
        }

        public override string ToString()
        {
            return Name;
        }
    }

    /// <summary>
    /// A role a module predefines in its structure XML (PredefinedSecurityRoles).
    /// </summary>
    [Serializable]
    public class SecurityRolePredefined : SecurityRole
    {
        public SecurityRolePredefined(ModuleTypes fromModule, PredefinedRoles role, string name, string description, ArrayList users, ArrayList groups, ArrayList objectTypes, ArrayList securityFunctions)
            : base(name, description, users, groups, objectTypes, securityFunctions)
        {
            FromModule = fromModule;
            Role = role;
        }

        public ModuleTypes FromModule { get; set; }
        public PredefinedRoles Role { get; set; }
    }

    /// <summary>
    /// A function that can be granted to a role (SecurityFunctions/SecurityFunction).
    /// </summary>
    [Serializable]
    public class SecurityFunction
    {
        public SecurityFunction(string secFunctionUniqueId, string displayText)
        {
            SecFunctionUniqueId = secFunctionUniqueId;
            DisplayText = displayText;
        }

        public string SecFunctionUniqueId { get; set; }
        public string DisplayText { get; set; }
        public string CategoryName { get; set; } = string.Empty;
        /// <summary>ArrayList of SecurityFunction.</summary>
        public ArrayList ChildFunctions { get; set; }

        public bool ContainsChild(string functionUniqueId)
        {
            // A null ChildFunctions list means no children, so the result is false.
            if (ChildFunctions != null)
            {
                foreach (SecurityFunction child in ChildFunctions)
                {
                    if (child.SecFunctionUniqueId == functionUniqueId)
                    {
                        return true;
                    }
                }
            }
            return false;
        }

        public override bool Equals(object obj)
        {
            SecurityFunction other = obj as SecurityFunction;
            // Only the id is compared, so two functions with the same id but different display
            // texts are equal.
            return other != null && other.SecFunctionUniqueId == SecFunctionUniqueId;
        }

        public override int GetHashCode()
        {
            // A null id hashes like an empty string instead of throwing, although Equals still
            // tells null and empty apart.
            return (SecFunctionUniqueId ?? string.Empty).GetHashCode();
        }

        public override string ToString()
        {
            return DisplayText;
        }
    }
}
