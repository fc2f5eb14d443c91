using System.Collections.Generic;
using DevComponents.DotNetBar.Controls;
using DevComponents.Editors;
using prileno.vCCAPI;
using prileno.vCCCommonLib.Factory;

namespace prileno.vRDCommonLib.Helper
{
    public static class ImagesForTypeHelper
    {
        /// <summary>
        /// Fills the combo box with the pictures of an object type: first its own picture (Tag
        /// "0"), then its extended pictures, each tagged with its image id.
        /// </summary>
        public static void GetImageListForType(ComboBoxEx comboBox, NodeObjectTypeCollection nodeObjectTypes, ObjectTypes objectType)
        {
            NodeObjectType nodeType = nodeObjectTypes.GetItem(objectType);
            comboBox.Items.Add(new ComboItem(string.Empty, nodeObjectTypes.Images.Images[nodeType.ImageIndex]) { Tag = "0" });
            if (nodeType.ExtendedImageIndex == null)
                return;
            foreach (KeyValuePair<string, int> image in nodeType.ExtendedImageIndex)
                comboBox.Items.Add(new ComboItem(string.Empty, nodeObjectTypes.Images.Images[image.Value]) { Tag = image.Key });
        }
    }
}
