using System;
using System.Windows.Forms;

namespace Torlelio.Seldatix.Data.Export
{
	/// <summary>
	/// Copies the database file whose path is taken from a newly created SeldatixForm.
	/// </summary>
	public class CopyDatabase
	{
		private string databaseLocation;
		public CopyDatabase()
		{
			Forms.SeldatixForm TForm=new Forms.SeldatixForm();
			this.databaseLocation=TForm.DatabaseFilePath;
		}
		public string DatabaseLocation
		{
			get{return this.databaseLocation;}
		}
		public void MakeACopy(string path)
		{
			try
			{
				// Throws if the target file already exists, because overwrite is not allowed.
				System.IO.File.Copy(this.databaseLocation,path);
			}
			catch(System.Exception ex)
			{
				throw new System.Exception(ex.Message);
			}
		}
	}
}
