using System;
using ZALDETIA.CommonLibrary;
namespace ResourceSchedulingClassLibrary
{
  /// <summary>
  /// Enum of possible contact types.
  /// </summary>
  public enum ContactType
  {
    NoAction,
    SendEmail,
    SendAppointment,
    Customer,
    User,
    None = NoAction
  }

  /// <summary>
  /// Enum to express the fit of an appointment scheduling given its constraints.
  /// </summary>
  public enum ConstraintCheck
  {
    Pass,
    Warn,
    Fail,
    Valid = Pass,
    Warning = Warn,
    Failed = Fail
  }
}
