/*
 * Plain data holder for a repository function entry: ID, Name, FunctionName, Version, Description,
 * FunctionXML and an ExistsInSystem flag. Each is a bare get/set field with no validation.
 */
using System;
using System.Data.SqlClient;
using System.Xml.Serialization;
using System.ComponentModel;
using System.Windows.Forms;

namespace ZALDETIA.BOMGenerator.Logic.DataObjects.VirtualFunctionObjects
{
	public class RepositoryFunction
	{
		#region Class Constructor
		/// <summary>
		/// Only ID, Name and Version start as empty strings. FunctionName, Description and
		/// FunctionXML stay null, and ExistsInSystem stays false, until they are set.
		/// </summary>
		public RepositoryFunction()
		{
			ID = "";
			Name = "";
			Version = "";
		}
		#endregion

		public string ID
		{
			get { return sID; }
			set { sID = value; }
		}

		public string Name
		{
			get { return sName; }
			set { sName = value; }
		}

		public string FunctionName
		{
			get { return sFunctionName; }
			set { sFunctionName = value; }
		}

		public string Version
		{
			get { return sVersion; }
			set { sVersion = value; }
		}

		public string Description
		{
			get { return sDescription;}
			set { sDescription = value; }
		}

		public string FunctionXML
		{
			get { return sFunctionXML; }
			set { sFunctionXML = value; }
		}

		public bool ExistsInSystem
		{
			get { return bExistsInSystem; }
			set { bExistsInSystem = value; }
		}

		private string sID;
		private string sName;
		private string sFunctionName;
		private string sVersion;
		private string sDescription;
		private string sFunctionXML;
		private bool bExistsInSystem;
	}
}
