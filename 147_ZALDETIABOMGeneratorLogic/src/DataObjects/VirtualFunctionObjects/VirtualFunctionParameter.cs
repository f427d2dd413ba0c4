/*
 * Holds one virtual function parameter: its name, its value, an integer Index and an array of
 * standard values. Fields start at their defaults (null strings and array, Index 0) unless a
 * constructor sets them.
 */
using System;
using System.Data.SqlClient;
using System.Xml.Serialization;
using System.Windows.Forms;


namespace ZALDETIA.BOMGenerator.Logic.DataObjects.VirtualFunctionObjects
{
	public class VirtualFunctionParameter
	{
		public VirtualFunctionParameter()
		{
		}

		public VirtualFunctionParameter(string sNewName)
			: this()
		{
			this.sParameterName = sNewName;
		}

		/// <summary>
		/// Copies the name, value and Index. StandardValues is assigned as the same array
		/// reference, so changing an element through either object shows in both.
		/// </summary>
		public VirtualFunctionParameter(VirtualFunctionParameter SourceFunctionParameter)
			: this()
		{
			this.sParameterName = SourceFunctionParameter.ParameterName;
			this.sParameterValue = SourceFunctionParameter.ParameterValue;
			this.iIndex = SourceFunctionParameter.Index;
			this.StandardValues = SourceFunctionParameter.StandardValues;
		}



		public string ParameterName
		{
			get { return sParameterName; }
			set { sParameterName = value; }
		}
		public string ParameterValue
		{
			get { return sParameterValue; }
			set { sParameterValue = value; }
		}
		public int Index
		{
			get { return iIndex; }
			set { iIndex = value; }
		}
		public string[] StandardValues
		{
			get { return sStandardValues; }
			set { sStandardValues = value; }
		}
		private string sParameterName;
		private string sParameterValue;
		private int iIndex;
		private string[] sStandardValues;

	}
}
