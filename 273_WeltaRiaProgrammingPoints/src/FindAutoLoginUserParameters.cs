/*
 * Holds the credentials that an auto-login lookup fills in, with the application object as its
 * only input.
 */
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    public class FindAutoLoginUserParameters : BaseProgrammingPointParams
    {
        #region constructors
        /// <summary>
        /// Constructor
        /// </summary>
        public FindAutoLoginUserParameters(clsApplicationObject appObject)
            : base(appObject)
        {
            // Both values start as empty strings, not null. If nothing assigns them, readers get
            // empty strings and no null check is needed.
            UserName = string.Empty;
            Password = string.Empty;
        }
        #endregion

        #region properties

        /// <summary>
        /// Windows Login for User
        /// </summary>
        public string UserName { get; set; }

        /// <summary>
        /// Logged user password
        /// </summary>
        public string Password { get; set; }
        #endregion

    }
}
