/*
 * Work station window that implements the AWorkStationWindow members with plain backing fields. It
 * links a window and its library object to BOM entries, manufacturing BOM parts, instructions, an
 * order number, four report fields and used capacity.
 */
using System.Collections;










namespace WeltaRia

{
    public class WorkStationWindow : AWorkStationWindow

    {

        #region private properties



		private string name;

		private AWindow window;

		private ArrayList boms;

		private MIREVELLibrary libraryobject;

		private ArrayList mbomparts;

		private ArrayList instructions;

		private string ordernumber;

		private string reportField1;

		private string reportField2;

		private string reportField3;

		private string reportField4;

		private int capacityused;

		private ZALDETIA.CommonLibrary.ClientInfo oClientInfo;



		#endregion



		#region abstract elements of AWorkStationWindow



		/// <summary>
		/// The three lists start empty, so callers can add to them straight away. The strings,
		/// window, library object and client info stay null, and capacity stays zero, until they
		/// are set.
		/// </summary>
		public WorkStationWindow()

        {

            boms = new ArrayList();

            mbomparts = new ArrayList();

            instructions = new ArrayList();

        }



        public override ZALDETIA.CommonLibrary.ClientInfo clientInfo { get => oClientInfo; set => oClientInfo = value; }



        public override ArrayList MBomParts { get => mbomparts; set => mbomparts = value; }



        public override ArrayList Instructions { get => instructions; set => instructions = value; }



        public override string OrderNumber { get => ordernumber; set => ordernumber = value; }



        public override string ReportField1 { get => reportField1; set => reportField1 = value; }



        public override string ReportField2 { get => reportField2; set => reportField2 = value; }



        public override string ReportField3 { get => reportField3; set => reportField3 = value; }



        public override string ReportField4 { get => reportField4; set => reportField4 = value; }



        public override int CapacityUsed { get => capacityused; set => capacityused = value; }



        public override string Name { get => name; set => name = value; }



        /// <summary>
        /// Setters store the given list as it is, replacing the one built in the constructor, even
        /// when it is null.
        /// </summary>
        public override ArrayList BOM { get => boms; set => boms = value; }



        public override AWindow Window { get => window; set => window = value; }



        public override MIREVELLibrary LibraryObject { get => libraryobject; set => libraryobject = value; }



        /// <summary>
        /// This overrides the abstract member with an empty body, so calling it has no effect.
        /// </summary>
        public override void TransferSortLogic()

        {



        }



		#endregion

    }

}
