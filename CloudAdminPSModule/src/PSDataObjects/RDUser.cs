using System;
using System.Management.Automation;
using CloudAdminAPI;
using CloudAdminAPI.DataObjects;
using CloudAdminAPI.Interfaces;
using CommonHelper.Helper;
using CloudAdminCommon;
using CloudAdminCommon.Access;

namespace CloudAdminPSModule.PSDataObjects
{
    /// <summary>
    /// Returns a user as PSObject
    /// </summary>
    public class RDUser
    {
        /// <summary>
        /// Every field starts as Guid.Empty or an empty string, so a new record never returns null
        /// until a caller assigns null.
        /// </summary>
        private Guid m_Id = Guid.Empty;
        /// <summary>
        /// Returns id of the user
        /// </summary>
        public Guid Id
        {
            get
            {
                return m_Id;
            }
            set
            {
                m_Id = value;
            }
        }

        private string m_Username = string.Empty;
        /// <summary>
        /// Returns name of the user
        /// </summary>
        public string Username
        {
            get
            {
                return m_Username;
            }
            set
            {
                m_Username = value;
            }
        }

        private string m_Domain = string.Empty;
        /// <summary>
        /// returns domain of the user
        /// </summary>
        public string Domain
        {
            get
            {
                return m_Domain;
            }
            set
            {
                m_Domain = value;
            }
        }
        /// <summary>
        /// Sid is kept as a plain string; no format check is made on assignment.
        /// </summary>
        private string m_Sid = string.Empty;
        /// <summary>
        /// returns security identifier of the user
        /// </summary>
        public string Sid
        {
            get
            {
                return m_Sid;
            }
            set
            {
                m_Sid = value;
            }
        }


        /// <summary>
        /// default constructor
        /// </summary>
        public RDUser()
        {
            
        }
    }
}
