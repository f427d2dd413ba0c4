/*
 * Describes a machine part using public fields plus a Length property, whose setter also sets
 * LengthSpecified so callers can tell an unset length from an explicit 0.0.
 */
namespace ZALDETIA.SchedulerNET
{
	/// <summary>
	/// Summary description for MachinePart.
	/// </summary>
	using System.Data.SqlClient;
	using ZALDETIA.CommonLibrary;

	public class MachinePart
	{
		public MachinePart()
		{
		}

		public int				ID;
		public int				MachineID;
		public string			PartNumber;
		public string			FixtureGroup;
		private double			m_fLength;
		public bool				LengthSpecified;

		public double Length
		{
			get
			{
				return m_fLength;
			}
			set 
			{
				m_fLength = value;
				LengthSpecified = true;
			}
		}
	}
}
