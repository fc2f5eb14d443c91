/*
 * A user control that edits ICA connection settings: a color depth list, smart sizing and further
 * checkboxes that the designer keeps hidden and disabled. The Params setter copies a
 * ConnectionICAParams into the controls, and the getter writes the control states back into that
 * same instance and returns it. The constructor hooks LostFocus on every nested control, so each
 * focus loss reads Params and keeps the held object in step with the screen.
 */
using System;
using prileno.vRDCommonLib.Helper;
using prileno.vRDCommonLib.Params;

namespace prileno.vRDCommonLib.Controls.ConnectionProperties.ICA
{
    using System.Windows.Forms;

    public partial class Experience : UserControl
    {
        /// <summary>
        /// Holds the object last given to Params, or a fresh one; the getter changes this instance
        /// in place, so whoever set it sees the edits.
        /// </summary>
        private ConnectionICAParams m_Params;
        private bool m_MultiEdit;

        public Experience()
        {
            this.InitializeComponent();
            // Must follow InitializeComponent, because it sets texts on the controls created there
            // and fills the color depth list.
            this.LoadResources();
            m_Params = new ConnectionICAParams();

            this.RegisterFocusLostHandlers(Controls);
        }

        private void RegisterFocusLostHandlers(Control.ControlCollection controls)
        {
            foreach (Control ctrl in controls)
            {
                // Recursing first reaches the controls inside tableLayoutPanel1, which are not
                // direct children of this control.
                RegisterFocusLostHandlers(ctrl.Controls);
                ctrl.LostFocus += ValueChanged;
            }
        }

        private void ValueChanged(object sender, EventArgs e)
        {           
            // Read only so that the getter copies the current control states into m_Params.
            var val = Params;
        }

        private void LoadResources()
        {
            lblAppearance.Text = Properties.Resources.ConnectionProperties_LabelAppearance_Text;
            lblAllow.Text = Properties.Resources.ConnectionProperties_LabelAllowTheFollowing_Text;

            lblColorDepth.Text = Properties.Resources.ConnectionProperties_LabelColorDepth_Text;

            m_cbCompression.Text = Properties.Resources.ConnectionICAProperties_CheckBoxCompression_Text;
            m_cbBitmapCaching.Text = Properties.Resources.ConnectionICAProperties_CheckBoxBitmapCaching_Text;
            m_cbQueue.Text = Properties.Resources.ConnectionICAProperties_CheckBoxQueue_Text;
            m_cbSessionReliability.Text = Properties.Resources.ConnectionICAProperties_CheckBoxSessionReliability_Text;

            // The item order is the mapping used by the casts in Params: index 2, the 16-bit
            // entry, becomes (ICAColorDepth)2.
            m_cbColorDepth.Items.Clear();
            m_cbColorDepth.Items.Add(Properties.Resources.ConnectionICAProperties_ColorDepth_16_Text);
            m_cbColorDepth.Items.Add(Properties.Resources.ConnectionICAProperties_ColorDepth_256_Text);
            m_cbColorDepth.Items.Add(Properties.Resources.ConnectionICAProperties_ColorDepth_16Bit_Text);
            m_cbColorDepth.Items.Add(Properties.Resources.ConnectionICAProperties_ColorDepth_24Bit_Text);

            m_cbSmartSizing.Text = Properties.Resources.ConnectionRDPProperties_CheckBoxSmartSizing_Text;
        }

        public ConnectionICAParams Params
        {
            get
            {
                m_Params.Compression = m_cbCompression.Checked;
                m_Params.BitmapCaching = m_cbBitmapCaching.Checked;
                m_Params.Queue = m_cbQueue.Checked;
                m_Params.SessionReliability = m_cbSessionReliability.Checked;

                // With no selection, SelectedIndex is -1 and that value is cast as is.
                m_Params.ColorDepth = (ICAColorDepth)m_cbColorDepth.SelectedIndex;

                m_Params.SmartSizing = m_cbSmartSizing.Checked;

                return m_Params;
            }
            set
            {
                // Stores the reference itself; a null value throws on the next line.
                m_Params = value;

                m_cbSmartSizing.Checked = value.SmartSizing;

                m_cbCompression.Checked = value.Compression;
                m_cbBitmapCaching.Checked = value.BitmapCaching;
                m_cbQueue.Checked = value.Queue;
                m_cbSessionReliability.Checked = value.SessionReliability;

                // ComboBox rejects indexes outside -1 to 3 with ArgumentOutOfRangeException.
                m_cbColorDepth.SelectedIndex = (int)value.ColorDepth;
            }
        }        
    }
}
