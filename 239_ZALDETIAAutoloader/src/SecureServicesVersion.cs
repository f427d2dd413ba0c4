using System;

namespace ZALDETIA.Autoloader
{
    /// <summary>
    /// Version number for the <b>SecureServices</b> Web Service.
    /// <para>As new versions of the SecureServices webservice are created, update this class and the web method documentation with the new version changes</para>
    /// </summary>
    public enum SecureServicesVersion
    {
        /// <summary>
        /// The first version of the SecureServices webservice.
        /// <para>
        /// This is NOT an opened versioned webservice, so once this is released, any changes will be IMMEDIATELY released for everyone to use. 
        /// </para>
        /// </summary>
        Base = 1,

        //if your web services have changed, Add an extra version number here with a comment
        ///<summary>
        ///Version update for initial changes
        ///</summary>
        InitialChanges,
    }

}
