using System;
using prileno.vCCAPI;

namespace prileno.vCCCommonLib.Factory
{
    /// <summary>
    /// Saved state of one tree node (expanded or selected), keyed by data item and object type.
    /// </summary>
    [Serializable]
    public class TreeStateItem
    {
        public TreeStateItem()
        {
        }

        public TreeStateItem(ITreeNodeItem item)
        {
            DataItemId = item.Id;
            ObjectType = item.ObjectType;
        }

        public int DataItemId { get; set; }
        public ObjectTypes ObjectType { get; set; }
        public bool Selected { get; set; }
    }
}
