/*
 * Lets a user choose which user groups hold which permission idents on one item: a grid lists the
 * group assignments, and a two-level checkbox tree shows the permissions of the selected row.
 * Callers first run an InitItem overload, which stores the item and parent ids and builds the
 * tree, and then assign GroupAssignments. That setter clones the list, sets the inherit checkbox,
 * makes sure an admin row exists and fills the grid. Selecting a row copies that group's idents
 * into the tree, and leaving the row, a mouse or keyboard tick, or reading GroupAssignments copies
 * the ticked leaves back. Boolean flags tell the event handlers whether a change comes from code,
 * so that cascades and guards don't undo each other.
 */
#region

using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using DevComponents.AdvTree;
using DevComponents.DotNetBar;
using DevComponents.DotNetBar.Controls;
using prileno.CommonLib.Helper;
using prileno.vCCAPI;
using prileno.vCCAPI.Resources;
using prileno.vCCCommonLib.Configuration;
using prileno.vCCCommonLib.Factory;
using prileno.vCCCommonLib.ModuleAccess;
using Modules = prileno.vCCAPI.Modules;

#endregion

// ReSharper disable once CheckNamespace
namespace prileno.vCCCommonLib.Security
{
    /// <summary>
    /// Rows with GroupId -1 stand for the admin group: their tree shows every ident ticked and
    /// locked, Remove stays disabled while one is selected, and AddAdminGroupToAssignments keeps
    /// such a row in the list.
    /// </summary>
    public class ItemSecurity : UserControl
    {
        #region designer members

        private IContainer components;
        /// <summary>
        /// Rows cannot be added or deleted by the user, selection is single and full-row, and the
        /// grid is read-only, so SelectedRows holds at most one entry, which the selection handler
        /// reads at index 0.
        /// </summary>
        private DataGridViewX dataGridViewX1;
        private LabelX labelXUsersAndGroups;
        private Panel panel1;
        private ButtonX buttonXAdd;
        private ButtonX buttonXRemove;
        private LabelX labelXPermissions;
        private ImageList imageListUsersAndGroups;
        /// <summary>
        /// Two levels only: category nodes with three-state boxes, each holding permission leaves
        /// whose Tag is an ItemSecurityType; every walk over the tree assumes exactly this depth.
        /// </summary>
        private AdvTree advTree1;
        private NodeConnector nodeConnector1;
        private ElementStyle elementStyle1;
        /// <summary>
        /// When ticked, the item takes its parent's assignments: the grid shows those, Add and
        /// Remove are disabled and the tree refuses ticks that don't come from code.
        /// </summary>
        private CheckBoxX checkBoxXInheritPermissions;
        private Command commandCheckBox;
        private DataGridViewTextBoxColumn ColumnGroupId;
        private DataGridViewTextBoxColumn ObjectType;
        private DataGridViewTextBoxColumn ExternalId;
        private DataGridViewTextBoxColumn DataId;
        private DataGridViewTextBoxColumn ColumnInherit;
        private DataGridViewTextBoxColumn ColumnName;
        private DataGridViewTextBoxColumn ColumnDescription;
        private CheckBoxX checkBoxXMultiEdit;
        private Panel panel2;

        #endregion

        #region private members

        // control
// ReSharper disable InconsistentNaming
        private string m_ExternalId = string.Empty;
// ReSharper restore InconsistentNaming


        // control
// ReSharper disable InconsistentNaming
        private string m_ParentExternalId = string.Empty;
// ReSharper restore InconsistentNaming

        // security
        private ObjectTypes m_ObjectType = 0;
        /// <summary>
        /// Parent item id, object type and external id are read only when the inherit box is ticked
        /// while m_ItemId is -1; overloads without parent arguments leave them at their earlier
        /// values, initially 0, 0 and empty.
        /// </summary>
        private int m_ParentItemId;
        private ObjectTypes m_ParentObjectType = 0;
        /// <summary>
        /// Set when the user lacks the SecurityItemAdmin ident or when ReadOnly receives true; once
        /// set, the setter keeps forcing true, and the selection handler reads it again to keep
        /// buttons and nodes disabled.
        /// </summary>
        private bool m_ReadOnly;


        #endregion

        #region structors

