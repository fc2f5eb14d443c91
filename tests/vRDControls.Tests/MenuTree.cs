using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using prileno.CommonLib.License;
using prileno.vCCAPI;
using prileno.vCCAPI.Helper;
using prileno.vCCCommonLib.Helper;
using prileno.vCCCommonLib.Factory;
using prileno.vCCCommonLib.ModuleAccess;
using prileno.vCCDesktopFrontend.Controls;
using prileno.vRDCommonLib.Params;
using prileno.vRDControls.TabPages;
using prileno.vRDResources;
using Xunit;

namespace prileno.vRDControls.Tests
{
    /// <summary>
    /// The remote desktop tree of the desktop on a new store holding a folder with two
    /// connections, a credential and an application; selecting a node opens the connection tab
    /// page, which hands the tree on to MenuHandler.
    /// </summary>
    public static class MenuTree
    {
        private static readonly List<Form> m_Forms = new List<Form>();
        public static int FolderId, ConnectionId, SecondConnectionId, CredentialId, CredFolderId, AppFolderId, AppId;

        public static TopicTreeViewControl Open()
        {
            ModuleStructure module = RemoteDesktopModule.Initialize();
            ChangeLogAccessor.ChangeLog = new ChangeLogHelper();
            SetLicense("Enterprise");
            string externalId = string.Empty;
            module.InsertDynamicDataItem(new TreeNodeItem { ObjectType = ObjectTypes.Folder, ParentId = 0 }, new FolderParams { Name = "Servers" }, ref FolderId, ref externalId);
            ConnectionId = AddConnection(module, "srv1");
            SecondConnectionId = AddConnection(module, "srv2");
            module.InsertDynamicDataItem(new TreeNodeItem { ObjectType = ObjectTypes.TN_Credential, ParentId = -1 }, new CredentialsParams { Name = "admin", UserName = "administrator" }, ref CredentialId, ref externalId);
            module.InsertDynamicDataItem(new TreeNodeItem { ObjectType = ObjectTypes.TN_CredFolder, ParentId = -1 }, new FolderParams { Name = "Keys" }, ref CredFolderId, ref externalId);
            module.InsertDynamicDataItem(new TreeNodeItem { ObjectType = ObjectTypes.TN_Folder_App, ParentId = -2 }, new FolderParams { Name = "Tools" }, ref AppFolderId, ref externalId);
            module.InsertDynamicDataItem(new TreeNodeItem { ObjectType = ObjectTypes.ExternalApp, ParentId = -2 }, new ExternalAppParams { DisplayName = "editor", FileName = "true" }, ref AppId, ref externalId);

            // the windows of the last start close
            m_Forms.ForEach(f => f.Dispose());
            m_Forms.Clear();
            TopicTreeViewControl tree = Show();
            Select(tree, ConnectionId);
            Assert.Same(tree, MenuHandler.TopicTreeViewControl);
            return tree;
        }

        /// <summary>
        /// The module's tree of its store, in a window of its own.
        /// </summary>
        public static TopicTreeViewControl Show()
        {
            Form form = new Form();
            m_Forms.Add(form);
            Panel details = new Panel { Dock = DockStyle.Fill };
            TopicTreeViewControl tree = new TopicTreeViewControl((Topic)ModuleAccessor.GetTopics(new TopicCollection())[0], details, new ToolbarCaller(delegate { })) { Dock = DockStyle.Left };
            form.Controls.Add(details);
            form.Controls.Add(tree);
            form.Show();
            return tree;
        }

        /// <summary>
        /// The licence the module loader holds once the licence check has passed.
        /// </summary>
        public static void SetLicense(string productType)
        {
            typeof(ModuleAccessor).GetField("m_License", BindingFlags.NonPublic | BindingFlags.Static)
                .SetValue(null, LicenseHandler.readLicense("<License><ProductType>" + productType + "</ProductType><Modules></Modules></License>"));
        }

        public static int AddFolder(string name)
        {
            return Add(ObjectTypes.Folder, 0, new FolderParams { Name = name });
        }

        public static int Add(ObjectTypes type, int parentId, object data)
        {
            int id = 0;
            string externalId = string.Empty;
            ((ModuleStructure)ModuleAccessor.GetModule(prileno.vCCAPI.Modules.ModuleTypes.RemoteDesktop).ModuleData.ModuleOriginal)
                .InsertDynamicDataItem(new TreeNodeItem { ObjectType = type, ParentId = parentId }, data, ref id, ref externalId);
            return id;
        }

