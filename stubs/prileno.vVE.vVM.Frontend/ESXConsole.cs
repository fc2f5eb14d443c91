// Stand-in for the VMware remote console of a virtual machine (VMRC ActiveX and the maker's vVM frontend helper), which no registry serves: shows that it is connected to the machine and raises the console's events.
using System;
using System.Drawing;
using System.Windows.Forms;

namespace prileno.vVE.vVM.Frontend
{
    public class GrabStateChangedEventArgs : EventArgs
    {
        public bool Grabbed;
    }

    public class OnMessageEventArgs : EventArgs
    {
        public string Message;
    }

    /// <summary>The console screen of one virtual machine.</summary>
    public class ESXConsoleControlBase : UserControl
    {
        private readonly Label m_Screen = new Label { Dock = DockStyle.Fill, TextAlign = ContentAlignment.MiddleCenter, ForeColor = Color.White };

        public ESXConsoleControlBase(VirtualMachine vm)
        {
            VirtualMachine = vm;
            BackColor = Color.Black;
            Controls.Add(m_Screen);
        }

        public event EventHandler<GrabStateChangedEventArgs> GrabStateChanged;
        public event EventHandler<OnMessageEventArgs> OnMessage;

        public VirtualMachine VirtualMachine { get; private set; }
        public bool IsConnected { get; private set; }

        public void Connect()
        {
            IsConnected = true;
            m_Screen.Text = "Console of " + VirtualMachine.Name;
            GrabStateChanged?.Invoke(this, new GrabStateChangedEventArgs { Grabbed = true });
        }

        public void Disconnect()
        {
            IsConnected = false;
            m_Screen.Text = string.Empty;
            GrabStateChanged?.Invoke(this, new GrabStateChangedEventArgs { Grabbed = false });
        }

        public void SendControlAltDelete()
        {
            OnMessage?.Invoke(this, new OnMessageEventArgs { Message = "Ctrl+Alt+Del sent to " + VirtualMachine.Name });
        }
    }

    /// <summary>Opens consoles of the machines of an ESX environment.</summary>
    public static class VMwareLogicHelperClass
    {
        /// <summary>Puts a console of the machine into host; the result tells whether the machine was found.</summary>
        public static GetConsoleResult GetConsole(ESXEnvironment environment, string vmIdentifier, ref Control host)
        {
            GetConsoleResult result = new GetConsoleResult();
            VirtualMachine vm = environment.GetVirtualMachineOrTemplate(vmIdentifier, false);
            if (vm == null)
            {
                result.Result = FunctionResults.ErrorOccurred;
                result.ErrorDescription = "Virtual machine " + vmIdentifier + " not found.";
                return result;
            }
            ESXConsoleControlBase console = new ESXConsoleControlBase(vm) { Dock = DockStyle.Fill };
            host.Controls.Add(console);
            console.Connect();
            result.VMObject = vm;
            result.Result = FunctionResults.Success;
            return result;
        }
    }
}