        public ItemSecurity()
        {
            InitializeComponent();

            LoadResources();
            // m_ReadOnly is filled before the ReadOnly setter runs, because the setter reads it to
            // decide whether to force read-only.
            if (!SecurityAccessor.IsAllowedForSecurityIdent("SecurityItemAdmin"))
                m_ReadOnly = true;

            // At this point the tree is still empty, so only the buttons and checkbox are
            // disabled; nodes that LoadSecurityItems builds later are disabled by the selection
            // handler.
            if (GetXmlConfiguration.OfflineMode || m_ReadOnly)
                ReadOnly = true;

            // The handlers are attached after the controls are built and captioned, so the setup
            // steps above raise none of them.
            dataGridViewX1.SelectionChanged += dataGridViewX1_SelectionChanged;
            advTree1.AfterCheck += advTree1_AfterCheck;
            advTree1.BeforeCheck += advTree1_BeforeCheck;
            checkBoxXInheritPermissions.CheckedChanged += checkBoxXInheritPermissions_CheckedChanged;
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #endregion

        #region designer

        /// <summary>
        /// Layout: panel2 (title and multi-edit box), the grid and panel1 (inherit box, Add,
        /// Remove) dock to the top above the permissions label, and the tree fills the rest. Of the
        /// grid's bound columns only the group name is shown; GroupId, ObjectType, ExternalId,
        /// DataId, Inherit and Description stay hidden.
        /// </summary>
        private void InitializeComponent()
        {
            var columnHeadersStyle = new DataGridViewCellStyle();
            var defaultCellStyle = new DataGridViewCellStyle();
            var rowHeadersStyle = new DataGridViewCellStyle();
            labelXUsersAndGroups = new LabelX();
            imageListUsersAndGroups = new ImageList();
            panel1 = new Panel();
            checkBoxXInheritPermissions = new CheckBoxX();
            buttonXAdd = new ButtonX();
            buttonXRemove = new ButtonX();
            labelXPermissions = new LabelX();
            dataGridViewX1 = new DataGridViewX();
            ColumnGroupId = new DataGridViewTextBoxColumn();
            ObjectType = new DataGridViewTextBoxColumn();
            ExternalId = new DataGridViewTextBoxColumn();
            DataId = new DataGridViewTextBoxColumn();
            ColumnInherit = new DataGridViewTextBoxColumn();
            ColumnName = new DataGridViewTextBoxColumn();
            ColumnDescription = new DataGridViewTextBoxColumn();
            advTree1 = new AdvTree();
            nodeConnector1 = new NodeConnector();
            elementStyle1 = new ElementStyle();
            panel2 = new Panel();
            checkBoxXMultiEdit = new CheckBoxX();
            commandCheckBox = new Command();
            panel1.SuspendLayout();
            ((ISupportInitialize)dataGridViewX1).BeginInit();
            ((ISupportInitialize)advTree1).BeginInit();
            panel2.SuspendLayout();
            SuspendLayout();
            // 
            // labelXUsersAndGroups
            // 
            labelXUsersAndGroups.BackgroundStyle.Class = "";
            labelXUsersAndGroups.BackgroundStyle.CornerType = eCornerType.Square;
            labelXUsersAndGroups.Dock = DockStyle.Fill;
            labelXUsersAndGroups.Location = new Point(20, 0);
            labelXUsersAndGroups.Name = "labelXUsersAndGroups";
            labelXUsersAndGroups.PaddingBottom = 3;
            labelXUsersAndGroups.PaddingLeft = 3;
            labelXUsersAndGroups.Size = new Size(437, 21);
            labelXUsersAndGroups.TabIndex = 0;
            labelXUsersAndGroups.Text = "Users and Groups";
            // 
            // imageListUsersAndGroups
            // 
            imageListUsersAndGroups.ColorDepth = ColorDepth.Depth32Bit;
            imageListUsersAndGroups.ImageSize = new Size(16, 16);
            imageListUsersAndGroups.TransparentColor = Color.Transparent;
            // 
            // panel1
            // 
            panel1.Controls.Add(checkBoxXInheritPermissions);
            panel1.Controls.Add(buttonXAdd);
            panel1.Controls.Add(buttonXRemove);
            panel1.Dock = DockStyle.Top;
            panel1.Location = new Point(0, 140);
            panel1.Name = "panel1";
            panel1.Size = new Size(457, 35);
            panel1.TabIndex = 2;
            // 
            // checkBoxXInheritPermissions
            // 
            checkBoxXInheritPermissions.AutoSize = true;
            checkBoxXInheritPermissions.BackgroundStyle.Class = "";
            checkBoxXInheritPermissions.BackgroundStyle.CornerType = eCornerType.Square;
            checkBoxXInheritPermissions.Location = new Point(3, 10);
            checkBoxXInheritPermissions.Name = "checkBoxXInheritPermissions";
            checkBoxXInheritPermissions.Size = new Size(115, 15);
            checkBoxXInheritPermissions.Style = eDotNetBarStyle.StyleManagerControlled;
            checkBoxXInheritPermissions.TabIndex = 6;
            checkBoxXInheritPermissions.Text = "Inherit permissions";
            // 
            // buttonXAdd
            // 
            buttonXAdd.AccessibleRole = AccessibleRole.PushButton;
            buttonXAdd.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            buttonXAdd.ColorTable = eButtonColor.OrangeWithBackground;
            buttonXAdd.Location = new Point(300, 6);
            buttonXAdd.Name = "buttonXAdd";
            buttonXAdd.Size = new Size(75, 23);
            buttonXAdd.Style = eDotNetBarStyle.StyleManagerControlled;
            buttonXAdd.TabIndex = 0;
            buttonXAdd.Text = "Add";
            buttonXAdd.Click += buttonXAdd_Click;
            // 
            // buttonXRemove
            // 
            buttonXRemove.AccessibleRole = AccessibleRole.PushButton;
            buttonXRemove.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            buttonXRemove.ColorTable = eButtonColor.OrangeWithBackground;
            buttonXRemove.Location = new Point(381, 6);
            buttonXRemove.Name = "buttonXRemove";
            buttonXRemove.Size = new Size(75, 23);
            buttonXRemove.Style = eDotNetBarStyle.StyleManagerControlled;
            buttonXRemove.TabIndex = 1;
            buttonXRemove.Text = "Remove";
            buttonXRemove.Click += buttonXRemove_Click;
            // 
            // labelXPermissions
            // 
            labelXPermissions.BackgroundStyle.Class = "";
            labelXPermissions.BackgroundStyle.CornerType = eCornerType.Square;
            labelXPermissions.Dock = DockStyle.Top;
            labelXPermissions.Location = new Point(0, 175);
            labelXPermissions.Name = "labelXPermissions";
            labelXPermissions.PaddingBottom = 3;
            labelXPermissions.Size = new Size(457, 18);
            labelXPermissions.TabIndex = 3;
            labelXPermissions.Text = "Permissions";
            // 
            // dataGridViewX1
            // 
            dataGridViewX1.AllowUserToAddRows = false;
            dataGridViewX1.AllowUserToDeleteRows = false;
            dataGridViewX1.AllowUserToResizeRows = false;
            dataGridViewX1.CellBorderStyle = DataGridViewCellBorderStyle.None;
            columnHeadersStyle.Alignment = DataGridViewContentAlignment.MiddleLeft;
            columnHeadersStyle.BackColor = SystemColors.Control;
            columnHeadersStyle.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            columnHeadersStyle.ForeColor = SystemColors.WindowText;
            columnHeadersStyle.SelectionBackColor = SystemColors.Highlight;
            columnHeadersStyle.SelectionForeColor = SystemColors.HighlightText;
            columnHeadersStyle.WrapMode = DataGridViewTriState.True;
            dataGridViewX1.ColumnHeadersDefaultCellStyle = columnHeadersStyle;
            dataGridViewX1.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            dataGridViewX1.ColumnHeadersVisible = false;
            dataGridViewX1.Columns.AddRange(new DataGridViewColumn[]
                                                {
                                                    ColumnGroupId,
                                                    ObjectType,
                                                    ExternalId,
                                                    DataId,
                                                    ColumnInherit,
                                                    ColumnName,
                                                    ColumnDescription
                                                });
            defaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft;
            defaultCellStyle.BackColor = SystemColors.Window;
            defaultCellStyle.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            defaultCellStyle.ForeColor = SystemColors.ControlText;
            defaultCellStyle.SelectionBackColor = SystemColors.Highlight;
            defaultCellStyle.SelectionForeColor = SystemColors.ControlText;
            defaultCellStyle.WrapMode = DataGridViewTriState.False;
            dataGridViewX1.DefaultCellStyle = defaultCellStyle;
            dataGridViewX1.Dock = DockStyle.Top;
            dataGridViewX1.GridColor = Color.FromArgb(208, 215, 229);
            dataGridViewX1.Location = new Point(0, 27);
            dataGridViewX1.MultiSelect = false;
            dataGridViewX1.Name = "dataGridViewX1";
            dataGridViewX1.ReadOnly = true;
            rowHeadersStyle.Alignment = DataGridViewContentAlignment.MiddleLeft;
            rowHeadersStyle.BackColor = SystemColors.Control;
            rowHeadersStyle.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            rowHeadersStyle.ForeColor = SystemColors.WindowText;
            rowHeadersStyle.SelectionBackColor = SystemColors.Highlight;
            rowHeadersStyle.SelectionForeColor = SystemColors.HighlightText;
            rowHeadersStyle.WrapMode = DataGridViewTriState.True;
            dataGridViewX1.RowHeadersDefaultCellStyle = rowHeadersStyle;
            dataGridViewX1.RowHeadersVisible = false;
            dataGridViewX1.SelectAllSignVisible = false;
            dataGridViewX1.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
            dataGridViewX1.ShowEditingIcon = false;
            dataGridViewX1.ShowRowErrors = false;
            dataGridViewX1.Size = new Size(457, 113);
            dataGridViewX1.TabIndex = 1;
            // 
            // ColumnGroupId
            // 
            ColumnGroupId.DataPropertyName = "GroupId";
            ColumnGroupId.HeaderText = "GroupId";
            ColumnGroupId.Name = "ColumnGroupId";
            ColumnGroupId.ReadOnly = true;
            ColumnGroupId.Visible = false;
            // 
            // ObjectType
            // 
            ObjectType.DataPropertyName = "ObjectType";
            ObjectType.HeaderText = "ObjectType";
            ObjectType.Name = "ObjectType";
            ObjectType.ReadOnly = true;
            ObjectType.Visible = false;
            // 
            // ExternalId
            // 
            ExternalId.DataPropertyName = "ExternalId";
            ExternalId.HeaderText = "ExternalId";
            ExternalId.Name = "ExternalId";
            ExternalId.ReadOnly = true;
            ExternalId.Visible = false;
            // 
            // DataId
            // 
            DataId.DataPropertyName = "DataId";
            DataId.HeaderText = "DataId";
            DataId.Name = "DataId";
            DataId.ReadOnly = true;
            DataId.Visible = false;
            // 
            // ColumnInherit
            // 
            ColumnInherit.DataPropertyName = "Inherit";
            ColumnInherit.HeaderText = "Inherit";
            ColumnInherit.Name = "ColumnInherit";
            ColumnInherit.ReadOnly = true;
            ColumnInherit.Visible = false;
            // 
            // ColumnName
            // 
            ColumnName.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
            ColumnName.DataPropertyName = "GroupName";
            ColumnName.HeaderText = "Name";
            ColumnName.Name = "ColumnName";
            ColumnName.ReadOnly = true;
            // 
            // ColumnDescription
            // 
            ColumnDescription.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
            ColumnDescription.DataPropertyName = "Description";
            ColumnDescription.FillWeight = 55F;
            ColumnDescription.HeaderText = "Description";
            ColumnDescription.Name = "ColumnDescription";
            ColumnDescription.ReadOnly = true;
            ColumnDescription.Visible = false;
            // 
            // advTree1
            // 
            advTree1.AccessibleRole = AccessibleRole.Outline;
            advTree1.AllowDrop = true;
            advTree1.BackColor = SystemColors.Window;
            advTree1.BackgroundStyle.Class = "TreeBorderKey";
            advTree1.BackgroundStyle.CornerType = eCornerType.Square;
            advTree1.Dock = DockStyle.Fill;
            advTree1.DragDropEnabled = false;
            advTree1.DragDropNodeCopyEnabled = false;
            advTree1.LicenseKey = "DOTNETBAR-LICENSE-KEY-PLACEHOLDER";
            advTree1.Location = new Point(0, 193);
            advTree1.Name = "advTree1";
            advTree1.NodesConnector = nodeConnector1;
            advTree1.NodeStyle = elementStyle1;
            advTree1.PathSeparator = ";";
            advTree1.Size = new Size(457, 153);
            advTree1.Styles.Add(elementStyle1);
            advTree1.TabIndex = 4;
            advTree1.Text = "advTree1";
            // 
            // nodeConnector1
            // 
            nodeConnector1.LineColor = SystemColors.ControlText;
            // 
            // elementStyle1
            // 
            elementStyle1.Class = "";
            elementStyle1.CornerType = eCornerType.Square;
            elementStyle1.Name = "elementStyle1";
            elementStyle1.TextColor = SystemColors.ControlText;
            // 
            // panel2
            // 
            panel2.Controls.Add(labelXUsersAndGroups);
            panel2.Controls.Add(checkBoxXMultiEdit);
            panel2.Dock = DockStyle.Top;
            panel2.Location = new Point(0, 6);
            panel2.Name = "panel2";
            panel2.Size = new Size(457, 21);
            panel2.TabIndex = 0;
            // 
            // checkBoxXMultiEdit
            // 
            checkBoxXMultiEdit.BackColor = Color.FromArgb(255, 192, 128);
            checkBoxXMultiEdit.BackgroundStyle.Class = "";
            checkBoxXMultiEdit.BackgroundStyle.CornerType = eCornerType.Square;
            checkBoxXMultiEdit.Dock = DockStyle.Left;
            checkBoxXMultiEdit.Location = new Point(0, 0);
            checkBoxXMultiEdit.Name = "checkBoxXMultiEdit";
            checkBoxXMultiEdit.Size = new Size(20, 21);
            checkBoxXMultiEdit.Style = eDotNetBarStyle.StyleManagerControlled;
            checkBoxXMultiEdit.TabIndex = 5;
            checkBoxXMultiEdit.Tag = "MultiEdit:SecurityAssignments";
            checkBoxXMultiEdit.Text = "T";
            checkBoxXMultiEdit.Visible = false;
            // 
            // commandCheckBox
            // 
            commandCheckBox.Name = "commandCheckBox";
            commandCheckBox.Text = "Remember last choice?";
            // 
            // ItemSecurity
            // 
            AutoScaleMode = AutoScaleMode.Inherit;
            AutoScroll = true;
            AutoSizeMode = AutoSizeMode.GrowAndShrink;
            Controls.Add(advTree1);
            Controls.Add(labelXPermissions);
            Controls.Add(panel1);
            Controls.Add(dataGridViewX1);
            Controls.Add(panel2);
            Name = "ItemSecurity";
            Padding = new Padding(0, 6, 0, 0);
            Size = new Size(457, 346);
            panel1.ResumeLayout(false);
            panel1.PerformLayout();
            ((ISupportInitialize)dataGridViewX1).EndInit();
            ((ISupportInitialize)advTree1).EndInit();
            panel2.ResumeLayout(false);
            ResumeLayout(false);
        }

        #endregion

        #region public properties

        /// <summary>
        /// Each overload stores the values it takes and rebuilds the tree for the object type;
        /// fields it doesn't take keep their earlier values. Call it before assigning
        /// GroupAssignments, whose setter reads m_ItemId, m_ObjectType and m_ExternalId.
        /// </summary>
        public void InitItem(int idemId, ObjectTypes objectType)
        {
            m_ObjectType = objectType;
            m_ItemId = idemId;
            LoadSecurityItems();
        }

        public void InitItem(int idemId, ObjectTypes objectType, string externalId)
        {
            m_ObjectType = objectType;
            m_ItemId = idemId;
            m_ExternalId = externalId;
            LoadSecurityItems();
        }


        /// <summary>
        /// Use an overload with parent values when the item id is -1 and inheritance may be ticked,
        /// because only then does the checkbox handler query the parent values.
        /// </summary>
        public void InitItem(int itemId, ObjectTypes objectType, int parentItemId, ObjectTypes parentObjectType)
        {
            m_ItemId = itemId;
            m_ObjectType = objectType;
            m_ParentItemId = parentItemId;
            m_ParentObjectType = parentObjectType;
            LoadSecurityItems();
        }

        public void InitItem(int itemId, ObjectTypes objectType, string externalId, int parentItemId, ObjectTypes parentObjectType,
                                 string parentExternalId)
        {
            m_ObjectType = objectType;
            m_ItemId = itemId;
            m_ParentItemId = parentItemId;
            m_ParentObjectType = parentObjectType;
            m_ExternalId = externalId;
            m_ParentExternalId = parentExternalId;
            LoadSecurityItems();
        }


        /// <summary>
        /// Only true has an effect: false is overridden in offline mode or once m_ReadOnly is set,
        /// and even when false is accepted no control is enabled again. The property has no getter.
        /// </summary>
        public bool ReadOnly
        {
            set
            {
                if (GetXmlConfiguration.OfflineMode || m_ReadOnly)
                    value = true;
                m_ReadOnly = value;
                if (value)
                {
                    dataGridViewX1.ReadOnly = true;
                    checkBoxXInheritPermissions.Enabled = false;
                    buttonXAdd.Enabled = false;
                    buttonXRemove.Enabled = false;
                    SetAllSecurityIdentsReadOnly();
                }
            }
        }

        /// <summary>
        /// Only toggles whether the small multi-edit checkbox is visible; within this class the
        /// flag is read only by its getter.
        /// </summary>
        public bool MultiEdit
        {
            get { return m_MultiEdit; }
            set
            {
                m_MultiEdit = value;
                if (m_MultiEdit)
                {
                    checkBoxXMultiEdit.Visible = true;
                }
                else
                {
                    checkBoxXMultiEdit.Visible = false;
                }
            }
        }

        /// <summary>
        /// When true, RefreshDataInGrid unticks and hides the inherit checkbox on every refresh,
        /// without running its handler.
        /// </summary>
        public bool NoInherit
        {
            get { return m_NoInherit; }
            set { m_NoInherit = value; }
        }

        public List<SecurityGroupAssignments> GroupAssignments
        {
            get
            {
                // The tree is flushed into the selected group first, so ticks made since the last
                // row switch are included in the result.
                if (m_LastSelectedGroup != null)
                {
                    ReadSecurityIdentsForGroup(m_LastSelectedGroup);
                }

                // Inheritance is reported as an empty list instead of the parent's assignments
                // shown in the grid, and the held list itself is emptied as well.
                if (checkBoxXInheritPermissions.Checked)
                {
                    m_GroupAssignments.Clear();
                }
                else
                {
                    // A single remaining entry is replaced by the admin row carrying the
                    // _NoInherit_ marker, so "no inheritance, no extra groups" stays distinct from
                    // the empty list that means inherit; AddAdminGroupToAssignments strips that
                    // marker again when the list is assigned back.
                    if (m_GroupAssignments.Count == 1)
                    {
                        AddNoInheritToEmptyList();
                    }
                }

                return m_GroupAssignments;
            }
            // Clones are put into a fresh list that replaces the one held, so grid edits never
            // touch the caller's objects.
            set
            {
                m_GroupAssignments = new List<SecurityGroupAssignments>();

                if (value != null)
                {
                    foreach (var securityGroupAssignmentse in value)
                    {
                        m_GroupAssignments.Add((SecurityGroupAssignments)securityGroupAssignmentse.Clone());
                    }
                }

                if (m_GroupAssignments == null)
                {
                    m_GroupAssignments = new List<SecurityGroupAssignments>();
                }

                // Keeps checkBoxXInheritPermissions_CheckedChanged from fetching or restoring
                // assignments while the box is set below.
                m_InheritCheckedByCode = true;
                // An empty input with a positive item id means the item inherits. For example,
                // m_ItemId 42 with an empty list ticks the box and shows clones of the groups
                // returned for item 42. With m_ItemId -1 the box is ticked but the list stays
                // empty until the admin row is added, and any other id leaves the box unticked.
                if (m_GroupAssignments == null || m_GroupAssignments.Count == 0)
                {
                    if (m_ItemId > 0)
                    {
                        checkBoxXInheritPermissions.Checked = true;
                        m_GroupAssignments = SecurityAccessor.GetSecurityGroupAssignmentsForItemsParent(m_ItemId,
                                                                                                               m_ObjectType,
                                                                                                               m_ExternalId);
                        var list = new List<SecurityGroupAssignments>();
                        foreach (var securityGroupAssignmentse in m_GroupAssignments)
                        {
                            list.Add((SecurityGroupAssignments)securityGroupAssignmentse.Clone());
                        }
                        m_GroupAssignments = list;
                    }
                    else
                    {
                        if (m_ItemId == -1)
                        {
                            checkBoxXInheritPermissions.Checked = true;
                        }
                        else
                        {
                            checkBoxXInheritPermissions.Checked = false;
                        }
                    }
                }
                else
                {
                    // With a non-empty list, only the id -1 ticks the box; any other id shows the
                    // given assignments as the item's own.
                    if (m_ItemId == -1)
                    {
                        checkBoxXInheritPermissions.Checked = true;
                    }
                    else
                    {
                        checkBoxXInheritPermissions.Checked = false;
                    }
                }

                m_InheritCheckedByCode = false;
                AddAdminGroupToAssignments();
                // The backup is taken after the admin row is added; unticking inherit later
                // rebuilds the list from clones of these, so later grid edits never reach the
                // backup.
                m_BackupGroupAssignments.Clear();
                foreach (var securityGroupAssignmentse in m_GroupAssignments)
                {
                    m_BackupGroupAssignments.Add((SecurityGroupAssignments)securityGroupAssignmentse.Clone());
                }

                RefreshDataInGrid();
            }
        }

        #endregion

        #region private methods

        /// <summary>
        /// Makes sure a GroupId -1 row exists. A -1 row whose first ident is _NoInherit_ has its
        /// idents set to null and counts as the admin row, and a -1 row named AdminGroupName also
        /// counts. Otherwise a new admin row for this item is inserted at index 0, so a -1 row with
        /// another name and no marker does not stop the insert.
        /// </summary>
        private void AddAdminGroupToAssignments()
        {
            if (m_GroupAssignments == null)
            {
                m_GroupAssignments = new List<SecurityGroupAssignments>();
            }
            foreach (var securityGroupAssignmentse in m_GroupAssignments)
            {
                if (securityGroupAssignmentse.GroupId == -1)
                {
                    if (securityGroupAssignmentse.GroupId == -1 && securityGroupAssignmentse.SecurityIdents != null &&
                        securityGroupAssignmentse.SecurityIdents.Count > 0)
                    {
                        if (securityGroupAssignmentse.SecurityIdents[0] == "_NoInherit_")
                        {
                            securityGroupAssignmentse.SecurityIdents.Clear();
                            securityGroupAssignmentse.SecurityIdents = null;
                            return;
                        }
                    }
                    if (securityGroupAssignmentse.GroupName == SecurityAccessor.AdminGroupName)
                        return;
                }
            }
            var newAssignment = new SecurityGroupAssignments();
            newAssignment.GroupName = SecurityAccessor.AdminGroupName;
            newAssignment.GroupId = -1;
            newAssignment.DataId = m_ItemId;
            m_GroupAssignments.Insert(0, newAssignment);
        }

        /// <summary>
        /// Replaces the whole list with one admin row whose only ident is the _NoInherit_ marker.
        /// </summary>
        private void AddNoInheritToEmptyList()
        {
            var newAssignment = new SecurityGroupAssignments();
            newAssignment.GroupName = SecurityAccessor.AdminGroupName;
            newAssignment.GroupId = -1;
            newAssignment.DataId = m_ItemId;
            newAssignment.SecurityIdents = new List<string>();
            newAssignment.SecurityIdents.Add("_NoInherit_");
            m_GroupAssignments.Clear();
            m_GroupAssignments.Add(newAssignment);
        }

        /// <summary>
        /// Vetoes tick changes by three rules. The admin row's tree is frozen except while a row
        /// switch fills it, and with inheritance ticked only code may tick. A user can never pick
        /// the indeterminate state: it is forced to unchecked, which leaves that state to the
        /// roll-up in advTree1_AfterCheck.
        /// </summary>
        private void advTree1_BeforeCheck(object sender, AdvTreeCellBeforeCheckEventArgs e)
        {
            if (m_LastSelectedGroup != null)
            {
                if (m_LastSelectedGroup.GroupId == -1)
                {
                    if (!m_DataGridSwitchRow)
                    {
                        e.Cancel = true;
                    }
                }
            }

            if (checkBoxXInheritPermissions.Checked)
            {
                if (!m_CheckIdentsByCode)
                {
                    e.Cancel = true;
                }
            }

            if (e.NewCheckState == CheckState.Indeterminate)
            {
                if (e.Action != eTreeAction.Code)
                {
                    e.Cancel = true;
                    e.Cell.CheckState = CheckState.Unchecked;
                }
            }
        }


        /// <summary>
        /// Set while advTree1_AfterCheck changes child or sibling nodes itself, so each of those
        /// changes does not run the cascade again.
        /// </summary>
        private bool cancelCheckEvent = false;

        /// <summary>
        /// Keeps ticks consistent after any change. A category passes its state to its leaves. A
        /// leaf applies the dependency rules among its siblings and then recomputes its category's
        /// three-state box. User ticks are written back into the selected group straight away.
        /// </summary>
        private void advTree1_AfterCheck(object sender, AdvTreeCellEventArgs e)
        {
            if (cancelCheckEvent) return;
            if (e.Cell.Parent != null)
            {
                var parentNode = e.Cell.Parent;

                // Indeterminate is set on categories only by the roll-up below; returning here
                // keeps that state from being copied onto all of the category's leaves.
                if (e.Cell.CheckState == CheckState.Indeterminate)
                {
                    return;
                }

                // For a category node this copies its state to every leaf; leaves are built
                // without child nodes, so no node changes for them.
                if (parentNode.Nodes != null)
                {
                    cancelCheckEvent = true;
                    foreach (Node node in parentNode.Nodes)
                    {
                        node.CheckState = parentNode.CheckState;
                    }
                    cancelCheckEvent = false;
                }
                // Only leaves have a parent node, so the dependency rules and the roll-up run for
                // permission items, not for categories.
                if (parentNode.Parent != null)
                {
                    if (parentNode.Tag is ItemSecurityType)
                    {
                        ItemSecurityType securityType = (ItemSecurityType)parentNode.Tag;
                        // Ticking an _Edit_, _Delete_ or _CreateSubItems_ item also ticks every
                        // sibling whose ident contains _Read_, and ticking _CreateSubItems_ also
                        // ticks siblings containing _Edit_; matching is by substring and stays
                        // within the same category.
                        if (securityType.SecurityIdent.IndexOf("_Edit_") > -1 ||
                            securityType.SecurityIdent.IndexOf("_Delete_") > -1 ||
                            securityType.SecurityIdent.IndexOf("_CreateSubItems_") > -1)
                        {
                            //auto check _Read_
                            if (e.Cell.CheckState == CheckState.Checked)
                            {
                                cancelCheckEvent = true;
                                foreach (Node node in parentNode.Parent.Nodes)
                                {
                                    if (((ItemSecurityType)node.Tag).SecurityIdent.IndexOf("_Read_") > -1)
                                    {
                                        node.CheckState = CheckState.Checked;
                                    }
                                    if (((ItemSecurityType)node.Tag).SecurityIdent.IndexOf("_Edit_") > -1 &&
                                        securityType.SecurityIdent.IndexOf("_CreateSubItems_") > -1)
                                    {
                                        node.CheckState = CheckState.Checked;
                                    }
                                }
                                cancelCheckEvent = false;
                            }
                        }
                        //auto uncheck ident that need _Read_
                        if (securityType.SecurityIdent.IndexOf("_Read_") > -1 && e.Cell.CheckState == CheckState.Unchecked)
                        {
                            // The category is set to Unchecked while the guard is off; if the tree
                            // raises AfterCheck for that change, the category branch above copies
                            // Unchecked onto all its leaves.
                            parentNode.Parent.CheckState = CheckState.Unchecked;
                        }

                        //_DependentIdentOn_
                        if (e.Cell.CheckState == CheckState.Checked &&
                            securityType.DependentIdentOn != null &&
                            securityType.DependentIdentOn.Count > 0)
                        {
                            // DependentIdentOn lists idents to tick along with this one; they are
                            // matched by exact equality among siblings, so idents in other
                            // categories are not reached.
                            cancelCheckEvent = true;
                            foreach (var identOn in securityType.DependentIdentOn)
                            {
                                foreach (Node node in parentNode.Parent.Nodes)
                                {
                                    if (((ItemSecurityType)node.Tag).SecurityIdent.Equals(identOn))
                                    {
                                        node.CheckState = CheckState.Checked;
                                    }
                                }
                            }
                            cancelCheckEvent = false;
                        }

                        //_DependentIdentOff_
                        if (e.Cell.CheckState == CheckState.Unchecked &&
                            securityType.DependentIdentOff != null &&
                            securityType.DependentIdentOff.Count > 0)
                        {
                            // DependentIdentOff works like DependentIdentOn, but unticks the
                            // listed sibling idents when this leaf is unticked.
                            cancelCheckEvent = true;
                            foreach (var identOff in securityType.DependentIdentOff)
                            {
                                foreach (Node node in parentNode.Parent.Nodes)
                                {
                                    if (((ItemSecurityType)node.Tag).SecurityIdent.Equals(identOff))
                                    {
                                        node.CheckState = CheckState.Unchecked;
                                    }
                                }
                            }
                            cancelCheckEvent = false;
                        }
                    }

                    // set group
                    var atLeasOnNodeChecked = false;
                    var atLeasOnNodeUnchecked = false;

                    // Roll-up: any ticked leaf together with any unticked leaf makes the category
                    // Indeterminate, only unticked leaves make it Unchecked, and only ticked
                    // leaves make it Checked. For example, leaves Checked, Unchecked, Checked stop
                    // at the second leaf with Indeterminate.
                    foreach (Node node in parentNode.Parent.Nodes)
                    {
                        if (node.CheckState == CheckState.Checked)
                        {
                            atLeasOnNodeChecked = true;
                        }

                        if (node.CheckState == CheckState.Unchecked)
                        {
                            atLeasOnNodeUnchecked = true;
                        }

                        if (atLeasOnNodeChecked)
                        {
                            if (atLeasOnNodeUnchecked)
                            {
                                parentNode.Parent.CheckState = CheckState.Indeterminate;
                                break;
                            }
                        }
                    }

                    if (atLeasOnNodeUnchecked && !atLeasOnNodeChecked)
                    {
                        parentNode.Parent.CheckState = CheckState.Unchecked;
                    }

                    if (!atLeasOnNodeUnchecked)
                    {
                        if (atLeasOnNodeChecked)
                        {
                            parentNode.Parent.CheckState = CheckState.Checked;
                        }
                    }
                }
            }
            // Code-driven ticks are not flushed, because during a row switch m_LastSelectedGroup
            // already points at the new row, and flushing half-loaded ticks would rewrite its
            // idents.
            if (e.Action == eTreeAction.Mouse || e.Action == eTreeAction.Keyboard)
            {
                if (m_LastSelectedGroup != null)
                {
                    ReadSecurityIdentsForGroup(m_LastSelectedGroup);
                }
            }
        }


        /// <summary>
        /// Rebinds the grid to the current list and selects the first row, which raises
        /// SelectionChanged and loads that row's idents into the tree; with no rows, the tree and
        /// Remove are disabled instead.
        /// </summary>
        private void RefreshDataInGrid()
        {
            if (m_NoInherit)
            {
                // The guard flag keeps the checkbox handler from fetching or restoring assignments
                // while the box is unticked here.
                m_InheritCheckedByCode = true;
                checkBoxXInheritPermissions.Checked = false;
                m_InheritCheckedByCode = false;
                checkBoxXInheritPermissions.Visible = false;
            }
            var groupAssignments = new SortableBindingList<SecurityGroupAssignments>(m_GroupAssignments);
            dataGridViewX1.DataSource = groupAssignments;
            if (dataGridViewX1.RowCount > 0)
            {
                dataGridViewX1.Rows[0].Selected = true;
            }
            else
            {
                advTree1.Enabled = false;
                buttonXRemove.Enabled = false;
            }
        }

        /// <summary>
        /// Rebuilds the tree for m_ObjectType from the sorted security list. A new category starts
        /// whenever GroupText differs from the previous item's, so the sort order decides grouping:
        /// texts A, A, B, A give categories A, B and a second A. Nodes start enabled and unticked,
        /// and selection handling fills and locks them afterwards.
        /// </summary>
        public void LoadSecurityItems()
        {
            advTree1.Nodes.Clear();
            Node lastCategoryNode = null;
            ArrayList securityItems = ModuleAccessor.GetObjectTypeSecurity(m_ObjectType);
            advTree1.Nodes.Clear();
            securityItems.Sort();
            foreach (ItemSecurityType iSecurity in securityItems)
            {
                if (lastCategoryNode == null || lastCategoryNode.Text != iSecurity.GroupText)
                {
                    lastCategoryNode = new Node(iSecurity.GroupText);
                    lastCategoryNode.CheckBoxVisible = true;
                    lastCategoryNode.CheckBoxThreeState = true;
                    lastCategoryNode.Expanded = true;
                    advTree1.Nodes.Add(lastCategoryNode);
                }
                var newSecurityNode = new Node(iSecurity.ResourceText);
                newSecurityNode.Tag = iSecurity;
                newSecurityNode.CheckBoxVisible = true;
                newSecurityNode.CheckBoxThreeState = false;
                lastCategoryNode.Nodes.Add(newSecurityNode);
            }
        }

        /// <summary>
        /// Replaces the designer captions with localized strings and loads the users icon into the
        /// image list.
        /// </summary>
        private void LoadResources()
        {
            buttonXAdd.Text = ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.UI_ButtonAdd);
            buttonXRemove.Text = ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.UI_ButtonRemove);

