using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using prileno.vCCAPI.Resources;
using prileno.vCCCommonLib.Configuration;

namespace prileno.vCCCommonLib.Dialogs
{
    /// <summary>
    /// Shows the progress of a background worker: a title, the current step with its percentage
    /// and a list of detail entries. Cancel asks the worker to stop.
    /// </summary>
    public class DialogProgessInfo : Form
    {
        private Label labelStatus;
        private ProgressBar progressBar;
        private ListBox listBoxDetails;
        private Button buttonCancel;

        public DialogProgessInfo()
        {
            ClientSize = new Size(420, 110);
            StartPosition = FormStartPosition.CenterParent;
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MinimizeBox = false;
            MaximizeBox = false;

            labelStatus = new Label { Location = new Point(12, 12), Size = new Size(396, 20) };
            progressBar = new ProgressBar { Location = new Point(12, 38), Size = new Size(396, 20) };
            buttonCancel = new Button { Text = ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Cancel), Location = new Point(333, 72) };
            listBoxDetails = new ListBox { Location = new Point(12, 110), Size = new Size(396, 150), Visible = false };
            buttonCancel.Click += buttonCancel_Click;
            Controls.AddRange(new Control[] { labelStatus, progressBar, buttonCancel, listBoxDetails });
        }

        /// <summary>
        /// Worker that is asked to cancel when the user presses Cancel.
        /// </summary>
        public BackgroundWorker AssignedBackgroundWorker { get; set; }

        public string Title
        {
            get { return Text; }
            set { Text = value; }
        }

        /// <summary>
        /// Shows the list of detail entries below the progress.
        /// </summary>
        public void ShowDetails()
        {
            listBoxDetails.Visible = true;
            ClientSize = new Size(420, 272);
        }

        public void UpdateProgess(string text, int percentage)
        {
            labelStatus.Text = text;
            progressBar.Value = Math.Max(progressBar.Minimum, Math.Min(progressBar.Maximum, percentage));
        }

        public void AddProgessItem(string text, ProgressInfoType type)
        {
            listBoxDetails.Items.Add(type + ": " + text);
            listBoxDetails.TopIndex = listBoxDetails.Items.Count - 1;
        }

        private void buttonCancel_Click(object sender, EventArgs e)
        {
            if (AssignedBackgroundWorker != null && AssignedBackgroundWorker.WorkerSupportsCancellation)
            {
                AssignedBackgroundWorker.CancelAsync();
            }
            else
            {
                Close();
            }
        }
    }

    /// <summary>
    /// Result of one item of a background run, reported to the progress dialog.
    /// </summary>
    public class StatusItem
    {
        public string ItemText { get; set; } = string.Empty;
        public ProgressInfoType ItemStatus { get; set; }
    }
}
