/*
 * Builds and reads back a three-state checkbox tree of local drives: a single root node holds one
 * child per available drive plus a node for drives connected later. InitNodes must run after
 * construction; it sets the later-drives node, adds the drive children through AddDrives, turns on
 * event handling and then derives the root's state. User check changes go through
 * tvResources_AfterCheck, which pushes a root's state down to its children or recomputes the root
 * from a child. The m_initDone flag is shared by these methods and is cleared while code itself
 * sets check states, so AfterCheck ignores those changes.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using DevComponents.AdvTree;
using PlugInRDP.DataObjects;
using PlugInRDP.RDPControl;
using PlugInRDP.Properties;


#pragma warning disable 1591


namespace PlugInRDP.Controls {
    public partial class LocalResourcesControl : UserControl {

        /// <summary>
        /// Appended as the last child of the root by AddDrives; its Tag stays null, so
        /// GetDrivesFromTree skips it, while its check still counts toward the root's state.
        /// </summary>
        private Node m_dynamicDrivesNode;
        private Node treeNode3 = new Node();
        /// <summary>
        /// False until InitNodes finishes, so checks set while building the tree are not handled by
        /// AfterCheck.
        /// </summary>
        private bool m_initDone = false;

        public LocalResourcesControl() {
            this.InitializeComponent();
            this.treeNode3.Name = "tnRootDrives";
            this.treeNode3.Text = Resources.Properties_LocalResources_LocalDrives2;
            this.treeNode3.CheckBoxVisible = true;
            this.treeNode3.CheckBoxThreeState = true;
            this.treeNode3.Expand();
            this.tvResources.Nodes.Add(this.treeNode3);
            this.m_dynamicDrivesNode = new Node { Text = Resources.Properties_LocalResources_LocalDrivesLater, CheckBoxVisible = true };
            this.tvResources.AfterCheck += this.tvResources_AfterCheck;
        }


        /// <summary>
        /// Calling this a second time would add the drive nodes under the root again.
        /// </summary>
        public void InitNodes(RDPLocalResourcesProperties props, RdpControl control) {
            this.m_dynamicDrivesNode.Checked = props.DynamicLocalDrives;

            this.AddDrives(props, control.RdpDrives);
            this.m_initDone = true;
            this.FixRootNodesCheckedState(null);
        }


        /// <summary>
        /// Null only recomputes the root; a node first copies its own check to its children, with
        /// the flag cleared so those changes are not handled.
        /// </summary>
        private void FixRootNodesCheckedState(Node node) {
            if (node != null) {
                this.m_initDone = false;
                foreach(Node childNode in node.Nodes) {
                    childNode.Checked = node.Checked;
                }
                this.m_initDone = true;
            }
            this.ChangeRootNodeCheckedState(this.tvResources.Nodes[0]);
        }


        /// <summary>
        /// Example: C checked, D unchecked and later-drives unchecked is neither all checked nor
        /// all unchecked, so the root becomes Indeterminate. A root with no children counts as all
        /// checked.
        /// </summary>
        private void ChangeRootNodeCheckedState(Node root) {
            bool all_unchecked = true;
            bool all_checked = true;

            this.m_initDone = false;

            foreach(Node childNode in root.Nodes) {
                if(!childNode.Checked) {
                    all_checked = false;
                }
                else {
                    all_unchecked = false;
                }
            }
            if(all_checked) {
                root.CheckState = CheckState.Checked;
            }
            else if(all_unchecked) {
                root.CheckState = CheckState.Unchecked;
            }
            else {
                root.CheckState = CheckState.Indeterminate;
            }

            this.m_initDone = true;
        }

        public void AddDrives(RDPLocalResourcesProperties props, List<RdpDrive> available) {
            Node rootNode = this.tvResources.Nodes[0];
            if(available != null) {
                foreach(RdpDrive curDrive in available) {
                    // Null characters are stripped in place before the names are compared with the
                    // saved entries below.
                    curDrive.Name = curDrive.Name.Replace("\0", string.Empty);
                }
            }

            if(available != null && available.Count > 0) {
                foreach(RdpDrive drive in available) {
                    var node = new Node();
                    node.Name = drive.Name.Replace("\0", string.Empty);
                    node.Text = drive.Name.Replace("\0", string.Empty);
                    node.CheckBoxVisible = true;
                    // LocalDrives checks every drive only when the saved list exists but is empty;
                    // saved entries set the check by exact name, and the last matching entry wins.
                    if (props.LocalDrives) {
                        if (props.RdpDrives != null && props.RdpDrives.Count == 0) node.Checked = true;
                    }
                    if (props.RdpDrives != null && props.RdpDrives.Count > 0) {
                        foreach (RdpDrive propsRdpDrive in props.RdpDrives) {
                            if (propsRdpDrive.Name == drive.Name)
                            {
                                node.Checked = propsRdpDrive.Redirect;
                            }
                        }
                    }
                    node.Tag = drive;
                    rootNode.Nodes.Add(node);
                }
            }

            // Added even when no drives are available, so the root always gets at least this
            // child.
            rootNode.Nodes.Add(this.m_dynamicDrivesNode);
        }


        public CheckState GetDriveMapping() {
            return this.treeNode3.CheckState;
        }

        public List<RdpDrive> GetDrivesFromTree() {
            var retval = new List<RdpDrive>();

            Node rootNode = this.tvResources.Nodes[0];
            foreach(Node childNode in rootNode.Nodes) {
                // Only drive nodes carry an RdpDrive Tag; the same instances given to AddDrives
                // are updated with the current check and returned.
                if(childNode.Tag != null && childNode.Tag.GetType() == typeof(RdpDrive)) {
                    var drive = (RdpDrive)childNode.Tag;
                    drive.Redirect = childNode.Checked;
                    drive.Name = drive.Name.Replace("\0", string.Empty);
                    retval.Add(drive);
                }
            }
            return retval;
        }

        public bool GetDynamicDrives() {
            return this.m_dynamicDrivesNode.Checked;
        }

        private void tvResources_AfterCheck(object sender, AdvTreeCellEventArgs e) {
            if(!this.m_initDone) {
                return;
            }

            if(e.Cell.Parent == null) {
                return;
            }

            Node node = e.Cell.Parent;
            // A node without a parent is the root; clicking it out of Indeterminate makes it
            // Unchecked and returns without touching the children.
            if(node.Parent == null) {
                if(node.CheckState == CheckState.Indeterminate) {
                    node.CheckState = CheckState.Unchecked;
                    return;
                }
                this.m_initDone = false;
                foreach(Node childNode in node.Nodes) {
                    childNode.CheckState = node.CheckState;
                }
                this.m_initDone = true;
                return;
            }
          
            // A child changed, so the root's three-state value is recomputed.
            this.FixRootNodesCheckedState(node);          
        }
    }
}
