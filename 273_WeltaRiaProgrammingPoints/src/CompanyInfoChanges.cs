/*
 * Holds a company name and two integration identifiers as plain strings, and the constructor
 * starts all three at null rather than at empty text.
 */
using ZALDETIA.CommonLibrary;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    public class CompanyInfoChanges
    {
        public CompanyInfoChanges()
        {
            this.CompanyName = null;
            this.IntegrationID = null;
            this.IntegrationID2 = null;
        }

        public string CompanyName { get; set; }
        public string IntegrationID { get; set; }
        public string IntegrationID2 { get; set; }
    }
}
