using System;

namespace ZALDETIA.HelperClasses
{
    /// <summary>
    /// Represents a WebCP user object
    /// </summary>
    public class WcpUser
	{
		/// <summary>
		/// Null when the service returns no code for the user.
		/// </summary>
		public String ClaimCode { get; set; }
		public Guid UserId { get; set; }
	}
}
