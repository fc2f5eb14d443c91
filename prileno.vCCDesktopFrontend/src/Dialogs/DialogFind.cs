/*
 * Implements a find dialog that searches the topic tree views held in a navigation pane for a
 * text. Clicking Find locates the pane index of the currently selected panel. Find then asks
 * GetNextMenuItem for tree views one after another and lets each tree view search itself until a
 * node matches. GetNextMenuItem walks the pane's controls backward from the start index, wrapping
 * past zero. It uses m_EndFind so the start topic is visited a second time before the walk stops.
 * buttonFind_Click resets the shared state in m_StartTopic, m_ActiveFindTopic and m_EndFind before
 * each search.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Data;
using System.Windows.Forms;
using Common = prileno.vCCAPI.Common;
using Resources = prileno.vCCCommonLib.Configuration.GetResources;
using Config = prileno.vCCCommonLib.Configuration;
using DevComponents.DotNetBar;
using prileno.vCCDesktopFrontend.Controls;
using prileno.vCCCommonLib.Helper;

namespace prileno.vCCDesktopFrontend.Dialogs
{
	public class DialogFind : Form
	{
		private Button buttonFind;
		private Button buttonCancel;

        private System.ComponentModel.Container components = null;

		// Members controls
		private Label labelFindWhat;
		private TextBox textBoxFindWhat;
		private CheckBox checkBoxCaseSensitive;
		private TreeNode m_FirstNode;
		/// <summary>
		/// Index in m_NavPane.Controls of the panel that was selected when Find was clicked, or -1
		/// when no panel matched.
		/// </summary>
		private int m_StartTopic;
		/// <summary>
		/// Index of the panel being searched; -1 means the walk has not started, so the next
		/// GetNextMenuItem call returns the start panel.
		/// </summary>
		private int m_ActiveFindTopic;
		private CheckBox checkBoxFindInCurrentTopic;
		private RadioButton radioButtonUp;
		private GroupBox groupBoxDirection;
		private RadioButton radioButtonDown;
		/// <summary>
		/// Set once the backward walk has come round to m_StartTopic again; the following
		/// GetNextMenuItem call clears it and returns null, which ends the search loop.
		/// </summary>
		private bool m_EndFind;
        private NavigationPane m_NavPane;

	

		
		
		// Constructors destructors
		public DialogFind(NavigationPane navPane)
		{
			// The controls must exist before ReadResources and the event hookups below touch them.
			InitializeComponent();
            m_NavPane = navPane;
			m_StartTopic = -1;
			m_FirstNode = null;

			//Display icon
			this.Icon = prileno.vCCAPI.Resources.ResourcesAccessor.StandardImages.GetStandardIcon(prileno.vCCAPI.Resources.StandardImageTypes.MagnifyingGlass16);
			this.HelpButtonClicked  += new System.ComponentModel.CancelEventHandler(DialogFind_HelpButtonClicked);
            this.HelpRequested += new HelpEventHandler(DialogFind_HelpRequested);
            // Read resources
			this.ReadResources();
		}

        private void DialogFind_HelpRequested(object sender, HelpEventArgs hlpevent)
        {
            // F1 goes to the same handler as the caption help button, so both open the search help
            // topic.
            DialogFind_HelpButtonClicked(null, null);
        }

		
		// Message handlers
		private void DialogFind_HelpButtonClicked(object sender, System.ComponentModel.CancelEventArgs e)
		{
			HelpFileCaller.OpenHelpTopic((int)HelpTopics.HelpSearchTopic);
		}
		
		/// <summary>
		/// Helper function to read all resources
		/// </summary>
		private void ReadResources()
		{
            this.labelFindWhat.Text          = Resources.Res("DialogFind.FindWhat.Label.Text");
            this.checkBoxCaseSensitive.Text  = Resources.Res("DialogFind.MatchCase.Label.Text");
			this.checkBoxFindInCurrentTopic.Text = Resources.Res("DialogFind.InCurrentTopic.Label.Text");
            this.groupBoxDirection.Text      = Resources.Res("DialogFind.Find.Direction.Text");      
			this.radioButtonUp.Text          = Resources.Res("DialogFind.Find.Up.Text");
            this.radioButtonDown.Text        = Resources.Res("DialogFind.Find.Down.Text");
			
			this.buttonFind.Text             = Resources.Res("DialogFind.Find.Button.Text");
			// The Cancel caption comes from the shared standard strings, not from this dialog's
			// resource keys.
			this.buttonCancel.Text           = prileno.vCCAPI.Resources.ResourcesAccessor.StandardStrings.GetString(prileno.vCCAPI.Resources.StandardStringTypes.Cancel);

			this.Text                        = Resources.Res("DialogFind.Title.Text");
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			// Owned components are released only on an explicit Dispose; a finalizer call goes
			// straight to the base.
			if( disposing )
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(DialogFind));
            this.labelFindWhat = new System.Windows.Forms.Label();
            this.buttonFind = new System.Windows.Forms.Button();
            this.textBoxFindWhat = new System.Windows.Forms.TextBox();
            this.buttonCancel = new System.Windows.Forms.Button();
            this.checkBoxCaseSensitive = new System.Windows.Forms.CheckBox();
            this.checkBoxFindInCurrentTopic = new System.Windows.Forms.CheckBox();
            this.radioButtonUp = new System.Windows.Forms.RadioButton();
            this.groupBoxDirection = new System.Windows.Forms.GroupBox();
            this.radioButtonDown = new System.Windows.Forms.RadioButton();
            this.groupBoxDirection.SuspendLayout();
            this.SuspendLayout();
            // 
            // labelFindWhat
            // 
            resources.ApplyResources(this.labelFindWhat, "labelFindWhat");
            this.labelFindWhat.Name = "labelFindWhat";
            // 
            // buttonFind
            // 
            resources.ApplyResources(this.buttonFind, "buttonFind");
            this.buttonFind.Name = "buttonFind";
            this.buttonFind.Click += new System.EventHandler(this.buttonFind_Click);
            // 
            // textBoxFindWhat
            // 
            resources.ApplyResources(this.textBoxFindWhat, "textBoxFindWhat");
            this.textBoxFindWhat.Name = "textBoxFindWhat";
            this.textBoxFindWhat.TextChanged += new System.EventHandler(this.textBoxFindWhat_TextChanged);
            // 
            // buttonCancel
            // 
            this.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            resources.ApplyResources(this.buttonCancel, "buttonCancel");
            this.buttonCancel.Name = "buttonCancel";
            this.buttonCancel.Click += new System.EventHandler(this.buttonCancel_Click);
            // 
            // checkBoxCaseSensitive
            // 
            resources.ApplyResources(this.checkBoxCaseSensitive, "checkBoxCaseSensitive");
            this.checkBoxCaseSensitive.Name = "checkBoxCaseSensitive";
            // 
            // checkBoxFindInCurrentTopic
            // 
            resources.ApplyResources(this.checkBoxFindInCurrentTopic, "checkBoxFindInCurrentTopic");
            this.checkBoxFindInCurrentTopic.Name = "checkBoxFindInCurrentTopic";
            // 
            // radioButtonUp
            // 
            resources.ApplyResources(this.radioButtonUp, "radioButtonUp");
            this.radioButtonUp.Name = "radioButtonUp";
            // 
            // groupBoxDirection
            // 
            this.groupBoxDirection.Controls.Add(this.radioButtonDown);
            this.groupBoxDirection.Controls.Add(this.radioButtonUp);
            resources.ApplyResources(this.groupBoxDirection, "groupBoxDirection");
            this.groupBoxDirection.Name = "groupBoxDirection";
            this.groupBoxDirection.TabStop = false;
            // 
            // radioButtonDown
            // 
            this.radioButtonDown.Checked = true;
            resources.ApplyResources(this.radioButtonDown, "radioButtonDown");
            this.radioButtonDown.Name = "radioButtonDown";
            this.radioButtonDown.TabStop = true;
            // 
            // DialogFind
            // 
            this.AcceptButton = this.buttonFind;
            resources.ApplyResources(this, "$this");
            this.CancelButton = this.buttonCancel;
            this.Controls.Add(this.groupBoxDirection);
            this.Controls.Add(this.checkBoxFindInCurrentTopic);
            this.Controls.Add(this.checkBoxCaseSensitive);
            this.Controls.Add(this.buttonCancel);
            this.Controls.Add(this.textBoxFindWhat);
            this.Controls.Add(this.buttonFind);
            this.Controls.Add(this.labelFindWhat);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.HelpButton = true;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "DialogFind";
            this.ShowInTaskbar = false;
            this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide;
            this.groupBoxDirection.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();

		}
		#endregion
		
		private void buttonCancel_Click(object sender, System.EventArgs e)
		{
            this.Close();
		}

		private void buttonFind_Click(object sender, System.EventArgs e)
		{
            // The selected panel is matched by comparing child 0, which is the topic tree view of
            // each panel.
            m_StartTopic = -1;
            // Get number of menu items
            for (int i = 0; i < m_NavPane.Controls.Count; i++)
            {
                if (m_NavPane.Controls[i] is NavigationPanePanel && ((NavigationPanePanel)m_NavPane.Controls[i]).Controls[0] == m_NavPane.SelectedPanel.Controls[0])
                {
                    m_StartTopic = i;
                }
            }
            // When no panel matches, the search does nothing and shows no message.
            if (m_StartTopic == -1)
            {
                return;
            }

            m_FirstNode = ((TopicTreeViewControl)((NavigationPanePanel)m_NavPane.Controls[m_StartTopic]).Controls[0]).GetSelectedTreeNode();
			// Resetting to -1 makes the first GetNextMenuItem call return the start panel, and
			// clearing m_EndFind drops an end marker left over from an earlier search.
			m_ActiveFindTopic = -1;
			this.m_EndFind = false;
			this.Find(textBoxFindWhat.Text, checkBoxCaseSensitive.Checked);
		}
		/// <summary>
		/// Helper function, get next topic
		/// </summary>
		/// <returns>TopicTreeViewControl with searchable MenuItem</returns>
		private TopicTreeViewControl GetNextMenuItem()
		{
			// When m_EndFind true, no return Treeview
			if (m_EndFind)
			{
				// The marker is consumed here so the next search does not stop at once.
				m_EndFind = false;
				return null;
			}
			// In current-topic mode the walk never moves on, and every call returns the start
			// panel.
			if (checkBoxFindInCurrentTopic.Checked)
			{
				m_ActiveFindTopic = -1;
			}
            // Get number of menu items
            int numberOfItems = m_NavPane.Controls.Count;
			// When no topic is searched, go back to start
			if (m_ActiveFindTopic == -1)
			{
				m_ActiveFindTopic = m_StartTopic;
                return (TopicTreeViewControl)((NavigationPanePanel)m_NavPane.Controls[m_ActiveFindTopic]).Controls[0];
			}
			// Go to next topic, check for over flow
			m_ActiveFindTopic--;
			if (m_ActiveFindTopic == -1)
			{
				// Wraps from index 0 to the last control. For example, with 4 panels and a start
				// of 2, successive calls return 2, 1, 0, 3, 2 and then null.
				m_ActiveFindTopic = numberOfItems-1;
			}
			// When end is reached, set m_EndFind to true, to suppress an endless loop at the end
			if (m_ActiveFindTopic == m_StartTopic)
			{
				// The start panel is returned once more, so the part of it before the selected
				// node is searched as well.
				m_EndFind = true;
			}
			// Check whether we have found a valid item
			if (m_NavPane.Controls[m_ActiveFindTopic] is NavigationPanePanel)
			{
                return (TopicTreeViewControl)((NavigationPanePanel)m_NavPane.Controls[m_ActiveFindTopic]).Controls[0];
			}
            // Suppress endless loop when m_EndFind is set
			// Just go recursevly to the end
			if (m_EndFind)
			{
				return null;
			}
			// Controls that are not a NavigationPanePanel are skipped by recursing to the next
			// index.
			return GetNextMenuItem();
		}
		/// <summary>
		/// Do the search inside the treeview
		/// </summary>
		/// <param name="text">Search text</param>
		/// <param name="caseSensitive">Match case</param>
		/// <returns>True or false, whether a node is found</returns>
		private bool Find(string text, bool caseSensitive)
		{
			bool startScan = false;
			bool found = false;

			TopicTreeViewControl activeTreeView = GetNextMenuItem();

			if (checkBoxFindInCurrentTopic.Checked)
			{
				// Current-topic mode does not use the end marker; clearing it means bStartScanHere
				// depends only on startScan.
				m_EndFind = false;
			}
			// True searches downward and false searches upward; the same value is passed to every
			// tree view.
			bool bDirection = radioButtonDown.Checked;
			while (activeTreeView != null)
			{
				bool bStartScanHere = false;

				// Check for different conditions, from where the search has to start 
				if (m_ActiveFindTopic != m_StartTopic || m_EndFind || startScan)
				{
					// Only the first search of the start topic passes false. Every other topic,
					// the wrap-around revisit of the start topic and the second pass in
					// current-topic mode all pass true.
					bStartScanHere = true;
				}

				// Do the search
				TreeNode node = activeTreeView.FindInTreeView(text, caseSensitive, bDirection, bStartScanHere);
				// If its found...
				if (node != null)
				{
					found = true;
					node.EnsureVisible();
					// Switches the desktop to the topic that holds the match, then selects this
					// dialog again.
					Common.DesktopAccessor.DesktopInterface.ChangeTopic(activeTreeView.TopicType);
					this.Select();
					break;
				}
				// Get next node
				
				if (!checkBoxFindInCurrentTopic.Checked)
				{
					activeTreeView = GetNextMenuItem();
				}
				else
				{
					// No auto wrap, stop at end or start
					if (!startScan)
					{
						// In current-topic mode the same tree view gets at most two passes: the
						// first from the selection, and the second with bStartScanHere true.
						startScan = true;
					}
					else
					{
						activeTreeView  = null;
					}
				}
			}

			// This message is reached only after every tree view handed out has failed to match.
			if (!found)
			{
				// No text found
                MessageBox.Show(Resources.ResError("FindDialog.NotFound.Text"), prileno.vCCAPI.Resources.ResourcesAccessor.StandardStrings.GetString(prileno.vCCAPI.Resources.StandardStringTypes.DesktopApplicationName), MessageBoxButtons.OK, MessageBoxIcon.Information);
			}
			return found;
		}

		private void textBoxFindWhat_TextChanged(object sender, System.EventArgs e)
		{
			// Find is enabled only while the text box holds at least one character.
			if (textBoxFindWhat.Text.Length == 0)
			{
				buttonFind.Enabled = false;
			}
			else
			{
				buttonFind.Enabled = true;
			}
			
		}
	}
}
