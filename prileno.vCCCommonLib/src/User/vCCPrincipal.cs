using System;
using System.Collections.Generic;
using System.Security.Principal;
using prileno.vCCCommonLib.Configuration;
using prileno.vCCCommonLib.Factory.Security;
using prileno.vCCCommonLib.Security;

namespace prileno.vCCCommonLib.User
{
    /// <summary>
    /// The logged-on user with his security groups and the role they give him.
    /// </summary>
    public class vCCPrincipal : IPrincipal
    {
        private IIdentity m_Identity;
        private IdentityReferenceCollection m_GroupSids;

        /// <summary>
        /// Takes the Windows account's SID and groups now, while a domain logon is impersonated.
        /// </summary>
        public vCCPrincipal(IIdentity identity)
        {
            m_Identity = identity;
            UserSid = string.Empty;
            vCCIdentity ident = identity as vCCIdentity;
            if (ident == null || ident.vCCAuthType != vCCAuthType.StandaloneUsernamePassword)
            {
                try
                {
                    WindowsIdentity windowsIdentity = WindowsIdentity.GetCurrent();
                    UserSid = windowsIdentity.User.Value;
                    m_GroupSids = windowsIdentity.Groups;
                }
                catch (NotImplementedException)
                {
                    // no Windows accounts on this platform
                }
                catch (PlatformNotSupportedException)
                {
                    // no Windows accounts on this platform
                }
            }
            CurrentRole = new SecurityRole();
        }

        public string UserSid { get; private set; }

        /// <summary>
        /// The role given by the user's groups (set by InitSecurityRoles).
        /// </summary>
        public SecurityRole CurrentRole { get; private set; }

        public IIdentity Identity
        {
            get { return m_Identity; }
        }

        public bool IsInRole(string role)
        {
            return CurrentRole.IsAllowedForFunction(role);
        }

        /// <summary>
        /// Reads the groups the user belongs to (by SIDs, or by name for an internal user) and
        /// builds his role from the global idents of those groups.
        /// </summary>
        public void InitSecurityRoles()
        {
            List<int> groups = new List<int>();
            if (GetXmlConfiguration.FileMode)
            {
                groups.Add(-1);
            }
            else
            {
                vCCIdentity ident = m_Identity as vCCIdentity;
                if (ident != null && ident.vCCAuthType == vCCAuthType.StandaloneUsernamePassword)
                {
                    groups = SecurityDb.GetAllAssignedGroupsForUsername(ident.FullName);
                }
                else if (!string.IsNullOrEmpty(UserSid))
                {
                    // only a Windows account has SIDs (and the collection holding them)
                    IdentityReferenceCollection sids = new IdentityReferenceCollection();
                    sids.Add(new SecurityIdentifier(UserSid));
                    if (m_GroupSids != null)
                    {
                        foreach (IdentityReference sid in m_GroupSids)
                        {
                            sids.Add(sid);
                        }
                    }
                    groups = SecurityDb.GetAllAssignedGroupsForSids(sids) ?? groups;
                }
            }
            SecurityAccessor.AssignedGroups = groups;

            SecurityRole role = new SecurityRole();
            role.Name = m_Identity.Name;
            role.IsAdministrator = SecurityAccessor.IsAdministrator;
            if (!role.IsAdministrator)
            {
                foreach (SecurityGroupAssignments assignment in SecurityAccessor.GetSecurityGroupAssignmentsForItem(-1, 0))
                {
                    if (groups.Contains(assignment.GroupId) && assignment.SecurityIdents != null)
                    {
                        foreach (string ident in assignment.SecurityIdents)
                        {
                            role.SecurityFunctions.Add(new SecurityFunction(ident, ident));
                        }
                    }
                }
            }
            CurrentRole = role;
        }
    }
}
