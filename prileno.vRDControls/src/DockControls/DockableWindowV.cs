/*
 * Dockable window that closes itself on Escape, either in any dock state or only while floating,
 * under two flags that both default to false.
 */
using System.Windows.Forms;
using TD.SandDock;

namespace prileno.vRDControls.DockControls
{
	public class DockableWindowV : DockableWindow
	{
		private bool m_closeOnEscapeAlways = false;
		public bool CloseOnEscapeAlways{
			get {return m_closeOnEscapeAlways;}
			set {m_closeOnEscapeAlways = value;}
		}

		private bool m_closeOnEscapeWhenFloating = false;
		public bool CloseOnEscapeWhenFloating{
			get {return m_closeOnEscapeWhenFloating;}
			set {m_closeOnEscapeWhenFloating = value;}
		}

		protected override bool ProcessCmdKey(ref Message msg, Keys keyData)
		{
			if(keyData == Keys.Escape)
			{
				// The always flag wins over the floating check; with neither flag set, Escape
				// falls through to the base key handling below.
				if (m_closeOnEscapeAlways || (m_closeOnEscapeWhenFloating && DockSituation == DockSituation.Floating))
				{
					this.Close();
					return false;
				}
			}
			return base.ProcessCmdKey (ref msg, keyData);
		}
	}
}
