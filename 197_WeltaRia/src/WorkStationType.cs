using ZALDETIA.CommonLibrary;

namespace WeltaRia
{
    #region WorkStationType
    /// <summary>
    /// Dictates the workstation type (window or mullgroup.  Later additions probably will include
    /// assembly and room workstation types)
    /// </summary>
    public enum WorkStationType
    {
       /// <summary>
       /// Window workstation (a normal ppWorkstation)
       /// </summary>
       Window,
       /// <summary>
       /// A WindowGroupWorkstation
       /// </summary>
       MullGroup
    }
    #endregion
}
