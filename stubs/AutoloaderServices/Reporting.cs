// The stand-in's reporting database: what the client's Autoloader downloads as "\Reporting.mdb" (a zip holding
// Reporting.db3, encrypted with the password GetReportingDBPassword gives) and 106 opens with that password.
using System;
using System.Data.SQLite;
using System.IO;
using System.IO.Compression;

namespace AutoloaderServices
{
    public static partial class Program
    {
        /// <summary>The reporting database's password, reporting.txt of the server folder; a new one the first time.</summary>
        private static string ReportingPassword()
        {
            string sFile = Path.Combine(s_sFolder, "reporting.txt");
            if (!File.Exists(sFile))
                File.WriteAllText(sFile, Guid.NewGuid().ToString("N"));
            return File.ReadAllText(sFile).Trim();
        }

        /// <summary>
        /// The zip of the reporting database, made once: Reporting.db3 from Reporting.sql and the report layouts beside this
        /// program (NAME.rpx, the layout of the report of that name), encrypted with the reporting password, at the version
        /// of reportingversion.txt.
        /// </summary>
        private static string ReportingDatabase()
        {
            string sZip = Path.Combine(s_sFolder, "Reporting.mdb.zip");
            if (File.Exists(sZip))
                return sZip;
            string sDatabase = Path.Combine(s_sFolder, "Reporting.db3");
            File.Delete(sDatabase);
            using (SQLiteConnection oConnection = new SQLiteConnection(string.Format("Data Source={0}; Version=3; Password={1};", sDatabase, ReportingPassword())))
            {
                oConnection.Open();
                using (SQLiteCommand oCommand = oConnection.CreateCommand())
                {
                    oCommand.CommandText = File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Reporting.sql"));
                    oCommand.ExecuteNonQuery();
                    oCommand.CommandText = "UPDATE Reports SET XMLDefinition = @layout WHERE Name = @name";
                    foreach (string sLayout in Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory, "*.rpx"))
                    {
                        oCommand.Parameters.Clear();
                        oCommand.Parameters.AddWithValue("@layout", File.ReadAllText(sLayout));
                        oCommand.Parameters.AddWithValue("@name", Path.GetFileNameWithoutExtension(sLayout));
                        oCommand.ExecuteNonQuery();
                    }
                    oCommand.Parameters.Clear();
                    oCommand.CommandText = "INSERT INTO DatabaseVersion (CurrentVersion) VALUES (@version)";
                    oCommand.Parameters.AddWithValue("@version", int.Parse(ServerData("reportingversion.txt", "0").Trim()));
                    oCommand.ExecuteNonQuery();
                }
            }
            using (ZipArchive oArchive = ZipFile.Open(sZip, ZipArchiveMode.Create))
                oArchive.CreateEntryFromFile(sDatabase, "Reporting.db3");
            return sZip;
        }
    }
}
