/*
 * Keeps one LineItemMasterLineNumber per major number and files minor numbers under it, on top of
 * a binary-serializable list base that is told the child type and format version through the two
 * overridden properties.
 */
using System;
using System.Xml.Serialization;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// This class is a list that is used to store LineItemMasterLineNumber objects.
    /// </summary>
	public class LineItemMasterLineNumbers : WELLERIABinarySerializationList<LineItemMasterLineNumber>
	{
		private const short m_iBinarySerializeVersion = 1;

        /// <summary>
        /// Adds a new lineItemNumber object properly.
        /// </summary>
        /// <param name="majorNumber">i.e. 1, for 1.1</param>
        /// <param name="minorNumber">i.e. 1, for 1.1</param>
        public void AddItem(int majorNumber, int minorNumber)
        {
            // Example: AddItem(1,1), AddItem(1,2), AddItem(2,1) leaves two entries, 1 holding [1,
            // 2] and 2 holding [1]; a repeated minor number is added again rather than skipped.
            LineItemMasterLineNumber master = GetLineItemMaster(majorNumber);

            if (master == null)
            {
                master = new LineItemMasterLineNumber();
                master.LineNumber = majorNumber;
                base.Add(master);
            }

            master.LineItemNumbers.Add(minorNumber);
        }

        public LineItemMasterLineNumber GetLineItemMaster(int majorNumber)
        {
            LineItemMasterLineNumber master = null;

            // Linear search that returns the first entry with a matching major number, or null
            // when none matches.
            foreach (LineItemMasterLineNumber lineitemNumber in this)
            {
                if (lineitemNumber.LineNumber == majorNumber)
                {
                    master = lineitemNumber;
                    break;
                }
            }

            return master;

        }

		protected override short BinarySerializeVersion
		{
			get {return m_iBinarySerializeVersion ;}
		}

		protected override Type ChildObjectType
		{
			get {return typeof(LineItemMasterLineNumber) ;}
		}
	}
}
