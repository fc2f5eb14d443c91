namespace prileno.vCCAPI.NewDialog
{
    /// <summary>
    /// This Class is to transfer the needed informations for the New Dialog
    /// </summary>
    public class ExtendedTabPageParameter
    {
        /// <summary>
        /// Creates a new instance of the ExtendedTabPagesParameter class.
        /// </summary>
        public ExtendedTabPageParameter()
        {
        }

        /// <summary>
        /// Creates a new instance of the ExtendedTabPagesParameter class.
        /// </summary>
        /// <param name="tabpageType">Defines the type of the tab page</param>
        public ExtendedTabPageParameter(TabPage.TabPageTypes tabpageType)
        {
            this.m_TabPageType = tabpageType;
        }

        /// <summary>
        /// Creates a new instance of the ExtendedTabPagesParameter class.
        /// </summary>
        /// <param name="tabpageType">Defines the type of the tab page</param>
        public ExtendedTabPageParameter(TabPage.TabPageTypes tabpageType, int templateId, int versionId, int roleId)
        {
            this.m_TabPageType = tabpageType;
            this.m_TemplateId = templateId;
            this.m_VersionId = versionId;
            this.m_RoleId = roleId;
        }

        private prileno.vCCAPI.TabPage.TabPageTypes m_TabPageType;
        /// <summary>
        /// Gets or sets the tab page type the of the extended tab page.
        /// </summary>
        public prileno.vCCAPI.TabPage.TabPageTypes TabPageType
        {
            get
            {
                return m_TabPageType;
            }
            set
            {
                m_TabPageType = value;
            }
        }

        private int m_TemplateId;
        /// <summary>
        /// Parameter TemplateId defines the TemplateId to be set
        /// </summary>
        public int TemplateId
        {
            get
            {
                return m_TemplateId;
            }
            set
            {
                m_TemplateId = value;
            }
        }

        private int m_VersionId;
        /// <summary>
        /// Parameter VersionId defines the VersionId to be set
        /// </summary>
        public int VersionId
        {
            get
            {
                return m_VersionId;
            }
            set
            {
                m_VersionId = value;
            }
        }

        private int m_RoleId;
        /// <summary>
        /// Parameter RoleId defines the RoleId to be set
        /// </summary>
        public int RoleId
        {
            get
            {
                return m_RoleId;
            }
            set
            {
                m_RoleId = value;
            }
        }
    }
}
