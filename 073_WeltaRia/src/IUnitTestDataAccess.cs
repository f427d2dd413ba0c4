using ZALDETIA.CommonLibrary.NameValue;

namespace WeltaRia
{
    /// <summary>
    /// A interface to return data for UnitTest
    /// </summary>
    public interface IUnitTestDataAccess
    {
        /// <summary>
        /// Returns a clsNameValueList of all WSIDs and their names
        /// </summary>
        /// <param name="VisibleUnitsOnly">A boolean that indicates only visible units should be included</param>
        /// <returns>A clsNameValueList of all WSIDs and their names</returns>
        clsNameValueList GetAllWSID(bool VisibleUnitsOnly);

        /// <summary>
        /// Initializes the Data
        /// </summary>
        /// <param name="DataBaseLocation">The database connection string</param>
        void Initialize(string DataBaseLocation);

        /// <summary>
        /// Dispose the SQL connection
        /// </summary>
        void Dispose();

        /// <summary>
        /// Returns a list of QuickCode objects that have been configured
        /// </summary>
        /// <param name="ConfigurableParts">true to return configurable parts</param>
        /// <returns>A list of QuickCode objects</returns>
        QuickCodeList GetAllConfiguredQuickCodes(bool ConfigurableParts);

        /// <summary>
        /// Returns the xml of a QuickCode
        /// </summary>
        /// <param name="QuickCodeID">The QuickCodeID</param>
        /// <returns>The XML of a QuickCode</returns>
        string GetConfiguredQuickCodeXML(string QuickCodeID);


    }
}
