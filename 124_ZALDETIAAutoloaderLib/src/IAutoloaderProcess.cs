namespace WeltaRia
{
    /// <summary>
    /// A process that the library runs over the local database after its schema updates, such as PostProcess.
    /// </summary>
    public interface IAutoloaderProcess
    {
        bool RunProcess(string databaseLocation, string sRowsUpdaterXmlFile, string sSchemaUpdaterXmlFile, int FirstVersionToApply, int LastVersionToApply, int SetNumber, ZALDETIA.AutoloaderLib.ApplyingDBSchemaUpdateCallback ApplyingDBSchemaUpdateCallback, string Password = null);
    }
}