            labelXUsersAndGroups.Text = GetResources.Res("SecurityForItem_LabelUsersAndGroups");
            labelXPermissions.Text = GetResources.Res("SecurityForItem_LabelPermissions");
            checkBoxXInheritPermissions.Text = GetResources.Res("SecurityForItem_CheckBoxInherit");
            commandCheckBox.Text = GetResources.Res("SecurityForItem_MessageBoxRemember");

            imageListUsersAndGroups.Images.Add(ModuleAccessor.GetImage16FromModule(Modules.ModuleTypes.Common,
                                                                                      "prileno.vCCResources.Icons.users2.ico"));
        }

        /// <summary>
        /// Flushes the tree into the row being left, then loads the new row's idents and sets the
        /// buttons. The admin row is never flushed, because its tree shows every ident ticked
        /// rather than its stored idents.
        /// </summary>
        private void dataGridViewX1_SelectionChanged(object sender, EventArgs e)
        {
            if (m_LastSelectedGroup != null)
            {
                if (m_LastSelectedGroup.GroupId != -1)
                {
                    ReadSecurityIdentsForGroup(m_LastSelectedGroup);
                }
            }
            if (dataGridViewX1.SelectedRows.Count > 0)
            {
                SecurityGroupAssignments selectedAssignment = null;
                SecurityGroupAssignments lastSelectedGroupAssignment;
                // The bound item's GroupId picks the first entry with that id in
                // m_GroupAssignments; that entry's idents are loaded for a non-admin row.
                lastSelectedGroupAssignment = (SecurityGroupAssignments)dataGridViewX1.SelectedRows[0].DataBoundItem;
                foreach (var assignment in m_GroupAssignments)
                {
                    if (assignment.GroupId == lastSelectedGroupAssignment.GroupId)
                    {
                        selectedAssignment = assignment;
                        break;
                    }
                }

                m_LastSelectedGroup = (SecurityGroupAssignments)dataGridViewX1.SelectedRows[0].DataBoundItem;
                // While this flag is set, advTree1_BeforeCheck accepts the ticks made during
                // loading, including on the admin row.
                m_DataGridSwitchRow = true;
                // Admin row: every ident is ticked and Remove is disabled, so this row can't be
                // deleted.
                if (lastSelectedGroupAssignment.GroupId == -1)
                {
                    SetAllSecurityIdents();
                    buttonXRemove.Enabled = false;
                }
                else
                {
                    SetSecurityIdents(selectedAssignment.SecurityIdents);
                    if (m_ReadOnly)
                    {
                        buttonXRemove.Enabled = false;
                    }
                    else
                    {
                        buttonXRemove.Enabled = true;
                    }
                }
                m_DataGridSwitchRow = false;
            }
            else
            {
                // With no selection the tree is cleared and m_LastSelectedGroup is dropped, so no
                // later flush writes to a row that is no longer selected.
                m_DataGridSwitchRow = true;
                SetSecurityIdents(null);
                m_DataGridSwitchRow = false;
                buttonXRemove.Enabled = false;
                m_LastSelectedGroup = null;
            }

            // Inheritance disables both buttons; read-only disables Add, and Remove was already
            // kept off above.
            if (checkBoxXInheritPermissions.Checked)
            {
                buttonXAdd.Enabled = false;
                buttonXRemove.Enabled = false;
            }
            else if (m_ReadOnly)
            {
                buttonXAdd.Enabled = false;
            }
            else
            {
                buttonXAdd.Enabled = true;
            }

            // Applied again on each selection, because LoadSecurityItems creates enabled nodes
            // after the constructor's ReadOnly call.
            if (m_ReadOnly)
            {
                SetAllSecurityIdentsReadOnly();
            }
        }

