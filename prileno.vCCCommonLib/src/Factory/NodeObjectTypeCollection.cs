using System.Collections;
using System.Drawing;
using System.Windows.Forms;
using prileno.vCCAPI;
using prileno.vCCCommonLib.ModuleAccess;
using prileno.WinCommonLibC.Helper;

namespace prileno.vCCCommonLib.Factory
{
    /// <summary>
    /// The node object types of one topic with their 16 and 24 pixel images. Created for a topic,
    /// it asks ModuleAccessor to build the types, which registers the collection in its cache.
    /// </summary>
    public class NodeObjectTypeCollection
    {
        private ArrayList m_Items;
        private ArrayList m_ImageKeys = new ArrayList();

        public NodeObjectTypeCollection(TopicTypes topicType)
        {
            TopicType = topicType;
            Images = NewImageList(16);
            Images24 = NewImageList(24);
            m_Items = ModuleAccessor.GetNodeObjectTypes(topicType, this);
        }

        public TopicTypes TopicType { get; private set; }
        public ImageList Images { get; set; }
        public ImageList Images24 { get; set; }

        public ArrayList Items
        {
            get { return m_Items; }
        }

        private static ImageList NewImageList(int size)
        {
            ImageList list = new ImageList();
            list.ImageSize = new Size(size, size);
            list.ColorDepth = SystemColorHelper.GetColorDepth();
            return list;
        }

        /// <summary>
        /// Adds the image pair under the key and returns its index in both lists.
        /// </summary>
        public int AddImage(Image image16, Image image24, string key)
        {
            Images.Images.Add(image16);
            Images24.Images.Add(image24);
            m_ImageKeys.Add(key);
            return Images.Images.Count - 1;
        }

        public int IndexOfImage(string key)
        {
            return m_ImageKeys.IndexOf(key);
        }

        public NodeObjectType GetItem(ObjectTypes objectType)
        {
            foreach (NodeObjectType item in m_Items)
            {
                if (item.ObjectType == objectType)
                {
                    return item;
                }
            }
            return null;
        }

        /// <summary>
        /// The child type whose "new item" text is the given one, among the allowed children.
        /// </summary>
        public NodeObjectType GetItemByNewText(string textForNewItem, System.Collections.Generic.List<ChildNodeObjectType> allowedDataItems)
        {
            foreach (ChildNodeObjectType child in allowedDataItems)
            {
                NodeObjectType type = GetItem(child.ChildObjectType);
                if (type != null && type.TextForNewItem == textForNewItem)
                {
                    return type;
                }
            }
            return null;
        }

        /// <summary>
        /// The type marked RootItem: the invisible root whose categories form the first level.
        /// </summary>
        public NodeObjectType GetVirtualRootItem()
        {
            foreach (NodeObjectType item in m_Items)
            {
                if (item.RootItem)
                {
                    return item;
                }
            }
            return null;
        }
    }
}
