/*
 * Plain data holder for one found item: each property just reads or writes its own backing field
 * with no checks, so any value, including null, is stored as given.
 */
using System.Drawing;
using prileno.vCCAPI;

namespace prileno.vRDControls.DockControls
{
	#region classes

	public class FindItem
	{
		#region properties
		/// <summary>
		/// Id stays zero until set, and nothing here makes it unique.
		/// </summary>
		int m_Id;
		public int Id
		{
			get { return m_Id; }
			set { m_Id = value; }
		}

		Image m_TypeImage;
		public Image TypeImage
		{
			get { return m_TypeImage; }
			set { m_TypeImage = value; }
		}

		string m_TypeText;
		public string TypeText
		{
			get { return m_TypeText; }
			set { m_TypeText = value; }
		}

		/// <summary>
		/// Kept apart from TypeText and TypeImage, and nothing here keeps the three consistent.
		/// </summary>
		ObjectTypes m_ObjectType;
		public ObjectTypes ObjectType
		{
			get { return m_ObjectType; }
			set { m_ObjectType = value; }
		}

		string m_DisplayName;
		public string DisplayName
		{
			get { return m_DisplayName; }
			set { m_DisplayName = value; }
		}

		string m_DisplayPath;
		public string DisplayPath
		{
			get { return m_DisplayPath; }
			set { m_DisplayPath = value; }
		}

		string m_Description;
		public string Description
		{
			get { return m_Description; }
			set { m_Description = value; }
		}

		/// <summary>
		/// Only a stored reference; this class neither creates the tree node item nor checks it.
		/// </summary>
		ITreeNodeItem m_TreeNodeItem;
		public ITreeNodeItem TreeNodeItem
		{
			get { return m_TreeNodeItem; }
			set { m_TreeNodeItem = value; }
		}

		#endregion
	}

	#endregion
}
