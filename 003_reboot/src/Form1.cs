/*
 * Starts SimpleOS.exe, found one directory above this assembly's folder, through the coredll
 * CreateProcess export, then asks the application to exit.
 */
using System;
using System.IO;
using System.Reflection;
using System.Runtime.InteropServices;
using Microsoft.VisualBasic;
using System.Windows.Forms;

namespace reboot
{
	/// <summary>
	/// Sequential layout keeps the four ints in declared order, so CreateProcess can fill in the
	/// handles and IDs in place.
	/// </summary>
	[StructLayout(LayoutKind.Sequential)]
	public class ProcessInfo
	{
		public int Process;
		public int Thread;
		public int ProcessID;
		public int ThreadID;
	}

	public class Form1
	{

		[DllImport("coredll.Dll", EntryPoint = "CreateProcess", ExactSpelling = true, CharSet = CharSet.Ansi, SetLastError = true)]
		public static extern int CreateProcess(
											string strImageName,
											string strCmdLine,
											IntPtr pProcessAttributes,
											IntPtr pThreadAttributes,
											int bInheritsHandle,
											int dwCreationFlags,
											IntPtr pEnvironment,
											IntPtr pCurrentDir,
											byte[] bArray,
											ProcessInfo oProc
		);

		public static void Main()
		{
			ProcessInfo ProInfo = new ProcessInfo();
			String ProcessPath;
			ProcessPath = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location) + "\\..\\\\SimpleOS.exe";
			// Null pointers and zero flags ask for default attributes, environment and working
			// directory; the return value and ProInfo are not read afterwards.
			CreateProcess(ProcessPath, "", IntPtr.Zero, IntPtr.Zero, 0, 0, IntPtr.Zero, IntPtr.Zero, new byte[129], ProInfo);
			Application.Exit();
		}
	}
}
