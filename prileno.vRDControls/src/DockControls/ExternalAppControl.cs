using System;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;
using TD.SandDock;
using prileno.vRDCommonLib;
using prileno.vRDCommonLib.Params;
using prileno.vSIT2;

namespace prileno.vRDControls.DockControls
{
    public delegate void ExtAppEventHandler(int id, IExtAppDocument document);

    /// <summary>
    /// The window of a running external application.
    /// </summary>
    public class ExternalAppControl : UserControl, IExtAppDocument
    {
        private readonly Label m_Info = new Label { Dock = DockStyle.Fill, TextAlign = ContentAlignment.MiddleCenter };
        private DockControl m_DockControl;
        private int m_Id;

        public event ExtAppEventHandler AppStarted;
        public event ExtAppEventHandler AppStopped;

        public ExternalAppControl()
        {
            Controls.Add(m_Info);
        }

        public ExternalAppParams ExternalAppParams { get; private set; }

        public Process ExtAppProcess { get; private set; }

        /// <summary>
        /// Starts the application, with its arguments unless noArgs is set, and as the user of the
        /// credentials credId when that is above 0.
        /// </summary>
        public void Start(ExternalAppParams extappParams, DockControl dockControl, bool noArgs, int credId)
        {
            ExternalAppParams = extappParams;
            m_DockControl = dockControl;
            m_Id = extappParams.Id;
            dockControl.Text = extappParams.DisplayName;
            ProcessStartInfo info = new ProcessStartInfo(extappParams.FileName, noArgs ? string.Empty : extappParams.Arguments);
            info.UseShellExecute = extappParams.UseShellExecute;
            info.WorkingDirectory = extappParams.WorkDir;
            if (credId > 0)
            {
                StoreManager.StoreProvider.OpenConnection();
                CredentialsParams creds = StoreManager.StoreProvider.GetCredentials(credId);
                StoreManager.StoreProvider.CloseConnection();
                info.UserName = creds.UserName;
                info.Domain = creds.Domain;
                info.Password = new System.Security.SecureString();
                foreach (char c in vSecureIT2.GetClearTextPassword(creds.Password))
                    info.Password.AppendChar(c);
            }
            ExtAppProcess = Process.Start(info);
            ExtAppProcess.EnableRaisingEvents = true;
            // the window may not be shown yet when the process ends: its end is handed to the UI
            // thread it was started on
            System.Threading.SynchronizationContext context = System.Threading.SynchronizationContext.Current ?? new WindowsFormsSynchronizationContext();
            ExtAppProcess.Exited += delegate { context.Post(delegate { OnStopped(); }, null); };
            AppStarted?.Invoke(m_Id, this);
            if (extappParams.WaitForExit)
                ExtAppProcess.WaitForExit(extappParams.MaximumWaitExit * 1000);
        }

        /// <summary>
        /// Shows the application in the window. Its own window is not taken into this one, so the
        /// window tells which process runs.
        /// </summary>
        public void Grab(ExternalAppParams extappParams)
        {
            m_Info.Text = string.Format("{0} ({1})", extappParams.DisplayName, ExtAppProcess.Id);
        }

        private void OnStopped()
        {
            AppStopped?.Invoke(m_Id, this);
            Close();
        }

        /// <summary>
        /// Ends the application and closes its window.
        /// </summary>
        public void Close()
        {
            if (ExtAppProcess != null && !ExtAppProcess.HasExited)
                ExtAppProcess.Kill();
            if (m_DockControl != null && !m_DockControl.IsDisposed && m_DockControl.IsOpen)
                m_DockControl.Close();
        }
    }
}
