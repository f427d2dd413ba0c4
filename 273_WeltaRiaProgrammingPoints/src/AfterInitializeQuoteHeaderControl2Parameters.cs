using System.Windows.Forms;

using ZALDETIA.ApplicationObject;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Input Parameter for the <see cref="CommonProgrammingPointID.AfterInitializeQuoteHeaderControl2"/> programming point.
    /// </summary>
    public class AfterInitializeQuoteHeaderControl2Parameters
    {
        /// <summary>
        /// Gets/sets the <see cref="Control"/> object
        /// </summary>
        public Control QuoteHeaderControl2 { get; set; }

        /// <summary>
        /// Gets/sets the <see cref="clsApplicationObject"/> object
        /// </summary>
        public clsApplicationObject AppObject { get; set; }
    }

    /// <summary>
    /// Input Parameter for the <see cref="CommonProgrammingPointID.AfterInitializeClientInfo"/> programming point.
    /// </summary>
    public class AfterInitializeClientInfoParameters
    {
        /// <summary>
        /// Gets/sets the <see cref="Form"/> object
        /// </summary>
        public Form ClientInfo { get; set; }
    }

    /// <summary>
    /// Input Parameter for the <see cref="CommonProgrammingPointID.AfterInitializeUserInfo"/> programming point.
    /// </summary>
    public class AfterInitializeUserInfoParameters
    {
        /// <summary>
        /// Gets/sets the <see cref="Form"/> object
        /// </summary>
        public Form UserInfo { get; set; }
    }

    /// <summary>
    /// Input Parameter for the <see cref="CommonProgrammingPointID.AfterInitializeBaseShippingControl"/> programming point.
    /// </summary>
    public class AfterInitializeBaseShippingControlParameters
    {
        /// <summary>
        /// Gets/sets the <see cref="Control"/> object
        /// </summary>
        public Control QuoteHeaderControl { get; set; }
    }
}
