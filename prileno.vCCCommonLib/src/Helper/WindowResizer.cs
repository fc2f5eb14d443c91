/*
 * Saves a form's window state and bounds to the profile and restores them on a later start. Both
 * the current desktop bounds and the restore bounds are stored under separate keys. The restore
 * bounds matter when the window was maximized or minimized. On loading,
 * AdjustSizeAndSetWindowState applies the state and raises props' normal size to the form's
 * minimum. CheckForValidScreen then places the window and moves it when its position is off
 * screen.
 */
using System.Windows.Forms;
using System.Drawing;

using prileno.vCCCommonLib.Configuration;
using prileno.WinCommonLibC.MultiMonLib;

namespace prileno.vCCCommonLib.Helper
{
	public static class WindowResizer
	{
		/// <summary>
		/// Each field is read as an Int32 from the profile, and the state value is cast back to
		/// FormWindowState.
		/// </summary>
		public static WindowProperties GetWindowPropertiesFromProfile()
		{
			WindowProperties props = new WindowProperties();
			props.State = (FormWindowState)ProfileData.GetValueAsInt32(ProfileKeys.LastWindowState);
			props.Width = ProfileData.GetValueAsInt32(ProfileKeys.LastWidth);
			props.Height = ProfileData.GetValueAsInt32(ProfileKeys.LastHeight);
			props.PosX = ProfileData.GetValueAsInt32(ProfileKeys.LastLocationX);
			props.PosY = ProfileData.GetValueAsInt32(ProfileKeys.LastLocationY);
			props.WidthRestored = ProfileData.GetValueAsInt32(ProfileKeys.LastWidthRestored);
			props.HeightRestored = ProfileData.GetValueAsInt32(ProfileKeys.LastHeightRestored);
			props.PosXRestored = ProfileData.GetValueAsInt32(ProfileKeys.LastLocationXRestored);
			props.PosYRestored = ProfileData.GetValueAsInt32(ProfileKeys.LastLocationYRestored);
			return props;
		}

		/// <summary>
		/// The restore bounds are saved next to the desktop bounds because a maximized window's
		/// DesktopBounds cover the whole screen and not its normal size.
		/// </summary>
		public static void SetWindowPropertiesToProfile(Form window)
		{
			WindowProperties props = new WindowProperties();
			ProfileData.SetValue(ProfileKeys.LastWindowState, (int)window.WindowState);
			ProfileData.SetValue(ProfileKeys.LastWidth, window.DesktopBounds.Size.Width);
			ProfileData.SetValue(ProfileKeys.LastHeight, window.DesktopBounds.Size.Height);
			ProfileData.SetValue(ProfileKeys.LastLocationX, window.DesktopBounds.Location.X);
			ProfileData.SetValue(ProfileKeys.LastLocationY, window.DesktopBounds.Location.Y);

			ProfileData.SetValue(ProfileKeys.LastWidthRestored, window.RestoreBounds.Size.Width);
			ProfileData.SetValue(ProfileKeys.LastHeightRestored, window.RestoreBounds.Size.Height);
			ProfileData.SetValue(ProfileKeys.LastLocationXRestored, window.RestoreBounds.Location.X);
			ProfileData.SetValue(ProfileKeys.LastLocationYRestored, window.RestoreBounds.Location.Y);
		}

		/// <summary>
		/// Sets the form's state but changes only props' Width and Height, not the form. A stored
		/// width of 0 becomes MinimumSize.Width, and so does any value up to it. The restored sizes
		/// are not clamped.
		/// </summary>
		public static void AdjustSizeAndSetWindowState(Form window, WindowProperties props)
		{
			window.WindowState = props.State;
			if (props.Width <= window.MinimumSize.Width)
				props.Width = window.MinimumSize.Width;
			if (props.Height <= window.MinimumSize.Height)
				props.Height = window.MinimumSize.Height;
		}

		public static void CheckForValidScreen(Form window, WindowProperties props)
		{
			// Prüfen, ob letzte Größe/Position noch ok ist (evtl. zweiter Bildschirm abgeschaltet)
			Rectangle newDest = Rectangle.Empty;
			// A maximized or minimized window is positioned from its restored rectangle, and a
			// normal window from its last desktop rectangle.
			if (props.State == FormWindowState.Maximized || props.State == FormWindowState.Minimized)
				newDest = new Rectangle(props.PosXRestored, props.PosYRestored, props.WidthRestored, props.HeightRestored);
			else
				newDest = new Rectangle(props.PosX, props.PosY, props.Width, props.Height);

			window.DesktopBounds = newDest;
			// Example: rectangle (3000,100,800,600) has centre (3400,400), and that point selects
			// the screen used as the fallback.
			Screen actScreen = Screen.FromPoint(new Point((newDest.X + newDest.Width / 2), (newDest.Y + newDest.Height / 2)));
			// When MonitorTools.IsPointOnScreen rejects the window's top-left Location, the window
			// moves to that screen's top-left corner at its minimum size.
			if (!MonitorTools.IsPointOnScreen(window.Location))
			{
				window.DesktopBounds = new Rectangle(new Point(actScreen.Bounds.Left, actScreen.Bounds.Top), new Size(window.MinimumSize.Width, window.MinimumSize.Height));
			}
		}

		/// <summary>
		/// Same check for a window that is already placed, but the fallback keeps the window's
		/// current size.
		/// </summary>
		public static void CheckForValidScreen(Form window)
		{
			// Prüfen, ob letzte Größe/Position noch ok ist (evtl. zweiter Bildschirm abgeschaltet)
			Rectangle newDest = window.DesktopBounds;
			Screen actScreen = Screen.FromPoint(new Point((newDest.X + newDest.Width / 2), (newDest.Y + newDest.Height / 2)));
			if (!MonitorTools.IsPointOnScreen(window.Location))
			{
				window.DesktopBounds = new Rectangle(new Point(actScreen.Bounds.Left, actScreen.Bounds.Top), new Size(window.Size.Width, window.Size.Height));
			}
		}
	}
}
