/*
 * Updates the database schema at DatabaseLocation to a version using XMLSource.
 */
using System;

namespace ZALDETIA.AutoloaderLib
{
	public interface IDBSchemaUpdater
	{
		string DatabaseLocation { get; set; }
		string XMLSource { set; }
		Boolean UpdateDatabaseSchema(Int32 version, int SetNumber, string Password);
	}
}
