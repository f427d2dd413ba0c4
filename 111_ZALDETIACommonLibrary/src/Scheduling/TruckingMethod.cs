using System;

namespace ZALDETIA.CommonLibrary.Scheduling
{
    /// <summary>
    /// An object that represents a TruckingMethod in the system
    /// </summary>
    public class TruckingMethod
    {
        /// <summary>
        /// GUID that represents the TruckingMethodID of this object
        /// </summary>
        private Guid gTruckingMethodID;
        /// <summary>
        /// Name of the TruckingMethod
        /// </summary>
        private string sName;
        /// <summary>
        /// Notes associated with the TruckingMethod
        /// </summary>
        private string sNotes;

        /// <summary>
        /// Creates a new instance of the TruckingMethod class
        /// </summary>
        public TruckingMethod()
        {
            //just setup the defaults.
            gTruckingMethodID = Guid.Empty;
            // Name and notes start as empty strings, so they can be used without a null check
            // until a setter assigns null. The setters do no validation.
            sName = "";
            sNotes = "";
        }

        /// <summary>
        /// Gets or Sets the TruckingMethodID of this object
        /// </summary>
        public Guid TruckingMethodID
        {
            // Guid.Empty means no ID has been assigned yet.
            get { return gTruckingMethodID; }
            set { gTruckingMethodID = value; }
        }

        /// <summary>
        /// Gets or Sets the Name asssociated with this object
        /// </summary>
        public string Name
        {
            get { return sName; }
            set { sName = value; }
        }

        /// <summary>
        /// Gets or Sets the notes associated with this object
        /// </summary>
        public string Notes
        {
            get { return sNotes; }
            set { sNotes = value; }
        }

    }

}
