/*
 * Describes one virtual function: ID, Name, FunctionName, a repository flag and version, a script
 * string and its own VirtualFunctionParameterList. ToString returns FunctionName, so anything that
 * formats the object as text shows that name.
 */
using System.Data.SqlClient;
using System.Xml.Serialization;
using System.Windows.Forms;

namespace ZALDETIA.BOMGenerator.Logic.DataObjects.VirtualFunctionObjects
{
	public class VirtualFunction
	{
		/// <summary>
		/// Sets every string except Script to empty and creates an empty parameter list, so
		/// FunctionParameters is non-null right after this constructor.
		/// </summary>
		public VirtualFunction()
		{
			sID = "";
			sName = "";
			sFunctionName = "";
			bRepositoryFunction = false;
			sRepositoryVersion = "";
			oFunctionParameters = new VirtualFunctionParameterList();
		}

		/// <summary>
		/// Copies the scalar fields and rebuilds the parameter list through
		/// VirtualFunctionParameterList's copy constructor, so the copy gets its own parameter
		/// objects. RepositoryVersion and Script are not copied and stay null.
		/// </summary>
		public VirtualFunction(VirtualFunction SourceVirtualFunction)
		{
			this.sID = SourceVirtualFunction.ID;
			this.sName = SourceVirtualFunction.Name;
			this.sFunctionName = SourceVirtualFunction.FunctionName;
			this.bRepositoryFunction = SourceVirtualFunction.RepositoryFunction;
			this.oFunctionParameters = new VirtualFunctionParameterList(SourceVirtualFunction.FunctionParameters);
		}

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
		public bool RepositoryFunction
		{
			get
			{
				return bRepositoryFunction;
			}
			set
			{
				bRepositoryFunction = value;
			}
		}
		public string RepositoryVersion
		{
			get { return sRepositoryVersion; }
			set { sRepositoryVersion = value; }
		}
		public VirtualFunctionParameterList FunctionParameters
		{
			get { return oFunctionParameters; }
			set { oFunctionParameters = value; }
		}
		public string Script
		{
			get { return sScript; }
			set { sScript = value; }
		}

		public override string ToString()
		{
			return sFunctionName;
		}

		private string sID;
		private string sName;
		private string sFunctionName;
		private bool bRepositoryFunction;
		private string sRepositoryVersion;
		private VirtualFunctionParameterList oFunctionParameters;
		private string sScript;
	}
}
