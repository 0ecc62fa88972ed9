/*
 * Forces a full garbage collection and waits for pending finalizers to finish, then on NT-family
 * Windows asks the OS to trim the process working set by passing -1 for both sizes.
 */
using System;
using System.Diagnostics;
using System.Runtime.InteropServices;

namespace BigStretch {
	public class clsMemory {
		#region Windows API
		[DllImport("kernel32.dll")]
		private static extern int SetProcessWorkingSetSize(IntPtr process, int minimumWorkingSetSize, int maximumWorkingSetSize);
		#endregion
		
		/// <summary> 
		/// Start freeing up memory. 
		/// </summary> 
		public void FlushMemory()
		{
			System.GC.Collect();
			System.GC.WaitForPendingFinalizers();
            
			if (Environment.OSVersion.Platform == PlatformID.Win32NT)
			{
				SetProcessWorkingSetSize(Process.GetCurrentProcess().Handle, -1, -1);
			}
		}
	}
}
