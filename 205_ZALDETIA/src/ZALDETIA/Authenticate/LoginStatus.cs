namespace ZALDETIA.Authenticate
{
	/// <summary>
	/// Result of a login attempt
	/// </summary>
	public enum LoginStatus
	{
		/// <summary>
		/// Success and SuccessButPasswordAboutToExpire are the two outcomes that let the login go
		/// through.
		/// </summary>
		Success = 0,
		BadUserNameOrPassword = 1,
		SystemError = 2,
		LastLoginTooOld = 3,
		AlreadyLoggedIn = 4,
		ServerTimeSyncIssue = 5,
		SuccessButPasswordAboutToExpire = 6,
		PasswordExpired = 7,
		NoClients = 8,
		NetworkProblems = 9,
		NeverLoggedIn = 10,
		ForcedLocalLogin = 11,
		LocalDatabaseCorrupt = 12,
		/// <summary>
		/// Local mode chosen on a machine that has never connected to the server.
		/// </summary>
		NoSessionBasedLogin = 13,
		NoDatabase, UsernameAvailable, AccountLocked, Duplicate, RegisterSendEmail, FailActivateUser,
		FailPasswordCreation, FailPreLoginCriteria, Disjoint,
	}
}
