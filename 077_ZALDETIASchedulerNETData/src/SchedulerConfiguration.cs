namespace ZALDETIA.SchedulerNET
{
    /// <summary>The scheduler's settings that its data layer reads: connections, schema and lock timings.</summary>
    public class SchedulerConfiguration
    {
        public bool UseFENMEROSchema { get; set; }
        public string FENMEROConnectionString { get; set; }
        public string SchedulerConnectionString { get; set; }
        public string CenterpointConnectionString { get; set; }
        public int CommandTimeOut { get; set; }
        /// <summary>The row lock lifetime sent to the lock procedure; zero or less sends none.</summary>
        public double RowLockExpiration { get; set; }
    }
}
