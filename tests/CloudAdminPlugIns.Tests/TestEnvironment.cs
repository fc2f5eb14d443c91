using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using CloudAdminAPI.DataObjects;
using CloudAdminAPI.Interfaces;
using CloudAdminCommon.Access;
using static CloudAdminAPI.BaseIds;

namespace CloudAdminPlugIns.Tests
{
    /// <summary>
    /// A file environment of its own per test, opened the way the login does once the licence check has passed.
    /// </summary>
    internal static class TestEnvironment
    {
        static TestEnvironment()
        {
            // The environment files go to a folder of the test run (Mono reads ApplicationData from XDG_CONFIG_HOME).
            // A clean folder each run: the program's store file lives there too.
            string folder = Path.Combine(Path.GetTempPath(), "CloudAdminPlugIns.Tests");
            if (Directory.Exists(folder))
                Directory.Delete(folder, true);
            System.Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", folder);
        }

        public static string Open()
        {
            string name = "PlugInsTest-" + Guid.NewGuid().ToString("N");
            string file = EnvironmentAccessor.GetEnvironmentFile(name);
            Directory.CreateDirectory(Path.GetDirectoryName(file));
            File.WriteAllText(file, "<EnvironmentData><EnvironmentType>Personal</EnvironmentType></EnvironmentData>");
            DataAccessor.StartEnvironment = name;
            Assert(DataAccessor.Initialize());
            DataAccessor.GetRootItems();
            return name;
        }

        public static IBaseItem AddFolder(Guid parentId, string text)
        {
            var item = new BaseItem { ItemId = Guid.NewGuid(), ParentItemId = parentId, NodeTypeId = NodeTypeIds.FolderConnections, ImageId = ImageIds.Folder, Text = text };
            DataAccessor.BaseItemSet(item);
            return item;
        }

        public static IBaseItem Child(Guid parentId, string text)
        {
            return DataAccessor.BaseItemGetChilds(parentId).SingleOrDefault(i => i.Text == text);
        }

        /// <summary>
        /// Runs the action while a timer answers every modal window it opens (message boxes); returns their captions.
        /// </summary>
        public static System.Collections.Generic.List<string> CloseModals(Action action, DialogResult answer = DialogResult.Cancel)
        {
            var captions = new System.Collections.Generic.List<string>();
            var timer = new Timer { Interval = 300 };
            timer.Tick += (s, e) =>
            {
                foreach (Form form in Application.OpenForms.Cast<Form>().ToList())
                    if (form.Modal)
                    {
                        captions.Add(form.Text);
                        form.DialogResult = answer;
                    }
            };
            timer.Start();
            try
            {
                action();
            }
            finally
            {
                timer.Stop();
            }
            return captions;
        }

        /// <summary>
        /// Clicks a button of a form or control, as the user does.
        /// </summary>
        public static void Click(object owner, string buttonField)
        {
            var button = (Button)owner.GetType().GetField(buttonField, BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public).GetValue(owner);
            button.PerformClick();
        }

        public static T Field<T>(object owner, string field)
        {
            return (T)owner.GetType().GetField(field, BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public).GetValue(owner);
        }

        private static void Assert(bool condition)
        {
            if (!condition)
                throw new InvalidOperationException("The test environment can't be opened.");
        }
    }
}
