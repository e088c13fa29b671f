using System;
using System.Runtime.InteropServices;

namespace CSharpLibrary
{
	public class App
	{
		/// <summary>
		/// Locks the device down to SimpleOS by hiding and disabling the system's own taskbar
		/// window, and gives it back.
		/// </summary>
		public class LockDown
		{
			const int SW_HIDE = 0;
			const int SW_SHOW = 5;

			[DllImport("coredll.Dll")]
			static extern IntPtr FindWindow(string className, string windowName);

			[DllImport("coredll.Dll")]
			static extern bool ShowWindow(IntPtr window, int command);

			[DllImport("coredll.Dll")]
			static extern bool EnableWindow(IntPtr window, bool enable);

			public static void Execute(bool lockDown)
			{
				IntPtr taskBar = FindWindow("HHTaskBar", null);
				if (taskBar == IntPtr.Zero)
					return;
				ShowWindow(taskBar, lockDown ? SW_HIDE : SW_SHOW);
				EnableWindow(taskBar, !lockDown);
			}
		}
	}
}