        /// <summary>
        /// Rewrites the group's idents from the ticked leaves in tree order. An existing list is
        /// emptied in place, and a null list stays null when nothing is ticked. For example, two
        /// ticked leaves out of three give a two-entry list.
        /// </summary>
        private void ReadSecurityIdentsForGroup(SecurityGroupAssignments group)
        {
            if (group.SecurityIdents != null)
            {
                group.SecurityIdents.Clear();
            }
            foreach (Node secGroup in advTree1.Nodes)
            {
                foreach (Node node in secGroup.Nodes)
                {
                    if (node.Checked)
                    {
                        var itemSecurity = (ItemSecurityType)node.Tag;
                        if (group.SecurityIdents == null)
                        {
                            group.SecurityIdents = new List<string>();
                        }
                        group.SecurityIdents.Add(itemSecurity.SecurityIdent);
                    }
                }
            }
        }

        /// <summary>
        /// Unticks every leaf, then ticks each leaf whose ident is in the list; null counts as
        /// empty and leaves all unticked. Listed idents with no matching leaf are ignored.
        /// m_CheckIdentsByCode lets these changes pass the inheritance guard in
        /// advTree1_BeforeCheck.
        /// </summary>
        private void SetSecurityIdents(List<string> idents)
        {
            m_CheckIdentsByCode = true;
            if (idents == null)
            {
                idents = new List<string>();
            }
            foreach (Node secGroup in advTree1.Nodes)
            {
                foreach (Node node in secGroup.Nodes)
                {
                    node.Checked = false;
                }
            }
            {
                foreach (Node secGroup in advTree1.Nodes)
                {
                    foreach (Node node in secGroup.Nodes)
                    {
                        var givenSecurityType = (ItemSecurityType)node.Tag;
                        foreach (var ident in idents)
                        {
                            if (givenSecurityType != null && givenSecurityType.SecurityIdent == ident)
                            {
                                node.CheckState = CheckState.Checked;
                                break;
                            }
                        }
                    }
                }
                m_CheckIdentsByCode = false;
            }
        }