        public static int AddConnection(ModuleStructure module, string name)
        {
            int id = 0;
            string externalId = string.Empty;
            ConnectionParams connection = new ConnectionParams();
            connection.GeneralParams.ConnectionName = name;
            connection.GeneralParams.ServerName = name + ".lan";
            module.InsertDynamicDataItem(new TreeNodeItem { ObjectType = ObjectTypes.Connection, ParentId = FolderId }, connection, ref id, ref externalId);
            return id;
        }

        public static ITreeNodeItem Select(TopicTreeViewControl tree, params int[] ids)
        {
            tree.TreeViewDataItems.ExpandAll();
            foreach (int id in ids)
                tree.SelectTreeNodeItem(id);
            Application.DoEvents();
            return tree.GetTreeNodeItem(ids[0]);
        }

        /// <summary>
        /// Pumps the message loop until the condition holds (work done in the background).
        /// </summary>
        public static void WaitFor(Func<bool> condition)
        {
            DateTime end = DateTime.Now.AddSeconds(20);
            while (!condition() && DateTime.Now < end)
            {
                Application.DoEvents();
                System.Threading.Thread.Sleep(50);
            }
        }

        /// <summary>
        /// Waits until the background worker the dialog keeps in the field has finished its
        /// store writes.
        /// </summary>
        public static void WaitForWorker(object owner, string field)
        {
            FieldInfo info = owner.GetType().GetField(field, BindingFlags.NonPublic | BindingFlags.Instance);
            WaitFor(() => !((System.ComponentModel.BackgroundWorker)info.GetValue(owner)).IsBusy);
        }

        /// <summary>
        /// Runs the action, answers each message box it shows (Yes, or the answer given, where it
        /// asks) and each password dialog (with "pw"); gives the texts of the message boxes.
        /// </summary>
        public static List<string> Messages(Action action, string answer = "Yes")
        {
            List<string> texts = new List<string>();
            Timer timer = new Timer { Interval = 100 };
            timer.Tick += delegate
            {
                foreach (Form box in Application.OpenForms.Cast<Form>().Where(f => f.Visible && f.GetType().Name == "MessageBoxForm").ToList())
                {
                    texts.Add((string)box.GetType().GetField("msgbox_text", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(box));
                    Button yes = box.Controls.OfType<Button>().FirstOrDefault(b => b.Text.Replace("&", "") == answer);
                    if (yes != null)
                        yes.PerformClick();
                    else
                        box.Close();
                }
                foreach (Form dialog in Application.OpenForms.Cast<Form>().Where(f => f.Visible && f.GetType().Name == "PasswordDialog").ToList())
                {
                    foreach (TextBox box in dialog.Controls.OfType<TextBox>())
                        box.Text = "pw";
                    ((Button)dialog.AcceptButton).PerformClick();
                }
            };
            timer.Start();
            action();
            timer.Stop();
            return texts;
        }

        /// <summary>
        /// Runs the action, which opens a modal dialog of type T; the answer gets the open dialog
        /// (and may press its buttons), then the dialog is closed if still open.
        /// </summary>
        public static void Answer<T>(Action action, Action<T> answer) where T : Form
        {
            bool seen = false;
            List<string> messages = new List<string>();
            Timer timer = new Timer { Interval = 100 };
            timer.Tick += delegate
            {
                // an unexpected message box is closed, and named in the failure
                foreach (Form box in Application.OpenForms.Cast<Form>().Where(f => f.Visible && f.GetType().Name == "MessageBoxForm").ToList())
                {
                    messages.Add((string)box.GetType().GetField("msgbox_text", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(box));
                    box.Close();
                }
                T dialog = Application.OpenForms.OfType<T>().FirstOrDefault(f => f.Visible);
                if (dialog == null)
                    return;
                timer.Stop();
                seen = true;
                answer(dialog);
                if (dialog.Visible)
                    dialog.Close();
            };
            timer.Start();
            action();
            timer.Stop();
            Assert.True(seen, typeof(T).Name + " opened; messages: " + string.Join(" / ", messages));
        }

    }
}
