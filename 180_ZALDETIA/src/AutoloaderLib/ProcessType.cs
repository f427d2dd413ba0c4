/*
 * Names process kinds by explicit consecutive codes 1 to 16, with None as 0. Because each value is
 * written out, the next free number for a new member is 17.
 */
using System.Diagnostics.CodeAnalysis;

#pragma warning disable 1591    // do not require xml comments for all public members

namespace ZALDETIA.AutoloaderLib
{
	public enum ProcessType
	{
		None = 0,
		Configurator = 1,
		Application = 2,
		PK = 3,
		CenterPointDB = 4,
		ReportingDB = 5,
		DBIntegration = 6,
		ConfiguratorsEntry = 7,
		FileCopy = 8,
		Additional = 9,
		SqlToAccess = 10,
		ZipFiles = 11,
		BrandedDatabase = 12,
		BrandedDatabaseAdditional = 13,
		ApplicationInstall = 14,
		PKVendorDBs = 15,
	    FilteringRules = 16
	}
}
