/*
 * Edits the VNC experience settings of a connection: view-only mode, auto-size mode, 8-bit color,
 * custom and JPEG compression levels, and a DSM key file. The Params setter copies a
 * ConnectionVNCParams into the controls, and the getter writes the controls back into that same
 * instance. Lost-focus handlers on every nested control call the getter, so the held object
 * follows the form. Each compression checkbox and the DSM checkbox enable or disable their own
 * group of controls.
 */
using System;
using System.Windows.Forms;
using prileno.vRDCommonLib.Helper;
using prileno.vRDCommonLib.Params;
using prileno.vRDCommonLib.Properties;

namespace prileno.vRDCommonLib.Controls.ConnectionProperties.VNC
{
	public partial class Experience : UserControl
	{
		/// <summary>
		/// The setter replaces this instance and the getter overwrites its fields in place, so a
		/// caller holding it sees later edits.
		/// </summary>
		ConnectionVNCParams m_Params;
		bool m_MultiEdit;

		/// <summary>
		/// Constructor.
		/// </summary>
		public Experience()
		{
			// LoadResources fills and wires designer controls, so it must run after
			// InitializeComponent; the default m_Params lets the getter work before any setter
			// call.
			InitializeComponent();
			LoadResources();

			m_Params = new ConnectionVNCParams();

			RegisterFocusLostHandlers(Controls);
		}

		#region Property
		/// <summary>
		/// Get and set GUI parameters.
		/// </summary>
		public ConnectionVNCParams Params
		{
			get
			{
				m_Params.ViewOnly = chkViewOnly.Checked;
				// The index follows the order in which LoadResources adds the items (0
				// FreeAutoSize, 1 AspectAutoSize, 2 NoAutoSize); with nothing selected, -1 is cast
				// into the enum.
				m_Params.AutoSizeMode = (VNCAutoSizeMode)cbAutoSizeMode.SelectedIndex;
				m_Params.CustomCompression = chkCustomCompression.Checked;
				m_Params.CustomCompressionValue = tbCustomCompression.Value;
				m_Params.JPEGCompression = chkJpegQuality.Checked;
				m_Params.JPEGCompressionValue = tbJpegCompression.Value;
				m_Params.Enable8BitColor = chk8BitColorMode.Checked;
				m_Params.DSMKeyPath = txtEncryptionKeyPath.Text;
				// Only File or Disabled comes out of here, and the key path is stored even when
				// encryption is off.
				m_Params.DSMKeyStorage = chkDsmEncryption.Checked ? VNCDSMKeyStorage.File : VNCDSMKeyStorage.Disabled;

				return m_Params;
			}

			set
			{
				m_Params = value;

				chkViewOnly.Checked = value.ViewOnly;
				// The enum value is used as an index, so it must be 0 to 2 or ComboBox throws.
				cbAutoSizeMode.SelectedIndex = (int)value.AutoSizeMode;
				chkCustomCompression.Checked = value.CustomCompression;
				// CheckedChanged fires only when the state actually changes, so the enabled state
				// is refreshed directly in case the checkbox already held this value.
				SwitchCustomCompressionEnabledState();
				// TrackBar throws for values outside its range: 1 to 9 here, 0 to 9 for the JPEG
				// slider.
				tbCustomCompression.Value = value.CustomCompressionValue;
				chkJpegQuality.Checked = value.JPEGCompression;
				SwitchJpegCompressionEnabledState();
				tbJpegCompression.Value = value.JPEGCompressionValue;
				chk8BitColorMode.Checked = value.Enable8BitColor;
				// Any storage other than File leaves the box unchecked, so reading Params back
				// turns it into Disabled.
				chkDsmEncryption.Checked = value.DSMKeyStorage == VNCDSMKeyStorage.File ? true : false;
				txtEncryptionKeyPath.Text = value.DSMKeyPath;
				SwitchDsmEncryptionEnabledState();
			}
		}
		#endregion

		#region EventHandler
		private void tbJpegCompression_ValueChanged(object sender, EventArgs e)
		{
			toolTip1.SetToolTip(tbJpegCompression, tbJpegCompression.Value.ToString());
		}

		private void tbCustomCompression_ValueChanged(object sender, EventArgs e)
		{
			toolTip2.SetToolTip(tbCustomCompression, tbCustomCompression.Value.ToString());
		}

		private void chkCustomCompression_CheckedChanged(object sender, EventArgs e)
		{
			SwitchCustomCompressionEnabledState();
		}

		private void chkJpegCompression_CheckedChanged(object sender, EventArgs e)
		{
			SwitchJpegCompressionEnabledState();
		}

		private void btnBrowseEncryptionKey_Click(object sender, EventArgs e)
		{
			using (OpenFileDialog fileDialog = new OpenFileDialog())
			{
				fileDialog.RestoreDirectory = true;
				fileDialog.Filter = "RC4 key files (*.key)|*.key|All files (*.*)|*.*";
				// Cancel or an empty name leaves the current path untouched; RestoreDirectory puts
				// the working directory back after the dialog closes.
				if (fileDialog.ShowDialog() == DialogResult.OK && fileDialog.FileName != string.Empty)
				{
					txtEncryptionKeyPath.Text = fileDialog.FileName;
				}
			}
		}

