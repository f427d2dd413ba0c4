/*
 * Carries one named instruction for an assembly: the assembly's integer id, a name, a string value
 * and an instruction type, all set freely through the properties with no checks.
 */
using System;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.TrackingShared
{
	/// <summary>
	/// Summary description for AssemblyInstruction.
	/// </summary>
	public class AssemblyInstruction
	{
		private int m_gAssemblyID;
		private string m_sName;
		private string m_sValue;
		private InstructionTypes m_eType;

		public AssemblyInstruction()
		{
			m_gAssemblyID = 0;
			m_sName = null;
			m_sValue = null;
			// Type starts at InstructionTypes.None until a caller assigns one.
			m_eType = InstructionTypes.None;
		}

		public int AssemblyID
		{
      		get{ return m_gAssemblyID; }
      		set{ m_gAssemblyID=value; }
		}

		public string Name
		{
      		get{ return m_sName; }
      		set{ m_sName=value; }
		}

		public string Value
		{
			get{ return m_sValue; }
			set{ m_sValue=value; }
		}

		public InstructionTypes Type
		{
      		get{ return m_eType; }
      		set{ m_eType=value; }
		}

		public override string ToString()
		{
			// Only the name is shown; the value and type do not appear in the text.
			return m_sName;
		}

    		

	}//eof class
}
