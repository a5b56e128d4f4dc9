using System;
using System.IO;
using Mono.Data.Sqlite;

namespace Seldatix.TestSupport
{
	/// <summary>
	/// Makes a fresh program database where the program looks for it
	/// (CommonApplicationData\Torlelio\Seldatix\Data\seldatix.mdb; /usr/share/... under Mono):
	/// a SQLite file, read through the Jet OLE DB stand-in (stubs/JetOleDb).
	/// </summary>
	public static class TestDatabase
	{
		/// <summary>The file the program opens.</summary>
		public static string DefaultPath
		{
			get
			{
				string common = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData);
				return Path.Combine(Path.Combine(Path.Combine(Path.Combine(common, "Torlelio"), "Seldatix"), "Data"), "seldatix.mdb");
			}
		}

		/// <summary>(Re)creates the database at version 36 from the schema that ships with the program.</summary>
		public static string Create()
		{
			return CreateFrom(RepositoryFile("007_TorlelioSeldatix/src/Database/seldatix.sql"));
		}

		/// <summary>
		/// (Re)creates the database from the given SQL file (e.g. a version-1 base for DBUpdater).
		/// A relative path is taken from the repository root.
		/// </summary>
		public static string CreateFrom(string sqlFile)
		{
			if (!Path.IsPathRooted(sqlFile))
				sqlFile = RepositoryFile(sqlFile);
			string path = DefaultPath;
			Directory.CreateDirectory(Path.GetDirectoryName(path));
			File.Delete(path);
			File.Delete(path + "-journal");
			using (SqliteConnection connection = new SqliteConnection("Data Source=" + path + ";Version=3;Pooling=False"))
			{
				connection.Open();
				using (SqliteCommand command = new SqliteCommand(File.ReadAllText(sqlFile), connection))
					command.ExecuteNonQuery();
			}
			return path;
		}

		/// <summary>A file of the repository, found by going up from the test's output folder.</summary>
		public static string RepositoryFile(string relativePath)
		{
			for (DirectoryInfo dir = new DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory); dir != null; dir = dir.Parent)
			{
				string candidate = Path.Combine(dir.FullName, relativePath);
				if (File.Exists(candidate))
					return candidate;
			}
			throw new FileNotFoundException("Not found above " + AppDomain.CurrentDomain.BaseDirectory, relativePath);
		}
	}
}
