/*
 * Hosts a sequence of user-control pages in a fixed-size wizard dialog with Back, Next/Finish and
 * Cancel buttons and an optional navigation list. Callers add pages with AddDetailUserControl,
 * which records each page's position under an int or string key. They can hide pages with
 * SetPageVisibleState, then call ShowWizard. The active index m_ActiveControl and the hidden-page
 * set m_HiddenPages are shared by every navigation path: the buttons, navigation clicks and
 * SetActivePage change the index, ShowDetailControl displays that page, and SetButtons recomputes
 * Back and the Next/Finish caption. Pages opt into extra callbacks, such as validation before
 * advancing and a veto on closing, through the wizard interfaces they implement.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using prileno.vCCAPI.Resources;
using prileno.vCCAPI.Wizard;
using prileno.vCCCommonLib.ExceptionHandler;
using prileno.vCCCommonLib.Helper;

namespace prileno.vCCCommonLib.Dialogs
{
    /// <summary>
    /// Pages stay inside panelDetailSmall for the dialog's whole life and are switched only by
    /// toggling Visible, so each page keeps its state when the user moves back and forth.
    /// </summary>
    public class DialogWizardTemplate : System.Windows.Forms.Form, IDialogWizardTemplate
    {
        public System.Windows.Forms.Button buttonNext;
        public System.Windows.Forms.Button buttonBack;
        private System.Windows.Forms.Panel panel1;
        public System.Windows.Forms.Button buttonCancel;
        private System.Windows.Forms.Panel panelDetails;
        private System.Windows.Forms.Panel panelDetailHeader;
        private System.Windows.Forms.Panel panelImageWelcome;
        private System.Windows.Forms.Panel panelNavigation;
        private System.Windows.Forms.PictureBox pictureBox1;
        private System.Windows.Forms.PictureBox pictureBoxSmallWelcome;
        private System.Windows.Forms.PictureBox pictureBoxHeader;
        private System.ComponentModel.Container components = null;

        /// <summary>
        /// Pages in the order they were added; a page's position here is its index everywhere else,
        /// including navigation item Tags and hidden-page keys. The list stays null until the first
        /// page is added, so ShowWizard needs at least one page.
        /// </summary>
        private List<Control> m_DetailControls;
        /// <summary>
        /// Set of hidden page indexes; only the presence of a key matters and the stored value is a
        /// placeholder. Looking up a missing key returns null, which the navigation loops read as
        /// not hidden.
        /// </summary>
        private Hashtable m_HiddenPages = new Hashtable();
        private Panel panelDetailSmall;
        private Label labelHeaderDescription;
        private Label labelHeaderTitle;
        /// <summary>
        /// Index of the page currently shown; before ShowWizard it is the page shown first.
        /// </summary>
        private int m_ActiveControl = 0;
        /// <summary>
        /// Maps a caller's int key to the page index, which is the key count at insertion time,
        /// e.g. the third page added gets index 2.
        /// </summary>
        private Dictionary<int, int> m_KeyList = new Dictionary<int, int>();
        /// <summary>
        /// Maps a caller's string key to a page index; the string overload of AddDetailUserControl
        /// also adds an int entry for the same page.
        /// </summary>
        private Dictionary<string, int> m_KeyList2 = new Dictionary<string, int>();
        /// <summary>
        /// Topic opened by both the title-bar help button and F1.
        /// </summary>
        private int m_HelpTopicId = 0;

        /// <summary>
        /// When true, closing without an OK result first asks the user to confirm.
        /// </summary>
        private bool m_AskWhenCancel = false;

        #region Properties

        /// <summary>
        /// One image serves both the header of normal pages and the side panel of welcome pages.
        /// </summary>
        public System.Drawing.Image Image
        {
            set
            {
                pictureBoxHeader.Image = value;
                pictureBoxSmallWelcome.Image = value;
            }
        }
        /// <summary>
        /// Must be set before ShowWizard, which displays this page first; the value is not
        /// range-checked.
        /// </summary>
        public int StartControlIndex
        {
            set
            {
                m_ActiveControl = value;
            }
        }

        public bool AskWhenCancelPressed
        {
            set
            {
                m_AskWhenCancel = value;
            }
        }

        /// <summary>
        /// The form width is set to 686 (168 + 518) for either value.
        /// </summary>
        public bool ShowNavigationControl
        {
            set
            {
                panelNavigation.Visible = value;
                this.Width = 168 + 518;
            }
        }
        public string Title
        {
            set
            {
                this.Text = value;
            }
        }
        public string HeaderTitleText
        {
            set
            {
                labelHeaderTitle.Text = value;
            }
        }
        public string HeaderDescriptionText
        {
            set
            {
                labelHeaderDescription.Text = value;
            }
        }

        public int HelpTopicId
        {
            set
            {
                m_HelpTopicId = value;
            }
        }

        internal Panel panel2;
        internal Panel panTrennlinieOben;

        private bool m_modernStyle;
        private DevComponents.DotNetBar.ItemPanel itemPanel1;
        public System.Windows.Forms.Button buttonCustom2;
        public System.Windows.Forms.Button buttonCustom1;

        /// <summary>
        /// True gives both separator panels a flat 2-pixel light line and removes the header
        /// picture border; false restores the designer's 4-pixel 3D borders.
        /// </summary>
        public bool ModernStyle
        {
            get
            {
                return m_modernStyle;
            }
            set
            {
                m_modernStyle = value;
                if (value)
                {
                    panTrennlinieOben.BorderStyle = BorderStyle.None;
                    panTrennlinieOben.Height = 2;
                    panTrennlinieOben.BackColor = System.Drawing.SystemColors.ControlLight;

                    panel2.BorderStyle = BorderStyle.None;
                    panel2.Height = 2;
                    panel2.BackColor = System.Drawing.SystemColors.ControlLight;

                    pictureBoxHeader.BorderStyle = BorderStyle.None;
                }
                else
                {
                    panTrennlinieOben.BorderStyle = BorderStyle.Fixed3D;
                    panTrennlinieOben.Height = 4;
                    panTrennlinieOben.BackColor = System.Drawing.SystemColors.Window;

                    panel2.BorderStyle = BorderStyle.Fixed3D;
                    panel2.Height = 4;
                    panel2.BackColor = System.Drawing.SystemColors.Window;

                    pictureBoxHeader.BorderStyle = BorderStyle.FixedSingle;
                }
            }

            #endregion

        }

        public DialogWizardTemplate()
        {
            //
            // Required for Windows Form Designer support
            //
            InitializeComponent();
            // F1 and the title-bar help button both end in the same handler.
            this.HelpButtonClicked += new System.ComponentModel.CancelEventHandler(DialogWizardTemplate_HelpButtonClicked);
            this.HelpRequested += new HelpEventHandler(DialogWizardTemplate_HelpRequested);
            this.FormClosing += new FormClosingEventHandler(DialogWizardTemplate_FormClosing);

            // itemPanel1 is built in InitializeComponent without a parent; it is attached to the
            // navigation panel here, which starts hidden until ShowNavigationControl is set.
            itemPanel1.ItemClick += new EventHandler(itemPanel1_ItemClick);
            panelNavigation.Controls.Add(itemPanel1);
            panelNavigation.Visible = false;
        }

        /// <summary>
        /// Each item's Tag holds its page index, set in SetItemPanelControls, so a click jumps
        /// straight to that page.
        /// </summary>
        private void itemPanel1_ItemClick(object sender, EventArgs e)
        {
            if (sender is DevComponents.DotNetBar.ButtonItem)
            {
                SetActivePage((int)((DevComponents.DotNetBar.ButtonItem)sender).Tag);
                SetButtons();
            }
        }
        private void DialogWizardTemplate_HelpRequested(object sender, HelpEventArgs hlpevent)
        {
            // Passing null arguments is why the button handler checks e before cancelling.
            DialogWizardTemplate_HelpButtonClicked(null, null);
        }

        private void DialogWizardTemplate_HelpButtonClicked(object sender, System.ComponentModel.CancelEventArgs e)
        {
            HelpFileCaller.OpenHelpTopic(m_HelpTopicId);

            // Cancelling HelpButtonClicked stops Windows Forms from entering its context-help mode
            // after the topic has been opened.
            if (e != null)
                e.Cancel = true;
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // Page controls are disposed here and the list is dropped, so pages passed to
            // AddDetailUserControl cannot be reused after the wizard is disposed.
            if (disposing)
            {
                if (m_HiddenPages != null)
                {
                    m_HiddenPages.Clear();
                    m_HiddenPages = null;
                }
                if (m_DetailControls != null)
                {
                    foreach (Control control in m_DetailControls)
                        control.Dispose();
                    m_DetailControls = null;
                }

                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(DialogWizardTemplate));
            this.panel1 = new System.Windows.Forms.Panel();
            this.buttonBack = new System.Windows.Forms.Button();
            this.buttonNext = new System.Windows.Forms.Button();
            this.buttonCancel = new System.Windows.Forms.Button();
            this.panelDetails = new System.Windows.Forms.Panel();
            this.panelDetailSmall = new System.Windows.Forms.Panel();
            this.panelImageWelcome = new System.Windows.Forms.Panel();
            this.pictureBoxSmallWelcome = new System.Windows.Forms.PictureBox();
            this.pictureBox1 = new System.Windows.Forms.PictureBox();
            this.panelNavigation = new System.Windows.Forms.Panel();
            this.panel2 = new System.Windows.Forms.Panel();
            this.panelDetailHeader = new System.Windows.Forms.Panel();
            this.panTrennlinieOben = new System.Windows.Forms.Panel();
            this.labelHeaderDescription = new System.Windows.Forms.Label();
            this.labelHeaderTitle = new System.Windows.Forms.Label();
            this.pictureBoxHeader = new System.Windows.Forms.PictureBox();
            this.itemPanel1 = new DevComponents.DotNetBar.ItemPanel();
            this.buttonCustom1 = new System.Windows.Forms.Button();
            this.buttonCustom2 = new System.Windows.Forms.Button();
            this.panel1.SuspendLayout();
            this.panelDetails.SuspendLayout();
            this.panelImageWelcome.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxSmallWelcome)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).BeginInit();
            this.panelDetailHeader.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxHeader)).BeginInit();
            this.SuspendLayout();
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.buttonCustom2);
            this.panel1.Controls.Add(this.buttonCustom1);
            this.panel1.Controls.Add(this.buttonBack);
            this.panel1.Controls.Add(this.buttonNext);
            this.panel1.Controls.Add(this.buttonCancel);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.panel1.Location = new System.Drawing.Point(0, 333);
            this.panel1.Name = "panel1";
            this.panel1.Padding = new System.Windows.Forms.Padding(8);
            this.panel1.Size = new System.Drawing.Size(528, 40);
            this.panel1.TabIndex = 1;
            // 
            // buttonBack
            // 
            this.buttonBack.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.buttonBack.Location = new System.Drawing.Point(278, 9);
            this.buttonBack.Name = "buttonBack";
            this.buttonBack.Size = new System.Drawing.Size(75, 23);
            this.buttonBack.TabIndex = 0;
            this.buttonBack.Text = "<  Back";
            this.buttonBack.Click += new System.EventHandler(this.buttonBack_Click);
            // 
            // buttonNext
            // 
            this.buttonNext.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.buttonNext.Location = new System.Drawing.Point(352, 9);
            this.buttonNext.Name = "buttonNext";
            this.buttonNext.Size = new System.Drawing.Size(75, 23);
            this.buttonNext.TabIndex = 1;
            this.buttonNext.Text = "Next  >";
            this.buttonNext.Click += new System.EventHandler(this.buttonNext_Click);
            // 
            // buttonCancel
            // 
            this.buttonCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.buttonCancel.Location = new System.Drawing.Point(444, 9);
            this.buttonCancel.Name = "buttonCancel";
            this.buttonCancel.Size = new System.Drawing.Size(75, 23);
            this.buttonCancel.TabIndex = 2;
            this.buttonCancel.Text = "Cancel";
            this.buttonCancel.Click += new System.EventHandler(this.buttonCancel_Click);
            // 
            // panelDetails
            // 
            this.panelDetails.Controls.Add(this.panelDetailSmall);
            this.panelDetails.Controls.Add(this.panelImageWelcome);
            this.panelDetails.Controls.Add(this.panelNavigation);
            this.panelDetails.Controls.Add(this.panel2);
            this.panelDetails.Controls.Add(this.panelDetailHeader);
            this.panelDetails.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panelDetails.Location = new System.Drawing.Point(0, 0);
            this.panelDetails.Name = "panelDetails";
            this.panelDetails.Size = new System.Drawing.Size(528, 333);
            this.panelDetails.TabIndex = 1;
            // 
            // panelDetailSmall
            // 
            this.panelDetailSmall.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panelDetailSmall.Location = new System.Drawing.Point(304, 64);
            this.panelDetailSmall.Name = "panelDetailSmall";
            this.panelDetailSmall.Size = new System.Drawing.Size(224, 265);
            this.panelDetailSmall.TabIndex = 0;
            // 
            // panelImageWelcome
            // 
            this.panelImageWelcome.Controls.Add(this.pictureBoxSmallWelcome);
            this.panelImageWelcome.Controls.Add(this.pictureBox1);
            this.panelImageWelcome.Dock = System.Windows.Forms.DockStyle.Left;
            this.panelImageWelcome.Location = new System.Drawing.Point(152, 64);
            this.panelImageWelcome.Name = "panelImageWelcome";
            this.panelImageWelcome.Size = new System.Drawing.Size(152, 265);
            this.panelImageWelcome.TabIndex = 2;
            // 
            // pictureBoxSmallWelcome
            // 
            this.pictureBoxSmallWelcome.BackColor = System.Drawing.Color.WhiteSmoke;
            this.pictureBoxSmallWelcome.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.pictureBoxSmallWelcome.Location = new System.Drawing.Point(96, 8);
            this.pictureBoxSmallWelcome.Name = "pictureBoxSmallWelcome";
            this.pictureBoxSmallWelcome.Size = new System.Drawing.Size(48, 48);
            this.pictureBoxSmallWelcome.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage;
            this.pictureBoxSmallWelcome.TabIndex = 4;
            this.pictureBoxSmallWelcome.TabStop = false;
            // 
            // pictureBox1
            // 
            this.pictureBox1.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("pictureBox1.BackgroundImage")));
            this.pictureBox1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pictureBox1.Location = new System.Drawing.Point(0, 0);
            this.pictureBox1.Name = "pictureBox1";
            this.pictureBox1.Size = new System.Drawing.Size(152, 265);
            this.pictureBox1.TabIndex = 1;
            this.pictureBox1.TabStop = false;
            // 
            // panelNavigation
            // 
            this.panelNavigation.Dock = System.Windows.Forms.DockStyle.Left;
            this.panelNavigation.Location = new System.Drawing.Point(0, 64);
            this.panelNavigation.Name = "panelNavigation";
            this.panelNavigation.Size = new System.Drawing.Size(152, 265);
            this.panelNavigation.TabIndex = 2;
            // 
            // panel2
            // 
            this.panel2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.panel2.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.panel2.Location = new System.Drawing.Point(0, 329);
            this.panel2.Name = "panel2";
            this.panel2.Size = new System.Drawing.Size(528, 4);
            this.panel2.TabIndex = 2;
            // 
            // panelDetailHeader
            // 
            this.panelDetailHeader.BackColor = System.Drawing.SystemColors.Window;
            this.panelDetailHeader.Controls.Add(this.panTrennlinieOben);
            this.panelDetailHeader.Controls.Add(this.labelHeaderDescription);
            this.panelDetailHeader.Controls.Add(this.labelHeaderTitle);
            this.panelDetailHeader.Controls.Add(this.pictureBoxHeader);
            this.panelDetailHeader.Dock = System.Windows.Forms.DockStyle.Top;
            this.panelDetailHeader.Location = new System.Drawing.Point(0, 0);
            this.panelDetailHeader.Name = "panelDetailHeader";
            this.panelDetailHeader.Size = new System.Drawing.Size(528, 64);
            this.panelDetailHeader.TabIndex = 0;
            // 
            // panTrennlinieOben
            // 
            this.panTrennlinieOben.BackColor = System.Drawing.SystemColors.Window;
            this.panTrennlinieOben.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.panTrennlinieOben.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.panTrennlinieOben.Location = new System.Drawing.Point(0, 60);
            this.panTrennlinieOben.Name = "panTrennlinieOben";
            this.panTrennlinieOben.Size = new System.Drawing.Size(528, 4);
            this.panTrennlinieOben.TabIndex = 0;
            // 
            // labelHeaderDescription
            // 
            this.labelHeaderDescription.Location = new System.Drawing.Point(32, 26);
            this.labelHeaderDescription.Name = "labelHeaderDescription";
            this.labelHeaderDescription.Size = new System.Drawing.Size(432, 32);
            this.labelHeaderDescription.TabIndex = 2;
            this.labelHeaderDescription.Text = "Header-Description";
            // 
            // labelHeaderTitle
            // 
            this.labelHeaderTitle.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelHeaderTitle.Location = new System.Drawing.Point(16, 8);
            this.labelHeaderTitle.Name = "labelHeaderTitle";
            this.labelHeaderTitle.Size = new System.Drawing.Size(440, 23);
            this.labelHeaderTitle.TabIndex = 1;
            this.labelHeaderTitle.Text = "Main Header";
            // 
            // pictureBoxHeader
            // 
            this.pictureBoxHeader.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.pictureBoxHeader.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.pictureBoxHeader.Location = new System.Drawing.Point(472, 8);
            this.pictureBoxHeader.Name = "pictureBoxHeader";
            this.pictureBoxHeader.Size = new System.Drawing.Size(48, 48);
            this.pictureBoxHeader.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage;
            this.pictureBoxHeader.TabIndex = 0;
            this.pictureBoxHeader.TabStop = false;
            // 
            // itemPanel1
            // 
            this.itemPanel1.BackgroundStyle.BackColor = System.Drawing.Color.White;
            this.itemPanel1.BackgroundStyle.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid;
            this.itemPanel1.BackgroundStyle.BorderBottomWidth = 1;
            this.itemPanel1.BackgroundStyle.BorderColor = System.Drawing.Color.FromArgb(((int)(((byte)(127)))), ((int)(((byte)(157)))), ((int)(((byte)(185)))));
            this.itemPanel1.BackgroundStyle.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid;
            this.itemPanel1.BackgroundStyle.BorderLeftWidth = 1;
            this.itemPanel1.BackgroundStyle.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid;
            this.itemPanel1.BackgroundStyle.BorderRightWidth = 1;
            this.itemPanel1.BackgroundStyle.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid;
            this.itemPanel1.BackgroundStyle.BorderTopWidth = 1;
            this.itemPanel1.BackgroundStyle.Class = "";
            this.itemPanel1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.itemPanel1.BackgroundStyle.PaddingBottom = 1;
            this.itemPanel1.BackgroundStyle.PaddingLeft = 1;
            this.itemPanel1.BackgroundStyle.PaddingRight = 1;
            this.itemPanel1.BackgroundStyle.PaddingTop = 1;
            this.itemPanel1.ContainerControlProcessDialogKey = true;
            this.itemPanel1.Dock = System.Windows.Forms.DockStyle.Left;
            this.itemPanel1.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical;
            this.itemPanel1.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F";
            this.itemPanel1.Location = new System.Drawing.Point(8, 8);
            this.itemPanel1.Name = "itemPanel1";
            this.itemPanel1.Size = new System.Drawing.Size(153, 464);
            this.itemPanel1.TabIndex = 7;
            this.itemPanel1.Text = "itemPanel1";
            // 
            // buttonCustom1
            // 
            this.buttonCustom1.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.buttonCustom1.Location = new System.Drawing.Point(11, 9);
            this.buttonCustom1.Name = "buttonCustom1";
            this.buttonCustom1.Size = new System.Drawing.Size(100, 23);
            this.buttonCustom1.TabIndex = 3;
            this.buttonCustom1.Text = "Custom 1";
            this.buttonCustom1.Visible = false;
            // 
            // buttonCustom2
            // 
            this.buttonCustom2.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.buttonCustom2.Location = new System.Drawing.Point(111, 9);
            this.buttonCustom2.Name = "buttonCustom2";
            this.buttonCustom2.Size = new System.Drawing.Size(100, 23);
            this.buttonCustom2.TabIndex = 4;
            this.buttonCustom2.Text = "Custom 2";
            this.buttonCustom2.Visible = false;
            // 
            // DialogWizardTemplate
            // 
            this.AcceptButton = this.buttonNext;
            this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            this.CancelButton = this.buttonCancel;
            this.ClientSize = new System.Drawing.Size(528, 373);
            this.Controls.Add(this.panelDetails);
            this.Controls.Add(this.panel1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.HelpButton = true;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "DialogWizardTemplate";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Import / Export Wizard";
            this.Load += new System.EventHandler(this.DialogWizardTemplate_Load);
            this.panel1.ResumeLayout(false);
            this.panelDetails.ResumeLayout(false);
            this.panelImageWelcome.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxSmallWelcome)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).EndInit();
            this.panelDetailHeader.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxHeader)).EndInit();
            this.ResumeLayout(false);
        }
        #endregion

        /// <summary>
        /// Allows to specify that a page should not be visible. If this page should not be displayed
        /// the IDialogWizardTemplate will automatically skip the page
        /// </summary>
        public void SetPageVisibleState(int page, bool visible)
        {
            //Are there any pages added to the itemPanel?
            if (itemPanel1.Items.Count > 0 && itemPanel1.Items.Count >= page)
            {
                // The navigation item at the same position mirrors the page's visibility. Before
                // ShowWizard the panel has no items, so only the hidden set is updated, and
                // SetItemPanelControls reads that set later.
                itemPanel1.Items[page].Visible = visible;
            }

            //Add/remove the page from the hidden page array         
            if (visible && m_HiddenPages[page] != null)
            {
                m_HiddenPages.Remove(page);
            }

            if (!visible && m_HiddenPages[page] == null)
            {
                //Initial set page as hidden
                m_HiddenPages.Add(page, "Hidden");

                //Check of the specified page was the currently
                //selected page. Switch then to the next visible page
                if (m_ActiveControl == page)
                {
                    // Hiding the current page moves to the next page that is not hidden, unless it
                    // is a welcome page or the only page; if no later page qualifies the loop
                    // breaks and the index stays. Example: with pages 0 to 3 and page 1 active and
                    // being hidden, the loop tries 2, finds it not hidden and makes it active.
                    if (!((IWizardUserControl)m_DetailControls[page]).WelcomePage &&
                        m_DetailControls.Count > 1)
                    {
                        int lCounter = m_ActiveControl;
                        bool lchangedActiveControl = false;
                        while (!lchangedActiveControl)
                        {
                            lCounter++;
                            if (lCounter >= m_DetailControls.Count)
                                break;

                            if (m_HiddenPages[lCounter] == null)
                            {
                                m_ActiveControl = lCounter;
                                lchangedActiveControl = true;
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Dictionary lookup throws KeyNotFoundException if the key was never registered through
        /// AddDetailUserControl.
        /// </summary>
        public void SetPageVisibleStateByKey(int key, bool visible)
        {
            SetPageVisibleState(m_KeyList[key], visible);
        }
        public void SetPageVisibleStateByKey(string key, bool visible)
        {
            SetPageVisibleState(m_KeyList2[key], visible);
        }

        /// <summary>
        /// The first page is shown before the navigation items exist, so that pass over itemPanel1
        /// finds none; SetItemPanelControls then builds the items with item 0 checked and enabled.
        /// </summary>
        public DialogResult ShowWizard()
        {
            //Show the initial control
            ShowDetailControl();
            SetItemPanelControls();

            SetButtons();
            return this.ShowDialog();
        }
        /// <summary>
        /// Same sequence as the parameterless overload, with the dialog owned by owner.
        /// </summary>
        public DialogResult ShowWizard(IWin32Window owner)
        {
            ShowDetailControl();
            SetItemPanelControls();
            SetButtons();
            return this.ShowDialog(owner);
        }

        /// <summary>
        /// Builds one navigation item per page, named by its index and labelled with NavigationText
        /// when the page provides it, else with its HeaderTitle. Only the first item starts
        /// enabled, and ShowDetailControl enables later ones as they are reached. Pages hidden
        /// before this call get invisible items, and every page is cast to IWizardUserControl.
        /// </summary>
        private void SetItemPanelControls()
        {
            for (int lCount = 0; lCount < m_DetailControls.Count; lCount++)
            {
                System.Windows.Forms.Control lControl = m_DetailControls[lCount];
                IWizardUserControl lWizardControl = (IWizardUserControl)lControl;
                string lTitle = lWizardControl.HeaderTitle;
                if (lControl is IWizardUserControlNavigation)
                {
                    IWizardUserControlNavigation lWizardControlNav = (IWizardUserControlNavigation)lControl;
                    lTitle = lWizardControlNav.NavigationText;
                }

                DevComponents.DotNetBar.ButtonItem lNavigationItem = new DevComponents.DotNetBar.ButtonItem(lCount.ToString(), lTitle);
                lNavigationItem.AutoCheckOnClick = true;
                lNavigationItem.Tag = lCount;

                if (lCount == 0)
                {
                    lNavigationItem.Enabled = true;
                    lNavigationItem.Checked = true;
                }
                else
                {
                    lNavigationItem.Enabled = false;
                }

                if (m_HiddenPages.ContainsKey(lCount))
                {
                    lNavigationItem.Visible = false;
                }

                itemPanel1.Items.Add(lNavigationItem);
            }
        }

        /// <summary>
        /// Shows the page at m_ActiveControl and syncs the navigation list: the item whose Tag
        /// equals the active index is checked, and items at positions up to that index are enabled.
        /// Nothing is disabled again, so visited items stay clickable.
        /// </summary>
        private void ShowDetailControl()
        {
            Control lControl = (Control)m_DetailControls[m_ActiveControl];
            //Setup the active items in the item panel

            int lCount = 0;
            foreach (DevComponents.DotNetBar.ButtonItem lItem in itemPanel1.Items)
            {
                if (lItem != null)
                {
                    //Check the right one
                    if (((int)lItem.Tag) == m_ActiveControl)
                        lItem.Checked = true;
                    else
                        lItem.Checked = false;

                    //Are all items up to now enabled
                    if (lCount <= m_ActiveControl)
                        lItem.Enabled = true;
                }
                lCount += 1;
            }

            // A page without IWizardUserControl is logged and stays hidden, and its header text is
            // not applied.
            if (!typeof(IWizardUserControl).IsInstanceOfType(lControl))
            {
                vCCException.LogError(vCCExceptionType.Error,
                                                vCCExceptionSource.vCC,
                                                "No valid user control",
                                                "The user control has not implemented the necessary interfaces - please check the control",
                                                true);


                return;
            }

            // Welcome pages show the side image instead of the header strip.
            if (((IWizardUserControl)lControl).WelcomePage)
            {
                panelDetailHeader.Visible = false;
                panelImageWelcome.Visible = true;
            }
            else
            {
                panelDetailHeader.Visible = true;
                panelImageWelcome.Visible = false;
            }
            lControl.Dock = DockStyle.Fill;

            // UserControlActivated runs before the page becomes visible and before the header
            // labels are read, so a page can update its HeaderTitle and HeaderDescription there.
            if (typeof(IWizardUserControlActivated).IsInstanceOfType(lControl))
            {
                ((IWizardUserControlActivated)lControl).UserControlActivated();
            }

            {
                // AddDetailUserControl placed every page in panelDetailSmall, so this normally
                // finds the control.
                if (panelDetailSmall.Controls.Contains(lControl))
                {
                    int lIndex = panelDetailSmall.Controls.GetChildIndex(lControl, false);
                    panelDetailSmall.Controls[lIndex].Visible = true;
                }

                lControl.Focus();
                lControl.Select();

                labelHeaderTitle.Text = ((IWizardUserControl)lControl).HeaderTitle;
                labelHeaderDescription.Text = ((IWizardUserControl)lControl).HeaderDescription;

                // UserControlActivateFinished runs last, after the page is visible, focused and
                // its header text shown.
                if (typeof(IWizardUserControlActivateFinished).IsInstanceOfType(lControl))
                {
                    ((IWizardUserControlActivateFinished)lControl).UserControlActivateFinished();
                }
            }
        }

        /// <summary>
        /// Pages are added hidden and in order. The int key must be unique, because Dictionary.Add
        /// throws on a duplicate, and pages implementing IWizardUserControlAccessParent receive
        /// this wizard before being added.
        /// </summary>
        public void AddDetailUserControl(System.Windows.Forms.UserControl control, int key)
        {
            if (m_DetailControls == null)
            {
                m_DetailControls = new List<Control>();
            }

            if (typeof(IWizardUserControlAccessParent).IsInstanceOfType(control))
                ((IWizardUserControlAccessParent)control).WizardTemplate = this;

            control.Visible = false;
            control.AutoScroll = true;
            m_DetailControls.Add(control);
            panelDetailSmall.Controls.Add(control);

            // The key count before this add equals the new page's index, because both overloads
            // add exactly one int key per page.
            m_KeyList.Add(key, m_KeyList.Count);
        }

        public void AddDetailUserControl(System.Windows.Forms.UserControl control, string key)
        {
            // The string key and a generated int key both map to the new page's index; e.g. with
            // two pages already added, key "x" maps to 2, and int key 2 is added to m_KeyList for
            // the same page.
            m_KeyList2.Add(key, m_KeyList.Count);
            AddDetailUserControl(control, m_KeyList.Count);
        }

        /// <summary>
        /// Recomputes navigation state from m_ActiveControl and the hidden set; it must run after
        /// each change of the active page.
        /// </summary>
        public void SetButtons()
        {
            //First check if there are any more controls which are not 'hidden'
            bool lHasBackActivePage = false;
            // Back is enabled only if some earlier page is not hidden.
            if (m_ActiveControl != 0)
            {
                for (int lCounter = m_ActiveControl - 1; lCounter >= 0; lCounter--)
                {
                    if (!m_HiddenPages.ContainsKey(lCounter))
                    {
                        lHasBackActivePage = true;
                        break;
                    }
                }
            }
            buttonBack.Enabled = lHasBackActivePage;

            //if this is the last page then change the button back again to next - but finished
            bool lFinished = false;

            // Without hidden pages the last index means Finish; with any hidden page the scan
            // below replaces this result, showing Finish when every later page is hidden. Example:
            // with four pages and page 2 hidden, active 1 keeps Next because page 3 is visible,
            // while active 3 shows Finish.
            if (m_ActiveControl == m_DetailControls.Count - 1 - m_HiddenPages.Count) lFinished = true;

            if (m_HiddenPages != null && m_HiddenPages.Count > 0)
            {
                int lMaxCount = m_DetailControls.Count;
                lFinished = true;
                for (int lCount = m_ActiveControl + 1; lCount < lMaxCount; lCount++)
                {
                    if (!m_HiddenPages.ContainsKey(lCount))
                    {
                        lFinished = false;
                        break;
                    }
                }
            }

            if (lFinished)
            {
                // buttonNext_Click compares the button text with this same string to decide
                // whether to close.
                buttonNext.Text = ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Button_Finish);
            }
            else
            {
                buttonNext.Text = ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Button_Next);
            }

            itemPanel1.RecalcLayout();
            itemPanel1.Refresh();
        }

        public void RefreshItemPanel()
        {
            itemPanel1.RecalcLayout();
            itemPanel1.Refresh();
        }

        private void buttonBack_Click(object sender, System.EventArgs e)
        {
            // Hide the current page, then step back past hidden pages; this relies on Back being
            // enabled only when SetButtons found an earlier page that is not hidden.
            m_DetailControls[m_ActiveControl].Visible = false;
            do
            {
                m_ActiveControl--;
            } while (m_HiddenPages[m_ActiveControl] != null);

            ShowDetailControl();
            SetButtons();
        }

        private void buttonNext_Click(object sender, System.EventArgs e)
        {
            // Moving focus to Next and processing pending messages lets the current page finish
            // its focus-change events before ValidateDetails reads its values. A failed validation
            // keeps the user on the page.
            buttonNext.Focus();
            Application.DoEvents();
            if (!((IWizardUserControl)m_DetailControls[m_ActiveControl]).ValidateDetails())
                return;

            int lPreviousControl = m_ActiveControl;
            m_DetailControls[m_ActiveControl].Visible = false;
            // Step forward past hidden pages; at index Count the Hashtable lookup returns null, so
            // the loop stops there.
            do
            {
                m_ActiveControl++;
            } while (m_HiddenPages[m_ActiveControl] != null);

            // Past the last page, or when the caption reads Finish, the wizard closes with OK. The
            // page that was shown becomes active again, so FormClosing consults that page.
            if (m_ActiveControl == m_DetailControls.Count ||
              buttonNext.Text == ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Button_Finish))
            {
                m_ActiveControl = lPreviousControl;
                m_DetailControls[m_ActiveControl].Visible = true;
                this.DialogResult = System.Windows.Forms.DialogResult.OK;
                Close();
            }
            else
            {
                ShowDetailControl();
                SetButtons();
            }
        }

        private void DialogWizardTemplate_FormClosing(object sender, System.Windows.Forms.FormClosingEventArgs e)
        {
            // Any close without an OK result, including Cancel, Escape and the title-bar close
            // button, can be confirmed by the user; answering No keeps the dialog open.
            if (this.DialogResult != System.Windows.Forms.DialogResult.OK && m_AskWhenCancel)
            {
                if (MessageBox.Show(prileno.vCCCommonLib.Configuration.GetResources.Res("DialogWizard.CancelAction.Text"), prileno.vCCAPI.Resources.ResourcesAccessor.StandardStrings.GetString(prileno.vCCAPI.Resources.StandardStringTypes.OptionSelect_Title), System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question) == System.Windows.Forms.DialogResult.No)
                {
                    e.Cancel = true;
                    return;
                }
            }
            try
            {
                // The active page can still veto any close, OK included, by returning false from
                // WizardClosing; an exception there leaves e.Cancel as it was.
                if (typeof(IWizardClosing).IsInstanceOfType(m_DetailControls[m_ActiveControl]))
                {
                    e.Cancel = !((IWizardClosing)m_DetailControls[m_ActiveControl]).WizardClosing();
                }
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// buttonCancel also carries DialogResult.Cancel and is the form's CancelButton, so
        /// FormClosing sees a non-OK result.
        /// </summary>
        private void buttonCancel_Click(object sender, System.EventArgs e)
        {
            Close();
        }

        private void DialogWizardTemplate_Load(object sender, System.EventArgs e)
        {
            // Next's caption is set by SetButtons, which ShowWizard calls before the dialog
            // appears.
            buttonCancel.Text = ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Button_Cancel);
            buttonBack.Text = ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Button_Back);
        }

        /// <summary>
        /// Helper sub to switch the active page
        /// </summary>
        public void SetActivePage(int index)
        {
            // Jumps to any index without skipping hidden pages or checking the range, so the
            // caller must supply a valid page index.
            m_DetailControls[m_ActiveControl].Visible = false;
            m_ActiveControl = index;

            ShowDetailControl();
            SetButtons();
        }
    }
}
