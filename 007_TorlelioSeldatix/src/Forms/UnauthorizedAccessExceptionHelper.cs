using System;
using System.IO;
using System.Windows.Forms;

namespace Torlelio.Seldatix.Forms
{
	/// <summary>
	/// Tells whether the current user may write to a folder, and explains what to do when not.
	/// Used before a configuration (.txc) file is saved to the Save and Restore folder.
	/// </summary>
	public class UnauthorizedAccessExceptionHelper
	{
		/// <summary>
		/// Writes and deletes a scratch file in the folder: true when both work. This answers for
		/// the user as the system sees him, whatever the access lists say, and on systems without
		/// them too.
		/// </summary>
		public bool CurrentUserHasWriteAccessToDirectory(string path)
		{
			string probe = Path.Combine(path, "~write-test-" + Guid.NewGuid().ToString("N") + ".tmp");
			try
			{
				using (FileStream stream = File.Create(probe, 1, FileOptions.DeleteOnClose))
				{
				}
				return true;
			}
			catch (UnauthorizedAccessException)
			{
				return false;
			}
			catch (IOException)
			{
				return false;
			}
		}

		/// <summary>
		/// Explains that the folder is not writable for this user and how to change that.
		/// </summary>
		public void ShowHelp(string path)
		{
			MessageBox.Show(
				"Seldatix cannot write to the folder\r\n\r\n" + path + "\r\n\r\n" +
				"Your user account does not have permission to create files there. " +
				"Ask your administrator to give your account write permission on this folder, " +
				"or run Seldatix as a user who has it.",
				"Folder Access Denied",
				MessageBoxButtons.OK,
				MessageBoxIcon.Warning);
		}
	}
}
