/*
 * Defines two plain value structs. The first is a four-part version number that can be flattened
 * into one integer. The second holds connection strings, table names and flags, with one derived
 * property that formats the database and server named in the connection string.
 */
using System;
using ZALDETIA.CommonLibrary;
using WeltaRia;

namespace ZALDETIA.BOMGenerator.Logic
{
	public struct VersionDetails
	{
		public int Major;
		public int Minor;
		public int Build;
		public int Revision;

		public int NumericVersion
		{
			get
			{
				return Convert.ToInt32(Major.ToString() + Minor.ToString() + Build.ToString() + Revision.ToString());
			}
		}
	}

	public struct HelperClassSettings
	{
		public string ConnectionString;
		public string MasterDBConnectionString;
		public bool CannotUpdateConnectionString;
		public string HelpLogo;
		public PKToolsConfig ToolsConfig;
		public string DatabaseNameAndServer
		{
			get
			{
				// A null or empty connection string gives an empty result instead of being parsed.
				if (this.ConnectionString == null || this.ConnectionString.Length == 0) return "";
				string s1 = SQLHelper.GetConnectionStringField(this.ConnectionString,"database");
				string s2 = SQLHelper.GetConnectionStringField(this.ConnectionString,"server");
				// Produces text such as "Parts on Srv1" for database Parts on server Srv1.
				return s1 + " on " + s2;
			}
		}
		/// <summary>
		/// The fields from here down only carry table names and flags; nothing in this struct reads
		/// or checks them.
		/// </summary>
		public string CreateTablesXMLFilename;
		public string ShortDescriptionIDTableName;
		public string ShortDescriptionTypesTableName;
		public string AssemblyTableName;
		public string InstructionTableName;
		public string PartTableName;
		public string InstructionClassificationTableName;
		public string AssemblyTypeTableName;
		public string InstructionTypeTableName;
		public string AssemblyInstructionToValueRuleTableName;
		public string AssemblyPartToValueRuleTableName;
		public string AssemblyPartIDToValueRuleTableName;
		public string PartInstructionToValueRuleTableName;
		public string ValueRuleTableName;
		public string ValueRuleToVirtualFunctionTableName;
		public string ValueRuleToStoredProcedureTableName;
		public string CompoundValueRuleToValueRuleTableName;
		public string VirtualFunctionTableName;
		public string VirtualFunctionParameterTableName;
		public string VirtualFunctionToVirtualFunctionParameterTableName;
		public string StoredProcedureTableName;
		public string ShortDescriptionToAssemblyTableName;
		public string ShortDescriptionToAssemblyInstructionTableName;
		public string ShortDescriptionToAssemblyPartTableName;
		public string ShortDescriptionToPartInstructionTableName;
		public bool InternalUser;
		public bool IsDeployed;
	}
}
