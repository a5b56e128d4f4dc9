/*
 * Wraps the Windows PlaySound function from winmm.dll to play a sound file by path, either
 * blocking until it finishes or returning at once. It also exposes AddFontResourceA from
 * gdi32.dll. Both overloads pass a null module handle and the SND_FILENAME flag, so the string is
 * read as a file path.
 */
using System;
using System.Runtime.InteropServices;

namespace daldaTor
{
	public class Multimedia
	{
		[DllImport("winmm.dll", EntryPoint = "PlaySound", SetLastError=true)]
		private static extern bool PlaySound(string pszSound, IntPtr hMod, SoundFlags sf); 
		
		[Flags()]
		public enum SoundFlags {
			SND_SYNC			= 0x0000,
			SND_ASYNC			= 0x0001,
			SND_NODEFAULT		= 0x0002,
			SND_MEMORY			= 0x0004,
			SND_LOOP			= 0x0008,
			SND_NOSTOP			= 0x0010,
			SND_NOWAIT			= 0x00002000,
			SND_ALIAS			= 0x00010000,
			SND_ALIAS_ID		= 0x00110000,
			SND_FILENAME		= 0x00020000,
			SND_RESOURCE		= 0x00040004
		} 
		public static void PlaySound(string path) 
		{ 
			PlaySound(path, IntPtr.Zero, SoundFlags.SND_FILENAME); 
		} 
		/// <summary>
		/// When asynchronously is true, SND_ASYNC makes the call return while the sound plays.
		/// Otherwise the call blocks, like the one-argument overload. The bool result is discarded,
		/// so a failed play raises nothing here.
		/// </summary>
		public static void PlaySound(string path, bool asynchronously) {
			if(asynchronously) {
				PlaySound(path, 
					IntPtr.Zero, 
					SoundFlags.SND_ASYNC | SoundFlags.SND_FILENAME); 
			}
			else {
				PlaySound(path, IntPtr.Zero, SoundFlags.SND_FILENAME); 
			}

		}

		[DllImport("gdi32.dll", EntryPoint = "AddFontResourceA", SetLastError=true)] 
		public static extern bool AddFontResourceA(string pszFileName); 



	}
}
