/*
 * Immutable pairing of a logging level with message text, meant for DataAccess's optional logging
 * callback.
 */
namespace FENMERO.UnitConfigurationDataAccess
{
	public class UnitDataAccessLoggingMessage
	{
		public UnitDataAccessLoggingMessage(UnitDataAccessLoggingLevel level, string message)
		{
			Level = level;
			Message = message;
		}

		public string Message { get; }
		public UnitDataAccessLoggingLevel Level { get; }
	}
}
