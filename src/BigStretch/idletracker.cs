/*
 * Reports milliseconds since the last user input by subtracting the Win32 last-input tick from
 * Environment.TickCount, returning 0 if the call fails; cbSize must be set beforehand.
 */
using System;
using System.Runtime.InteropServices;

namespace BigStretch {
	public class IdleTracker {
		public struct LASTINPUTINFO {
			public int cbSize;
			public int dwTime;
		}

		[DllImport("User32.dll")]
		private static extern bool GetLastInputInfo ( ref LASTINPUTINFO lii);
		public static int IdleTimeInTicks  {
			 get {
				int returnval = 0;
				LASTINPUTINFO lii = new LASTINPUTINFO();
				lii.cbSize = Marshal.SizeOf(lii);	
				if (GetLastInputInfo(ref lii)) {
					returnval = Environment.TickCount - lii.dwTime;
				} 
				return returnval;
			}
		}
	}
}