        /// <summary>
        /// Ticks every leaf for the admin row, using m_CheckIdentsByCode to pass the inheritance
        /// guard.
        /// </summary>
        private void SetAllSecurityIdents()
        {
            m_CheckIdentsByCode = true;
            foreach (Node secGroup in advTree1.Nodes)
            {
                foreach (Node node in secGroup.Nodes)
                {
                    node.Checked = true;
                }
            }
            m_CheckIdentsByCode = false;
        }

        /// <summary>
        /// Disables every category and leaf so none can be ticked; nodes newly built by
        /// LoadSecurityItems need this applied again.
        /// </summary>
        private void SetAllSecurityIdentsReadOnly()
        {
            foreach (Node secGroup in advTree1.Nodes)
            {
                secGroup.Enabled = false;
                foreach (Node node in secGroup.Nodes)
                {
                    node.Enabled = false;
                }
            }
        }

        /// <summary>
        /// Opens the group picker with the rows already shown. Each picked group becomes a new
        /// assignment for this item and object type, appended to the list, and then the grid is
        /// rebound and the first picked group's row is selected.
        /// </summary>
        private void buttonXAdd_Click(object sender, EventArgs e)
        {
            var activeAssignments = new List<SecurityGroupAssignments>();

            foreach (DataGridViewRow row in dataGridViewX1.Rows)
            {
                activeAssignments.Add((SecurityGroupAssignments)row.DataBoundItem);
            }

            var dSecurity = new DialogSelectSecurityGroup(activeAssignments);
            if (dSecurity.ShowDialog() == DialogResult.OK)
            {
                // Holds the first picked group's id, because it is only assigned while it still
                // equals -1.
                int lastAddedGroupId = -1;
                foreach (SecurityGroup item in dSecurity.SelectedItems)
                {
                    if (lastAddedGroupId == -1)
                    {
                        lastAddedGroupId = item.GroupId;
                    }
                    var newAssignment = new SecurityGroupAssignments();
                    newAssignment.DataId = m_ItemId;
                    newAssignment.GroupId = item.GroupId;
                    newAssignment.ObjectType = m_ObjectType;
                    newAssignment.GroupName = item.Groupname;
                    if (m_GroupAssignments == null)
                    {
                        m_GroupAssignments = new List<SecurityGroupAssignments>();
                    }
                    m_GroupAssignments.Add(newAssignment);
                }

                RefreshDataInGrid();

                foreach (DataGridViewRow row in dataGridViewX1.Rows)
                {
                    if (((SecurityGroupAssignments)row.DataBoundItem).GroupId == lastAddedGroupId)
                    {
                        row.Selected = true;
                    }
                }
            }
            // Runs whether or not the dialog returned OK, so the tree and buttons match the
            // current selection.
            dataGridViewX1_SelectionChanged(null, null);
        }

