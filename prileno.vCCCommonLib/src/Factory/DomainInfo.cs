/*
 * Holds a domain, user name and password, with Domain and Username starting as empty strings and
 * Password as null. Instances order by Domain alone and clone as shallow copies.
 */
using System;

namespace prileno.vCCCommonLib.Factory
{
	[Serializable]
	public class DomainInfo : IComparable, ICloneable
	{
		private string m_Domain = string.Empty;
		public string Domain
		{
			get { return m_Domain; }
			set { m_Domain = value; }
		}

		private string m_Username = string.Empty;
		public string Username
		{
			get { return m_Username; }
			set { m_Username = value; }
		}

		private string m_Password;
		public string Password
		{
			get { return m_Password; }
			set { m_Password = value; }
		}

		#region IComparable Members

		public int CompareTo(object obj)
		{
			// Any object that is not a DomainInfo, including null, makes this instance sort first.
			if (!(obj is DomainInfo))
				return -1;

			DomainInfo di = obj as DomainInfo;

			return Domain.CompareTo(di.Domain);
		}
		#endregion // IComparable Members

		#region ICloneable Members

		/// <summary>
		/// MemberwiseClone copies the three string references into a new DomainInfo.
		/// </summary>
		public object Clone()
		{
			return this.MemberwiseClone();
		}
		#endregion // ICloneable Members
	}
}
