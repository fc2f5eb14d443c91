/*
 * A WinForms user control that edits the display part of ConnectionGeneralParams: where the
 * connection opens (separate window or tab, and on which monitor), its size (full screen or auto
 * size, or a fixed resolution) and its tab color. The Params setter loads a params object into the
 * controls, and the getter writes the controls back into that same object and returns it. Every
 * child control calls the getter when it loses focus, so m_Params follows the user's edits. The
 * setter and the two tab color handlers share m_ColorSetByCode, so that colors set by code do not
 * switch the style to Custom.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using prileno.CommonLib.Helper;
using prileno.vCCCommonLib.Factory.Preferences;
using prileno.vCCCommonLib.Helper;
using prileno.vRDCommonLib.Dialogs;
using prileno.vRDCommonLib.Helper;
using prileno.vRDCommonLib.Params;
using prileno.vRDCommonLib.Properties;

namespace prileno.vRDCommonLib.Controls.ConnectionProperties.General
{
	/// <summary>
	/// Display connection properties user control.
	/// </summary>
	public class Display : UserControl
	{
		/// <summary>
		/// Holds the object the getter fills in place. A caller keeping the returned reference will
		/// see later edits made through the getter.
		/// </summary>
		private ConnectionGeneralParams m_Params;
		private bool m_Modify;
		private TreeNodeHelper m_TreeNodeHelper;
		/// <summary>
		/// Raised while code sets cbTabColor and cleared right after, so that
		/// cbTabColor_SelectedColorChanged ignores those changes.
		/// </summary>
		private bool m_ColorSetByCode;
		private bool m_MultiEdit;
		private IContainer components;
		private CheckBox chkAutoSize;
		private ComboBox cbTabColorStyle;
		TableLayoutPanel tableLayoutPanel1;
		private ComboBox cbResolution;
		private ComboBox cbMonitor;
		private RadioButton rbWinLocationTab;
		private RadioButton rbWinLocationSeparate;
		private DevComponents.DotNetBar.LabelX lblWindowLocation;
		private DevComponents.DotNetBar.LabelX lblTabColor;
		private DevComponents.DotNetBar.LabelX lblWindowSize;
		private DevComponents.DotNetBar.ColorPickerButton cbTabColor;
		private DevComponents.DotNetBar.ButtonX btnCustomResolutions;
		/// <summary>
		/// These three hidden check boxes sit in column 0. Each Tag starts with "MultiEdit:" and
		/// then names the params properties that the box covers.
		/// </summary>
		private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxX2;
		private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxX4;
		private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxX1;

		/// <summary>
		/// Set or gets multi edit mode.
		/// </summary>
		public bool MultiEdit
		{
			get
			{
				return m_MultiEdit;
			}
			set
			{
				m_MultiEdit = value;
				// Column 0 holds the multi-edit check boxes. It is 25 wide when they are shown and
				// 15 otherwise.
				if (!m_MultiEdit)
				{
					// When multi-edit is turned off, only the column width changes. The helper is
					// not called, so the check boxes keep their current visibility.
					tableLayoutPanel1.ColumnStyles[0].Width = 15;
				}
				else
				{
					tableLayoutPanel1.ColumnStyles[0].Width = 25;
					prileno.vRDCommonLib.Helper.MultiEditHelper.SetMultiEditCheckBoxes(this, m_MultiEdit);
				}
			}
		}

		/// <summary>
		/// Creates new instance.
		/// </summary>
		/// <param name="treeNodeHelper">Tree node helper.</param>
		public Display(TreeNodeHelper treeNodeHelper)
		{
			m_TreeNodeHelper = treeNodeHelper;
			// InitializeComponent has to run first, because LoadResources and FillMonitorCombo
			// fill controls that it creates.
			InitializeComponent();
			LoadResources();
			rbWinLocationSeparate.Focus();
			m_Params = new ConnectionGeneralParams();
			FillMonitorCombo();
			// This runs last, so the handlers attach to every control that now exists.
			RegisterFocusLostHandlers(this.Controls);
		}

		/// <summary>
		/// Walks nested containers as well, so controls inside tableLayoutPanel1 also sync on focus
		/// loss.
		/// </summary>
		private void RegisterFocusLostHandlers(Control.ControlCollection controls)
		{
			foreach (Control c in controls)
			{				
				// The recursion runs before the handler is attached, so nested children get it
				// first. Containers such as tableLayoutPanel1 get the handler too.
				RegisterFocusLostHandlers(c.Controls);
				c.LostFocus += new System.EventHandler(ValueChanged);
			}
		}
		/// <summary>
		/// Reading Params copies the current control state into m_Params, so any focus loss keeps
		/// m_Params in step with what the user has entered.
		/// </summary>
		private void ValueChanged(object sender, System.EventArgs e)
		{
			ConnectionGeneralParams p = Params;
		}
		private void LoadResources()
		{
			lblWindowLocation.Text = Resources.ConnectionGeneralProperties_LabelWindowLocation_Text;
			lblWindowSize.Text = Resources.ConnectionGeneralProperties_LabelWindowSize_Text;
			lblTabColor.Text = Resources.ConnectionGeneralProperties_LabelTabColor_Text;
			rbWinLocationSeparate.Text = Resources.ConnectionGeneralProperties_RadioButtonSeparateWindow_Text;
			rbWinLocationTab.Text = Resources.ConnectionGeneralProperties_RadioButtonTabView_Text;
			chkAutoSize.Text = Resources.ConnectionGeneralProperties_CheckBoxAutoSize_Text;

			// Clearing first means a second call does not add duplicates. The order here fixes the
			// index-to-enum mapping that the getter relies on.
			cbTabColorStyle.Items.Clear();
			cbTabColorStyle.Items.Add(Resources.TabColorStyle_Inherit);
			cbTabColorStyle.Items.Add(Resources.TabColorStyle_Custom);
			cbTabColorStyle.Items.Add(Resources.TabColorStyle_Random);
		}
		private void FillMonitorCombo()
		{
			cbMonitor.Items.Clear();
			cbMonitor.ValueMember = "Id";
			cbMonitor.DisplayMember = "Text";
			// Id -1 means the primary monitor. Other ids are zero-based while labels are
			// one-based, so "Monitor 3" has Id 2.
			cbMonitor.Items.Add(new ListOfValues(-1, Resources.ConnectionGeneralProperties_PrimaryMonitor_Text));
			// This gives ten items in all: the primary monitor, then Ids 0 through 8 labelled
			// "Monitor 1" to "Monitor 9".
			for (int i = 1; i < 10; i++)
			{
				cbMonitor.Items.Add(new ListOfValues(i - 1, "Monitor " + i.ToString()));
			}
		}
		/// <summary>
		/// Set modify mode.
		/// </summary>
		public bool Modify
		{
			set
			{
				m_Modify = value;
			}
		}
		/// <summary>
		/// Get or sets connection general params.
		/// </summary>
		public ConnectionGeneralParams Params
		{
			get
			{
				// In a separate window the check box means full screen, so separate plus checked
				// gives FullScreen. In a tab it means auto size, and the place stays TabView.
				m_Params.Private = false;
				// If neither radio button is checked, ConnectionPlace keeps whatever value it
				// already had.
				if (rbWinLocationSeparate.Checked)
				{
					if (chkAutoSize.Checked)
					{
						m_Params.ConnectionPlace = ConnectionPlace.FullScreen;
					}
					else
					{
						m_Params.ConnectionPlace = ConnectionPlace.SeparateWindow;
					}
				}
				else
					if (rbWinLocationTab.Checked)
					{
						m_Params.ConnectionPlace = ConnectionPlace.TabView;
					}
				m_Params.AutoSize = chkAutoSize.Checked;
				// The resolution is read even when the check box is set. The combo is only
				// disabled, so its selection is kept.
				m_Params.ResolutionX = ((SizeComboItem)cbResolution.SelectedItem).ResX;
				m_Params.ResolutionY = ((SizeComboItem)cbResolution.SelectedItem).ResY;
				m_Params.Monitor = ((ListOfValues)cbMonitor.SelectedItem).Id;
				// This relies on LoadResources adding Inherit, Custom and Random in the same order
				// as the TabColorStyle values.
				m_Params.TabColorStyle = (TabColorStyle)cbTabColorStyle.SelectedIndex;
				// For the Inherit and Random styles, the picker holds the color that code put
				// there, and that color is written into TabColor.
				m_Params.TabColor = ColorTranslator.ToHtml(cbTabColor.SelectedColor);
				return m_Params;
			}
			set
			{
				// Assign before the steps below, because SetSizeCombos and the tab color logic
				// read m_Params rather than value.
				m_Params = value;
				// This raises chkAutoSize_CheckedChanged, which enables or disables the resolution
				// combo and the customize button to match.
				chkAutoSize.Checked = value.AutoSize;
				// A Private place is shown as a separate window. The getter always clears Private
				// again.
				if (value.ConnectionPlace == ConnectionPlace.Private)
				{
					// Checking a radio button raises its CheckedChanged handler, which relabels
					// chkAutoSize.
					rbWinLocationSeparate.Checked = true;
				}
				else
					if (value.ConnectionPlace == ConnectionPlace.SeparateWindow || value.ConnectionPlace == ConnectionPlace.FullScreen)
					{
						rbWinLocationSeparate.Checked = true;
					}
					else
						if (value.ConnectionPlace == ConnectionPlace.TabView)
						{
							rbWinLocationTab.Checked = true;
						}
				// This runs after m_Params is assigned, because SelectSizeItem matches against
				// m_Params, not against value.
				SetSizeCombos();
				// Suppresses cbTabColor_SelectedColorChanged, which would otherwise switch the
				// style to Custom on every code-driven color change.
				m_ColorSetByCode = true;
				if (m_Params.TabColorStyle == TabColorStyle.Inherit)
				{
					if (m_Params.InheritedTabColor != "Random")
					{
						cbTabColor.SelectedColor = ColorTranslator.FromHtml(m_Params.InheritedTabColor);
					}
					else
					{
						// An inherited "Random" has no single color, so the picker gets
						// Color.Empty.
						cbTabColor.SelectedColor = ColorTranslator.FromHtml(string.Empty);
					}
				}
				else
				{
					cbTabColor.SelectedColor = ColorTranslator.FromHtml(m_Params.TabColor);
				}
				// This fires cbTabColorStyle_SelectedIndexChanged, which for Inherit and Random
				// sets the picker color again.
				cbTabColorStyle.SelectedIndex = (int)m_Params.TabColorStyle;
				m_ColorSetByCode = false;
				// If no item has the stored Id, the monitor selection is left as it was.
				for (int i = 0; i < cbMonitor.Items.Count; i++)
				{
					if (((ListOfValues)cbMonitor.Items[i]).Id == value.Monitor)
					{
						cbMonitor.SelectedIndex = i;
						break;
					}
				}
			}
		}
		/// <summary>
		/// Rebuilds the resolution items and selects the one matching both ResolutionX and
		/// ResolutionY of m_Params. Returns false if none matches.
		/// </summary>
		private bool SelectSizeItem(List<SizeComboItem> sizes)
		{
			// Clearing the items also clears the current selection. When nothing matches, the
			// combo is left with no selection.
			cbResolution.Items.Clear();
			foreach (SizeComboItem it in sizes)
			{
				cbResolution.Items.Add(it);
			}
			foreach (SizeComboItem it in cbResolution.Items)
			{
				// The first item whose ResX and ResY both match is selected, so duplicate sizes
				// resolve to the earlier one.
				if (it.ResX == m_Params.ResolutionX && it.ResY == m_Params.ResolutionY)
				{
					cbResolution.SelectedItem = it;
					return true;
				}
			}
			return false;
		}
		private void SetSizeCombos()
		{
			// This reads the saved size list from preferences. When nothing is stored it returns
			// null, and the built-in defaults are used instead.
			List<SizeComboItem> list = (List<SizeComboItem>)GetPreferences.GetValueAsObject(PreferencesTypes.ClientWindowSizes, typeof(List<SizeComboItem>), false);
			if (list == null)
			{
				list = SizeComboItem.DefaultSizes();
			}
			// Sorting uses SizeComboItem's own ordering, so the combo shows sizes in that order
			// and not in the order they were saved.
			list.Sort();
			bool selected = SelectSizeItem(list);
			// A stored resolution missing from the list is added, so it can still be shown and
			// selected.
			if (!selected)
			{
				// For example, if the params hold 1366x768 and the list lacks it, that size is
				// appended and the list is sorted again. The second pass then selects it. The
				// added item lives only in the combo and is not saved to preferences.
				list.Add(new SizeComboItem(m_Params.ResolutionX, m_Params.ResolutionY));
				list.Sort();
				SelectSizeItem(list);
			}
		}
		private void m_cbAutoSize_CheckedChanged(object sender, EventArgs e)
		{
			cbResolution.Enabled = !chkAutoSize.Checked;
		}

		private void btnCustomResolutions_Click(object sender, EventArgs e)
		{
			CustomizeSizes dlg = new CustomizeSizes();
			// This is modal, so the Saved check runs only after the dialog closes.
			dlg.ShowDialog();
			// The list is reloaded only when the dialog saved, and the selection is then matched
			// again against m_Params.
			if (dlg.Saved)
			{
				SetSizeCombos();
			}
		}

		private void rbWinLocationSeparate_CheckedChanged(object sender, EventArgs e)
		{
			// In a separate window the same check box means full screen, so its caption changes to
			// say so.
			chkAutoSize.Text = Resources.ConnectionGeneralProperties_RadioButtonFullScreen_Text;
        }

		private void rbWinLocationTab_CheckedChanged(object sender, EventArgs e)
		{
			chkAutoSize.Text = Resources.ConnectionGeneralProperties_CheckBoxAutoSize_Text;
		}

		private void cbTabColorStyle_SelectedIndexChanged(object sender, EventArgs e)
		{
			// Indices 0, 1 and 2 match the Inherit, Custom and Random items that LoadResources
			// adds.
			if (cbTabColorStyle.SelectedIndex == 0)//Inherit
			{
				m_ColorSetByCode = true;
				// The flag keeps this color change from switching the style back to Custom.
				if (m_Params.InheritedTabColor != "Random")
				{
					cbTabColor.SelectedColor = ColorTranslator.FromHtml(m_Params.InheritedTabColor);
				}
				else
				{
					cbTabColor.SelectedColor = ColorTranslator.FromHtml(string.Empty);
				}
				m_ColorSetByCode = false;
			}
            else if (cbTabColorStyle.SelectedIndex == 1)//Custom
            {
            }
            else if (cbTabColorStyle.SelectedIndex == 2)
			{
				// Random has no fixed color, so the picker is cleared to Color.Empty.
				m_ColorSetByCode = true;
				cbTabColor.SelectedColor = ColorTranslator.FromHtml(string.Empty);
				m_ColorSetByCode = false;
			}
		}

		private void cbTabColor_SelectedColorChanged(object sender, EventArgs e)
		{
			// A color picked by the user implies a custom color, so the style switches to Custom.
			if (m_ColorSetByCode)
			{
				return;
			}
			// The check skips setting an index that is already selected.
			if (cbTabColorStyle.SelectedIndex != 1)
			{
				cbTabColorStyle.SelectedIndex = 1;
			}
		}

		/// <summary>
		/// This is the handler that InitializeComponent wires to chkAutoSize.CheckedChanged.
		/// </summary>
		private void chkAutoSize_CheckedChanged(object sender, EventArgs e)
		{
			// A fixed resolution only applies when the check box is clear.
			cbResolution.Enabled = !chkAutoSize.Checked;
			btnCustomResolutions.Enabled = !chkAutoSize.Checked;
		}

        /// <summary>
        /// Disposes the designer component container along with the control.
        /// </summary>
        protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

        /// <summary>
        /// Lays out a four-column, eight-row grid. Column 0 holds the multi-edit boxes, column 1
        /// the radios and check box, column 2 fills the remaining space, and column 3 sizes to the
        /// color picker and the "..." button. The section labels span all four columns.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(Display));
            this.chkAutoSize = new System.Windows.Forms.CheckBox();
            this.cbTabColorStyle = new System.Windows.Forms.ComboBox();
            this.rbWinLocationSeparate = new System.Windows.Forms.RadioButton();
            this.lblWindowLocation = new DevComponents.DotNetBar.LabelX();
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.checkBoxX2 = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.cbResolution = new System.Windows.Forms.ComboBox();
            this.cbMonitor = new System.Windows.Forms.ComboBox();
            this.rbWinLocationTab = new System.Windows.Forms.RadioButton();
            this.lblTabColor = new DevComponents.DotNetBar.LabelX();
            this.lblWindowSize = new DevComponents.DotNetBar.LabelX();
            this.cbTabColor = new DevComponents.DotNetBar.ColorPickerButton();
            this.btnCustomResolutions = new DevComponents.DotNetBar.ButtonX();
            this.checkBoxX4 = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.checkBoxX1 = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.tableLayoutPanel1.SuspendLayout();
            this.SuspendLayout();
            // chkAutoSize
            this.chkAutoSize.AutoSize = true;
            this.chkAutoSize.Dock = System.Windows.Forms.DockStyle.Fill;
            this.chkAutoSize.Location = new System.Drawing.Point(28, 127);
            this.chkAutoSize.Name = "chkAutoSize";
            this.chkAutoSize.Size = new System.Drawing.Size(167, 21);
            this.chkAutoSize.TabIndex = 5;
            this.chkAutoSize.Text = "Auto size";
            this.chkAutoSize.UseVisualStyleBackColor = true;
            this.chkAutoSize.CheckedChanged += new System.EventHandler(this.chkAutoSize_CheckedChanged);
            // cbTabColorStyle
            this.tableLayoutPanel1.SetColumnSpan(this.cbTabColorStyle, 2);
            this.cbTabColorStyle.Dock = System.Windows.Forms.DockStyle.Fill;
            this.cbTabColorStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbTabColorStyle.FormattingEnabled = true;
            this.cbTabColorStyle.Location = new System.Drawing.Point(28, 189);
            this.cbTabColorStyle.Name = "cbTabColorStyle";
            this.cbTabColorStyle.Size = new System.Drawing.Size(493, 21);
            this.cbTabColorStyle.TabIndex = 9;
            this.cbTabColorStyle.SelectedIndexChanged += new System.EventHandler(this.cbTabColorStyle_SelectedIndexChanged);
            // rbWinLocationSeparate
            this.rbWinLocationSeparate.AutoSize = true;
            this.rbWinLocationSeparate.Dock = System.Windows.Forms.DockStyle.Fill;
            this.rbWinLocationSeparate.Location = new System.Drawing.Point(28, 38);
            this.rbWinLocationSeparate.Name = "rbWinLocationSeparate";
            this.rbWinLocationSeparate.Size = new System.Drawing.Size(167, 21);
            this.rbWinLocationSeparate.TabIndex = 1;
            this.rbWinLocationSeparate.TabStop = true;
            this.rbWinLocationSeparate.Text = "Separate Window";
            this.rbWinLocationSeparate.UseVisualStyleBackColor = true;
            this.rbWinLocationSeparate.CheckedChanged += new System.EventHandler(this.rbWinLocationSeparate_CheckedChanged);
            // lblWindowLocation
            this.lblWindowLocation.BackgroundStyle.Class = "";
            this.lblWindowLocation.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.tableLayoutPanel1.SetColumnSpan(this.lblWindowLocation, 4);
            this.lblWindowLocation.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lblWindowLocation.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblWindowLocation.Location = new System.Drawing.Point(3, 3);
            this.lblWindowLocation.Name = "lblWindowLocation";
            this.lblWindowLocation.Size = new System.Drawing.Size(591, 29);
            this.lblWindowLocation.TabIndex = 0;
            this.lblWindowLocation.Text = "Window location";
            // tableLayoutPanel1
            this.tableLayoutPanel1.AutoScroll = true;
            this.tableLayoutPanel1.AutoSize = true;
            this.tableLayoutPanel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.tableLayoutPanel1.ColumnCount = 4;
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 25F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 173F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
            this.tableLayoutPanel1.Controls.Add(this.checkBoxX2, 0, 6);
            this.tableLayoutPanel1.Controls.Add(this.chkAutoSize, 1, 4);
            this.tableLayoutPanel1.Controls.Add(this.cbTabColorStyle, 1, 6);
            this.tableLayoutPanel1.Controls.Add(this.cbResolution, 2, 4);
            this.tableLayoutPanel1.Controls.Add(this.cbMonitor, 2, 1);
            this.tableLayoutPanel1.Controls.Add(this.rbWinLocationTab, 1, 2);
            this.tableLayoutPanel1.Controls.Add(this.rbWinLocationSeparate, 1, 1);
            this.tableLayoutPanel1.Controls.Add(this.lblWindowLocation, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.lblTabColor, 0, 5);
            this.tableLayoutPanel1.Controls.Add(this.lblWindowSize, 0, 3);
            this.tableLayoutPanel1.Controls.Add(this.cbTabColor, 3, 6);
            this.tableLayoutPanel1.Controls.Add(this.btnCustomResolutions, 3, 4);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxX4, 0, 1);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxX1, 0, 4);
            this.tableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel1.Location = new System.Drawing.Point(0, 0);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            this.tableLayoutPanel1.RowCount = 8;
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.tableLayoutPanel1.Size = new System.Drawing.Size(597, 287);
            this.tableLayoutPanel1.TabIndex = 0;
            // checkBoxX2
            this.checkBoxX2.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(192)))), ((int)(((byte)(128)))));
            this.checkBoxX2.BackgroundStyle.Class = "";
            this.checkBoxX2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.checkBoxX2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxX2.Location = new System.Drawing.Point(3, 189);
            this.checkBoxX2.Name = "checkBoxX2";
            this.checkBoxX2.Size = new System.Drawing.Size(19, 21);
            this.checkBoxX2.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2003;
            this.checkBoxX2.TabIndex = 16;
            this.checkBoxX2.Tag = "MultiEdit:TabColor;TabColorStyle";
            this.checkBoxX2.TextVisible = false;
            this.checkBoxX2.Visible = false;
            // cbResolution
            this.cbResolution.DisplayMember = "DisplayText";
            this.cbResolution.Dock = System.Windows.Forms.DockStyle.Fill;
            this.cbResolution.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbResolution.FormattingEnabled = true;
            this.cbResolution.Location = new System.Drawing.Point(201, 127);
            this.cbResolution.Name = "cbResolution";
            this.cbResolution.Size = new System.Drawing.Size(320, 21);
            this.cbResolution.TabIndex = 6;
            // cbMonitor
            this.tableLayoutPanel1.SetColumnSpan(this.cbMonitor, 2);
            this.cbMonitor.Dock = System.Windows.Forms.DockStyle.Fill;
            this.cbMonitor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbMonitor.FormattingEnabled = true;
            this.cbMonitor.Location = new System.Drawing.Point(201, 38);
            this.cbMonitor.Name = "cbMonitor";
            this.cbMonitor.Size = new System.Drawing.Size(393, 21);
            this.cbMonitor.TabIndex = 2;
            // rbWinLocationTab
            this.rbWinLocationTab.AutoSize = true;
            this.rbWinLocationTab.Dock = System.Windows.Forms.DockStyle.Fill;
            this.rbWinLocationTab.Location = new System.Drawing.Point(28, 65);
            this.rbWinLocationTab.Name = "rbWinLocationTab";
            this.rbWinLocationTab.Size = new System.Drawing.Size(167, 21);
            this.rbWinLocationTab.TabIndex = 3;
            this.rbWinLocationTab.TabStop = true;
            this.rbWinLocationTab.Text = "Tab View";
            this.rbWinLocationTab.UseVisualStyleBackColor = true;
            this.rbWinLocationTab.CheckedChanged += new System.EventHandler(this.rbWinLocationTab_CheckedChanged);
            // lblTabColor
            this.lblTabColor.BackgroundStyle.Class = "";
            this.lblTabColor.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.tableLayoutPanel1.SetColumnSpan(this.lblTabColor, 4);
            this.lblTabColor.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lblTabColor.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblTabColor.Location = new System.Drawing.Point(3, 154);
            this.lblTabColor.Name = "lblTabColor";
            this.lblTabColor.Size = new System.Drawing.Size(591, 29);
            this.lblTabColor.TabIndex = 8;
            this.lblTabColor.Text = "Tab color";
            // lblWindowSize
            this.lblWindowSize.BackgroundStyle.Class = "";
            this.lblWindowSize.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.tableLayoutPanel1.SetColumnSpan(this.lblWindowSize, 4);
            this.lblWindowSize.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lblWindowSize.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblWindowSize.Location = new System.Drawing.Point(3, 92);
            this.lblWindowSize.Name = "lblWindowSize";
            this.lblWindowSize.Size = new System.Drawing.Size(591, 29);
            this.lblWindowSize.TabIndex = 4;
            this.lblWindowSize.Text = "Window size";
            // cbTabColor
            this.cbTabColor.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.cbTabColor.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground;
            this.cbTabColor.Dock = System.Windows.Forms.DockStyle.Fill;
            this.cbTabColor.Image = ((System.Drawing.Image)(resources.GetObject("cbTabColor.Image")));
            this.cbTabColor.Location = new System.Drawing.Point(527, 189);
            this.cbTabColor.Name = "cbTabColor";
            this.cbTabColor.SelectedColorImageRectangle = new System.Drawing.Rectangle(2, 2, 12, 12);
            this.cbTabColor.Size = new System.Drawing.Size(67, 21);
            this.cbTabColor.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010;
            this.cbTabColor.TabIndex = 10;
            this.cbTabColor.ThemeAware = true;
            this.cbTabColor.SelectedColorChanged += new System.EventHandler(this.cbTabColor_SelectedColorChanged);
            // btnCustomResolutions
            this.btnCustomResolutions.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.btnCustomResolutions.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground;
            this.btnCustomResolutions.Dock = System.Windows.Forms.DockStyle.Fill;
            this.btnCustomResolutions.Location = new System.Drawing.Point(527, 127);
            this.btnCustomResolutions.Name = "btnCustomResolutions";
            this.btnCustomResolutions.Size = new System.Drawing.Size(67, 21);
            this.btnCustomResolutions.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2003;
            this.btnCustomResolutions.TabIndex = 7;
            this.btnCustomResolutions.Text = "...";
            this.btnCustomResolutions.Click += new System.EventHandler(this.btnCustomResolutions_Click);
            // checkBoxX4
            this.checkBoxX4.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(192)))), ((int)(((byte)(128)))));
            this.checkBoxX4.BackgroundStyle.Class = "";
            this.checkBoxX4.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.checkBoxX4.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxX4.Location = new System.Drawing.Point(3, 38);
            this.checkBoxX4.Name = "checkBoxX4";
            this.checkBoxX4.Size = new System.Drawing.Size(19, 21);
            this.checkBoxX4.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2003;
            this.checkBoxX4.TabIndex = 14;
            this.checkBoxX4.Tag = "MultiEdit:ConnectionPlace;Monitor";
            this.checkBoxX4.TextVisible = false;
            this.checkBoxX4.Visible = false;
            // checkBoxX1
            this.checkBoxX1.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(192)))), ((int)(((byte)(128)))));
            this.checkBoxX1.BackgroundStyle.Class = "";
            this.checkBoxX1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.checkBoxX1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxX1.Location = new System.Drawing.Point(3, 127);
            this.checkBoxX1.Name = "checkBoxX1";
            this.checkBoxX1.Size = new System.Drawing.Size(19, 21);
            this.checkBoxX1.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2003;
            this.checkBoxX1.TabIndex = 15;
            this.checkBoxX1.Tag = "MultiEdit:AutoSize;ResolutionX;ResolutionY";
            this.checkBoxX1.TextVisible = false;
            this.checkBoxX1.Visible = false;
            // Display
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            this.AutoScroll = true;
            this.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.Controls.Add(this.tableLayoutPanel1);
            this.Name = "Display";
            this.Size = new System.Drawing.Size(597, 287);
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }
	}
}
