namespace prileno.vCCCommonLib.Factory.Security
{
    /// <summary>
    /// All predefined roles
    /// </summary>
	public enum PredefinedRoles
	{
		/// <summary>Main Superuser Role</summary>
		SuperUser,
		/// <summary>Managmentkonsole (vBM) Administrator Role</summary>
		vAPAdmin,
		/// <summary>Managmentkonsole (vBM) ReadOnly Role</summary>
		vAPReadOnly,
		/// <summary>vIM Administrator</summary>
		vIMAdmin,
		/// <summary>Titel not used</summary>
		vIMReadOnly,
        /// <summary>vIR Administrator</summary>
		vIRAdmin,
		/// <summary>Titel not used</summary>
		vIRReadOnly,
		/// <summary>Titel not used</summary>
		vAPOperator,
		/// <summary>Titel not used</summary>
		vTAAdmin,
		/// <summary>Titel not used</summary>
		vTAReadOnly,
		/// <summary>Titel not used</summary>
		vWAAdmin,
		/// <summary>Titel not used</summary>
		vWAReadOnly,
		/// <summary>Titel not used</summary>
		vPDAdmin,
		/// <summary>Titel not used</summary>
		vPDReadOnly
	}
}
