/*
 * Holds one part number for a DataDefinition's Parts list. The parameterless constructor, which
 * the DataDefinition loader uses, leaves PartNumber null until it is set.
 */
#region Namespaces

using ZALDETIA.CommonLibrary;

#endregion
namespace ZALDETIA.SchedulerNET
{
    public class DataDefinitionPart
    {
        #region Zone - Private Variables
        private string m_sPartNumber;
        #endregion

        public DataDefinitionPart()
        {
        }
        public DataDefinitionPart(string PartNumber)
        {
            this.m_sPartNumber = PartNumber;
        }

        public string PartNumber
        {
            get { return this.m_sPartNumber; }
            set { this.m_sPartNumber = value; }
        }

    }
}
