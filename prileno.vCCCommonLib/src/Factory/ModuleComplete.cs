/*
 * Describes a module through its name, description, resource managers, XML structure names and a
 * ModuleData. ModuleUniqueName is the string form of ModuleData.ModuleEnum. Equality, hashing and
 * ordering all go through that name, so two instances with the same ModuleEnum are treated as the
 * same module whatever their other fields hold.
 */
using System;


namespace prileno.vCCCommonLib.Factory
{
	public class ModuleComplete : IModuleComplete, vCCAPI.Modules.IModule, IComparable
	{
		/// <summary>
		/// A ModuleData is created here so ModuleUniqueName can be read on a new instance; setting
		/// ModuleData to null makes that property throw.
		/// </summary>
		public ModuleComplete()
		{
			m_ModuleData =  new ModuleData();
		}

		#region IModuleComplete Members

		/// <summary>
		/// Always returns null and ignores the ResourceManager property, which has its own backing
		/// field.
		/// </summary>
		public System.Resources.ResourceManager GetResourceManager()
		{
			return null;
		}

		private System.Resources.ResourceManager m_RessourceManager;
		private System.Resources.ResourceManager m_ChangeLogResources;
		private string[] m_ModuleStructXmlName;

		public string[] ModuleStructXmlName
		{
			get { return m_ModuleStructXmlName; }
			set { m_ModuleStructXmlName = value; }
		}

		public System.Resources.ResourceManager ResourceManager
		{
			get { return m_RessourceManager; }
			set { m_RessourceManager = value; }
		}

		public System.Resources.ResourceManager ChangeLogResources
		{
			get { return m_ChangeLogResources; }
			set { m_ChangeLogResources = value; }
		}

		private string m_ModuleName;
		public string ModuleName
		{
			get { return m_ModuleName; }
			set { m_ModuleName = value; }
		}

		private string m_ModuleDescription;
		public string ModuleDescription
		{
			get { return m_ModuleDescription; }
			set { m_ModuleDescription = value; }
		}

		private ModuleData m_ModuleData;
		public ModuleData ModuleData
		{
			get { return m_ModuleData; }
			set { m_ModuleData = value; }
		}
		#endregion

		public string ModuleUniqueName
		{
			get { return m_ModuleData.ModuleEnum.ToString(); }
		}

		/// <summary>
		/// Only the unique name is compared, so names, descriptions and resources may differ
		/// between equal modules.
		/// </summary>
		public override bool Equals(object obj)
		{
			if (!typeof(ModuleComplete).IsInstanceOfType(obj))
				return false;
			return this.ModuleUniqueName == ((ModuleComplete)obj).ModuleUniqueName;
		}

		/// <summary>
		/// The hash is taken from ModuleUniqueName, so equal modules hash alike and
		/// hash-based collections match them by name.
		/// </summary>
		public override int GetHashCode()
		{
			return this.ModuleUniqueName.GetHashCode();
		}

		#region IComparable Members

		/// <summary>
		/// Sorts modules by unique name using the string's culture-sensitive CompareTo.
		/// </summary>
		public int CompareTo(object obj)
		{
			ModuleComplete mc = obj as ModuleComplete;
			return this.ModuleUniqueName.CompareTo(mc.ModuleUniqueName);
		}

		#endregion // IComparable Members
	}
}
