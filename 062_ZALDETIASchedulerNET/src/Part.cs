/*
 * Holds the identifying and quantity data of one part, such as its codes, work order number, job
 * name and sequence ID, as plain settable properties with no validation.
 */
namespace ZALDETIA.SchedulerNET
{
    public class Part
    {
        private int m_iPartID;
        private int m_iParentAssmID;
        private string m_sCode;
        private string m_sWorkOrderNumber;
        private double m_fValue;
        private bool m_bSpecialOrder;
        private string m_sJobName;
        private string m_sLIMNumber;
        private string m_sLINumber;
        private int m_iPartSequenceID;
        private double m_fAvailableQty;

        /// <summary>
        /// The empty constructor leaves every field at its type default: ints and doubles 0,
        /// SpecialOrder false, and all strings null rather than empty, so callers that concatenate
        /// or compare them must allow for null.
        /// </summary>
        public Part()
        {
        }

        public int PartID
        {
            get { return m_iPartID; }
            set { m_iPartID = value; }
        }

        public int ParentAssmID
        {
            get { return m_iParentAssmID; }
            set { m_iParentAssmID = value; }
        }

        public string Code
        {
            get { return m_sCode; }
            set { m_sCode = value; }
        }

        /// <summary>
        /// Value is a double with no unit or range enforced here.
        /// </summary>
        public double Value
        {
            get    { return m_fValue; }
            set    { m_fValue = value; }
        }

        public bool SpecialOrder
        {
            get { return m_bSpecialOrder; }
            set { m_bSpecialOrder = value; }
        }

        public string WorkOrderNumber
        {
            get { return m_sWorkOrderNumber; }
            set { m_sWorkOrderNumber = value; }
        }

        public int PartSequenceID
        {
            get { return m_iPartSequenceID; }
            set { m_iPartSequenceID = value; }
        }

        public string JobName
        {
            get { return m_sJobName; }
            set { m_sJobName = value; }
        }

        public string LIMNumber
        {
            get { return m_sLIMNumber; }
            set { m_sLIMNumber = value; }
        }

        public string LINumber
        {
            get { return m_sLINumber; }
            set { m_sLINumber = value; }
        }

        /// <summary>
        /// Exposes m_fAvailableQty under the name AvailablePartQty; as a double it keeps fractional
        /// quantities such as 2.5 unchanged.
        /// </summary>
        public double AvailablePartQty
        {
            get { return m_fAvailableQty; }
            set { m_fAvailableQty = value; }
        }
    }
}
