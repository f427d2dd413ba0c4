/*
 * Plain data holder for one part's place in an assembly sequence, linked by part and
 * assembly-sequence IDs, with no serialization logic of its own.
 */
using System;
using ZALDETIA.CommonLibrary.Scheduling;


namespace ZALDETIA.CommonLibrary.Scheduling
{
	/// <summary>
    /// Unfortunately, this can't use a base serialization because of the way the web services 
    /// serialize objects.
	/// </summary>
	public class PartSequence
	{
		/// <summary>
		/// SequenceNumber starts at -1, so a new instance displays as "-1". Every other property
		/// keeps its language default.
		/// </summary>
		public PartSequence()
		{
			this.SequenceNumber = -1;
		}

		public override string ToString()
		{
			return this.SequenceNumber.ToString();
		}

        public int             PartSequenceID { get; set; }
        public int             AssemblySequenceID { get; set; }
		public int             SequenceNumber { get; set; }
		public OrderItemStatus Status { get; set; }
		public bool            SpecialOrder { get; set; }
		public string          Location { get; set; }
		public string          Cart { get; set; }
		public string          Bin { get; set; }
		public int             BatchID { get; set; }
		public DateTime        LastUpdated { get; set; }
        public int             PartID { get; set; }
        public string          PartCode { get; set; }
        public bool            Completed { get; set; }
    }

   
}