        /// <summary>
        /// Removes the selected row's bound assignment from the list and rebinds; the admin row
        /// never gets here, because Remove is disabled while it is selected.
        /// </summary>
        private void buttonXRemove_Click(object sender, EventArgs e)
        {
            foreach (DataGridViewRow row in dataGridViewX1.SelectedRows)
            {
                m_GroupAssignments.Remove((SecurityGroupAssignments)row.DataBoundItem);
            }
            RefreshDataInGrid();
        }

        private bool m_MultiEdit;
        /// <summary>
        /// The list the grid is built from and GroupAssignments returns; AddAdminGroupToAssignments
        /// keeps an admin row in it.
        /// </summary>
        private List<SecurityGroupAssignments> m_GroupAssignments;
        private int m_ItemId;
        private bool m_NoInherit;
        /// <summary>
        /// Bound item of the selected row; tree ticks are flushed into its SecurityIdents.
        /// </summary>
        private SecurityGroupAssignments m_LastSelectedGroup;
        /// <summary>
        /// True only while the selection handler loads ticks, which lets the admin row's frozen
        /// tree be filled.
        /// </summary>
        private bool m_DataGridSwitchRow;

        #endregion

        /// <summary>
        /// A user tick replaces the list with the parent's assignments, using the parent values
        /// when m_ItemId is -1 and the item's own values otherwise. Unticking restores clones of
        /// the setter's backup. Either way the admin row is ensured and the grid rebound, which
        /// selects the first row again.
        /// </summary>
        private void checkBoxXInheritPermissions_CheckedChanged(object sender, EventArgs e)
        {
            if (m_InheritCheckedByCode)
            {
                return;
            }
            if (checkBoxXInheritPermissions.Checked)
            {
                if (m_ItemId == -1)
                {
                    m_GroupAssignments = SecurityAccessor.GetSecurityGroupAssignmentsForItemsParent(m_ParentItemId, m_ParentObjectType,
                                                                                                       m_ParentExternalId);
                }
                else
                {
                    m_GroupAssignments = SecurityAccessor.GetSecurityGroupAssignmentsForItemsParent(m_ItemId, m_ObjectType, m_ExternalId);
                }
            }
            else
            {
                m_GroupAssignments.Clear();
                foreach (var securityGroupAssignmentse in m_BackupGroupAssignments)
                {
                    m_GroupAssignments.Add((SecurityGroupAssignments)securityGroupAssignmentse.Clone());
                }
            }

            AddAdminGroupToAssignments();
            RefreshDataInGrid();
        }

        /// <summary>
        /// Clones taken by the GroupAssignments setter; kept separate so that edits made while
        /// inheriting never change what unticking restores.
        /// </summary>
        private List<SecurityGroupAssignments> m_BackupGroupAssignments = new List<SecurityGroupAssignments>();
        /// <summary>
        /// True while code sets the inherit checkbox, so its handler returns without changing the
        /// list.
        /// </summary>
        private bool m_InheritCheckedByCode;
        /// <summary>
        /// True while code sets leaf ticks, letting them pass the inheritance guard in
        /// advTree1_BeforeCheck.
        /// </summary>
        private bool m_CheckIdentsByCode;
    }
}
