/*
 * Describes one topic of the navigation pane and gathers the topic images into one ImageList.
 * Topics are equal, and hash alike, by TopicType alone, whatever their name or module, and they
 * sort by OrderNum. AddImage returns the index its image took, which a topic can keep as its
 * ImageIndex.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using prileno.vCCAPI;
using prileno.vCCAPI.Modules;
using prileno.WinCommonLibC.Helper;

namespace prileno.vCCCommonLib.Factory
{
    /// <summary>
    /// A topic of the navigation pane (Topics/Topic of a module's structure XML).
    /// </summary>
    public class Topic : IComparable
    {
        public ModuleTypes FromModule { get; set; }
        public TopicTypes TopicType { get; set; }
        public string ImagePath { get; set; } = string.Empty;
        public int OrderNum { get; set; }
        public string Name { get; set; } = string.Empty;
        public int ImageIndex { get; set; }

        public override bool Equals(object obj)
        {
            Topic other = obj as Topic;
            return other != null && other.TopicType == TopicType;
        }

        public override int GetHashCode()
        {
            return (int)TopicType;
        }

        public int CompareTo(object obj)
        {
            return OrderNum.CompareTo(((Topic)obj).OrderNum);
        }

        public override string ToString()
        {
            return Name;
        }
    }

    /// <summary>
    /// Images of the topics, in the order GetTopics adds them.
    /// </summary>
    public class TopicCollection
    {
        public TopicCollection()
        {
            // Every image added is shown at 24 by 24 pixels, in the colour depth that
            // SystemColorHelper returns.
            Images = new ImageList();
            Images.ImageSize = new Size(24, 24);
            Images.ColorDepth = SystemColorHelper.GetColorDepth();
        }

        public ImageList Images { get; set; }

        public int AddImage(Image image)
        {
            // Images are appended, so the new index is the count less one. The first image gets 0
            // and the third gets 2.
            Images.Images.Add(image);
            return Images.Images.Count - 1;
        }
    }
}
