/*
 * Dialog that edits the user's personal connection profile: connection settings read from and
 * saved to the user's preferences. The properties control runs in profile mode. OK stores the
 * edited settings under vRD_PersonalProfile as a user-specific preference, and Cancel writes
 * nothing.
 */
using System.Windows.Forms;
using prileno.vCCCommonLib.Database;
using prileno.vCCCommonLib.Factory.Preferences;
using prileno.vRDCommonLib.Controls;
using prileno.vRDCommonLib.Params;
using prileno.vRDControls.Properties;

namespace prileno.vRDControls.Dialogs
{
    /// <summary>
    /// Edits the personal connection profile of the user: connection settings kept with the
    /// user's preferences.
    /// </summary>
    public class PersonalProfilesDialog : Form
    {
        private readonly ConnectionPropertiesControl m_ConnectionPropertiesControl = new ConnectionPropertiesControl { Dock = DockStyle.Fill };

        public PersonalProfilesDialog()
        {
            Text = Resources.ProfilesDialog_Title;
            Width = 700;
            Height = 550;
            StartPosition = FormStartPosition.CenterParent;
            Label info = new Label { Text = Resources.ProfilesDialog_Info_Label, Dock = DockStyle.Top, AutoSize = true };
            FlowLayoutPanel buttons = new FlowLayoutPanel { Dock = DockStyle.Bottom, FlowDirection = FlowDirection.RightToLeft, AutoSize = true };
            Button ok = new Button { Text = "OK", DialogResult = DialogResult.OK };
            Button cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel };
            buttons.Controls.AddRange(new Control[] { cancel, ok });
            // The fill control is added first, so the top label and the bottom buttons are docked
            // before it and it takes the space left over.
            Controls.Add(m_ConnectionPropertiesControl);
            Controls.Add(info);
            Controls.Add(buttons);
            AcceptButton = ok;
            CancelButton = cancel;

            m_ConnectionPropertiesControl.Modify = true;
            m_ConnectionPropertiesControl.ProfileMode = true;
            ConnectionParams profile = (ConnectionParams)GetPreferences.GetValueAsObject(PreferencesTypes.vRD_PersonalProfile, typeof(ConnectionParams), false);
            // When no profile is stored, the read yields null and editing starts from new
            // settings.
            m_ConnectionPropertiesControl.ConnectionParams = profile ?? new ConnectionParams();
            ok.Click += delegate
            {
                // Saves the object the control holds when OK is clicked; Enter reaches this
                // handler through AcceptButton.
                ConfigDb.SaveConfigurationValue(PreferencesTypes.vRD_PersonalProfile, m_ConnectionPropertiesControl.ConnectionParams, typeof(ConnectionParams), PreferencesPageTypes.UserSpecificPreferences);
            };
        }
    }
}
