using System;

namespace ZALDETIA.ApplicationConfiguration
{
    /// <summary>
    /// Lists the fields that, when Note Indicators are activated, indicate when the selected Appointment 
    /// Type has special instructions
    /// </summary>
    [Flags]
    public enum ResourceSchedulingAppointmentNoteFields
    {
        /// <summary>
        /// Zero is the default value of a field of this type and means no note field is selected.
        /// </summary>
        None = 0,
        Note1 = 1,
        Note2 = 2,
        Note3 = 3,
        Note4 = 4,
        Note5 = 5,
        Note6 = 6,
    }
}
