/*
 * Resolves the fixed database path under the machine-wide application data folder and copies that
 * file to a destination the caller chooses.
 */
using System;
using System.Windows.Forms;

namespace Torlelio.Seldatix.Data.Export
{
	/// <summary>
	/// Copies the program's database file (the path SeldatixForm uses).
	/// </summary>
	public class CopyDatabase
	{
		private string databaseLocation;
		public CopyDatabase()
		{
			this.databaseLocation=Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + @"\Torlelio\Seldatix\Data\seldatix.mdb";
		}
		public string DatabaseLocation
		{
			get{return this.databaseLocation;}
		}
		public void MakeACopy(string path)
		{
			try
			{
				// The two-argument File.Copy fails if the destination file already exists, so an
				// existing file is never overwritten.
				System.IO.File.Copy(this.databaseLocation,path);
			}
			catch(System.Exception ex)
			{
				// The failure is rethrown as a plain Exception that carries only the original
				// message.
				throw new System.Exception(ex.Message);
			}
		}
	}
}
