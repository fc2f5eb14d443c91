/*
 * Places the general page of a credentials set on a form and presses its select-user button. From
 * timer ticks it drives the user-and-group dialog that opens: it enters the domain, searches,
 * picks the first entry and accepts. The fixture writes an LDIF file named after that domain into
 * a fresh temporary folder and points PRILENO_DIRECTORY at it. The test expects only the user
 * entry to be listed, and its account name and domain to reach the page's CredentialsParams.
 */
using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using prileno.vCCAPI.Resources;
using prileno.vCCCommonLib.Dialogs;
using prileno.vCCCommonLib.Helper;
using prileno.vRDCommonLib.Controls.CredentialsProperties;
using prileno.vRDCommonLib.Params;
using Xunit;

// the windows of the tests share the one message loop of Mono's Windows Forms
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace prileno.vRDCommonLib.Tests
{
    /// <summary>
    /// The page of a credentials set.
    /// </summary>
    public class CredentialsPageTests : IDisposable
    {
        /// <summary>
        /// A GUID in the name keeps the folders of separate test instances apart.
        /// </summary>
        private readonly string m_Dir = Path.Combine(Path.GetTempPath(), "vRDDirectory" + Guid.NewGuid().ToString("N"));

        public CredentialsPageTests()
        {
            Directory.CreateDirectory(m_Dir);
            File.WriteAllLines(Path.Combine(m_Dir, "corp.example.org.ldif"), new[]
            {
                "dn: CN=SRV01,DC=corp,DC=example,DC=org", "objectClass: user", "objectClass: computer", "sAMAccountName: SRV01$", "",
                "dn: CN=Jane Doe,DC=corp,DC=example,DC=org", "objectClass: user", "sAMAccountName: jdoe", "displayName: Jane Doe"
            });
            Environment.SetEnvironmentVariable("PRILENO_DIRECTORY", m_Dir);
            ResourcesAccessor.StandardStrings = new StandardResources();
        }

        public void Dispose()
        {
            // The variable is cleared before the folder is deleted, so no later test points at a
            // removed directory.
            Environment.SetEnvironmentVariable("PRILENO_DIRECTORY", null);
            Directory.Delete(m_Dir, true);
        }

        [Fact]
        public void AUserPickedFromTheDirectoryFillsUserNameAndDomain()
        {
            General page = new General { Dock = DockStyle.Fill };
            page.CredentialsParams = new CredentialsParams { Name = "Admin" };
            int listed = -1;
            using (Form form = new Form())
            using (Timer timer = new Timer { Interval = 50 })
            {
                form.Controls.Add(page);
                form.Show();
                // The button click below blocks in the dialog's modal loop, so only timer ticks
                // can answer it. A tick returns until a visible dialog exists, then stops the
                // timer so the answer runs once.
                timer.Tick += delegate
                {
                    DialogUserAndGroup dialog = Application.OpenForms.OfType<DialogUserAndGroup>().FirstOrDefault(f => f.Visible);
                    if (dialog == null)
                        return;
                    timer.Stop();
                    dialog.Controls.OfType<ComboBox>().Single().Text = "corp.example.org";
                    // The search button is the only button that is neither accept nor cancel;
                    // Single throws unless exactly one such button exists.
                    dialog.Controls.OfType<Button>().Single(b => b != dialog.AcceptButton && b != dialog.CancelButton).PerformClick();
                    ListView list = dialog.Controls.OfType<ListView>().Single();
                    listed = list.Items.Count;
                    // Only one entry is listed, so the first item is the user account.
                    list.Items[0].Selected = true;
                    ((Button)dialog.AcceptButton).PerformClick();
                };
                timer.Start();
                ((Button)page.Controls.Find("buttonSelectUser", true).Single()).PerformClick();
            }

            // the computer account is no user
            Assert.Equal(1, listed);
            Assert.Equal("jdoe", page.CredentialsParams.UserName);
            Assert.Equal("corp.example.org", page.CredentialsParams.Domain);
        }
    }
}
