/*
 * Identifies a secured object by numeric Id, ObjectType and ExternalId. It orders first by Id,
 * then by object type, then by external id. Two items are equal only when all three match. The
 * hash uses Id alone.
 */
using System;

namespace prileno.vCCCommonLib.Security
{
	public class SecurityDataItem : IComparable
	{
		public int Id;
		public vCCAPI.ObjectTypes ObjectType;
		public string ExternalId = string.Empty;

		public SecurityDataItem()
		{ }
		public SecurityDataItem(int id, vCCAPI.ObjectTypes objectType) 
		{
			Id = id;
			ObjectType = objectType;
			ExternalId = string.Empty;
		}
		/// <summary>
		/// ObjectType is left at the enum's default zero value here.
		/// </summary>
		public SecurityDataItem(int id, string externalId)
		{
			Id = id;
			ExternalId = externalId;
		}
		public SecurityDataItem(int id, vCCAPI.ObjectTypes objectType, string externalId)
		{
			Id = id;
			ObjectType = objectType;
			ExternalId = externalId;
		}
		/// <summary>
		/// Example: (5, type 2) sorts before (5, type 3), and (5, type 2, "a") sorts before (5,
		/// type 2, "b").
		/// </summary>
		public int CompareTo(object obj)
		{
			SecurityDataItem objSecurityDataItem = obj as SecurityDataItem;
			if (this.Id != objSecurityDataItem.Id)
				return this.Id.CompareTo(objSecurityDataItem.Id);
			if (this.ObjectType != objSecurityDataItem.ObjectType)
				return this.ObjectType.CompareTo(objSecurityDataItem.ObjectType);
			if (this.ExternalId != objSecurityDataItem.ExternalId)
				return this.ExternalId.CompareTo(objSecurityDataItem.ExternalId);
			// Every field matched, so this yields 0.
			return 1.CompareTo(1);
		}
		public override bool Equals(object obj)
		{
			if (!(obj is SecurityDataItem))
				return false;
			SecurityDataItem item = (SecurityDataItem)obj;
			if (item.Id == this.Id && item.ObjectType == this.ObjectType && item.ExternalId == this.ExternalId)
				return true;
			return false;
		}
		/// <summary>
		/// Using Id alone stays consistent with Equals, because equal items always share their Id.
		/// </summary>
		public override int GetHashCode()
		{
			return Id;
		}

	}
}