		private void chkDsmEncryption_CheckedChanged(object sender, EventArgs e)
		{
			SwitchDsmEncryptionEnabledState();
		}

		public bool MultiEdit
		{
			get
			{
				return m_MultiEdit;
			}

			set
			{
				m_MultiEdit = value;
				// Only the true branch calls the helper; false just narrows the first column from
				// 25 to 15.
				if (m_MultiEdit)
				{
					this.tableLayoutPanel1.ColumnStyles[0].Width = 25;
					MultiEditHelper.SetMultiEditCheckBoxes(this, m_MultiEdit);
				}
				else
				{
					this.tableLayoutPanel1.ColumnStyles[0].Width = 15;
				}
			}
		}
		#endregion

		#region Method
		/// <summary>
		/// Recurses into the children before hooking the control itself, so every control at any
		/// depth gets the handler.
		/// </summary>
		private void RegisterFocusLostHandlers(Control.ControlCollection controls)
		{
			foreach (Control control in controls)
			{
				RegisterFocusLostHandlers(control.Controls);
				control.LostFocus += new System.EventHandler(ValueChanged);
			}
		}

		/// <summary>
		/// Reading Params copies the controls into m_Params, so the held object is current after
		/// each loss of focus.
		/// </summary>
		void ValueChanged(object sender, EventArgs e)
		{
			// Update our Params Object - (CR35106)
			ConnectionVNCParams f = this.Params;
		}

		/// <summary>
		/// Load display resources according to current culture.
		/// </summary>
		void LoadResources()
		{
			// Appearance
			lblAppearance.Text = Resources.ConnectionProperties_LabelAppearance_Text;
			lblCompressionAndQuality.Text = Resources.ConnectionVNCProperties_LabelCompressionAndQuality_Text;
			chkViewOnly.Text = Resources.ConnectionVNCProperties_CheckBoxViewOnly_Text;
			lblAutoSizeMode.Text = Resources.ConnectionVNCProperties_AutoSizeMode_Text;
			cbAutoSizeMode.Items.Clear();
			cbAutoSizeMode.Items.Add(Resources.ConnectionVNCProperties_AutoSizeMode_FreeAutoSize_Text);
			cbAutoSizeMode.Items.Add(Resources.ConnectionVNCProperties_AutoSizeMode_AspectAutoSize_Text);
			cbAutoSizeMode.Items.Add(Resources.ConnectionVNCProperties_AutoSizeMode_NoAutoSize_Text);
			chkCustomCompression.Text = Resources.ConnectionVNCProperties_CheckBoxCustomCompression_Text;
			chkJpegQuality.Text = Resources.ConnectionVNCProperties_CheckBoxJPEGCompression_Text;
			chk8BitColorMode.Text = Resources.ConnectionVNCProperties_CheckBox8BitColor_Text;
			// The range labels are taken from the sliders themselves, e.g. 1 and 9 for custom
			// compression.
			lblCustomCompressionMin.Text = tbCustomCompression.Minimum.ToString();
			lblCustomCompressionMax.Text = tbCustomCompression.Maximum.ToString();
			lblJpegCompressionMin.Text = tbJpegCompression.Minimum.ToString();
			lblJpegCompressionMax.Text = tbJpegCompression.Maximum.ToString();

			// Encryption
			chkDsmEncryption.Text = Resources.ConnectionVNCProperties_CheckboxDsmEncryptionEnabled_Text;
			lblEncryption.Text = Resources.ConnectionVNCProperties_UltraVNCEncryption_Text;
			lblEncryptionKeyPath.Text = Resources.ConnectionVNCProperties_KeyPath_Text;

			tbCustomCompression.ValueChanged += new System.EventHandler(this.tbCustomCompression_ValueChanged);
			// Called directly with null arguments so the tooltip shows the starting value before
			// any change.
			this.tbCustomCompression_ValueChanged(null, null);

			tbJpegCompression.ValueChanged += new System.EventHandler(this.tbJpegCompression_ValueChanged);
			this.tbJpegCompression_ValueChanged(null, null);
		}

		private void SwitchCustomCompressionEnabledState()
		{
			tbCustomCompression.Enabled = chkCustomCompression.Checked;
			lblCustomCompressionMax.Enabled = chkCustomCompression.Checked;
			lblCustomCompressionMin.Enabled = chkCustomCompression.Checked;
		}

		private void SwitchJpegCompressionEnabledState()
		{
			tbJpegCompression.Enabled = chkJpegQuality.Checked;
			lblJpegCompressionMax.Enabled = chkJpegQuality.Checked;
			lblJpegCompressionMin.Enabled = chkJpegQuality.Checked;
		}

		private void SwitchDsmEncryptionEnabledState()
		{
			lblEncryptionKeyPath.Enabled = chkDsmEncryption.Checked;
			txtEncryptionKeyPath.Enabled = chkDsmEncryption.Checked;
			btnBrowseEncryptionKey.Enabled = chkDsmEncryption.Checked;
		}
		#endregion
	}
}
