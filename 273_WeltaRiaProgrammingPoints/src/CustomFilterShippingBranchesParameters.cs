/*
 * Plain bag of settable values for filtering shipping branches. It holds the branch list to work
 * on, a complete branch list, a data access object, a client ID and a connection string.
 */
using System;
using ZALDETIA.CommonLibrary;
using IDA = ZALDETIA.IDataAccess;
using RDA = ZALDETIA.RemoteDataAccess;

namespace WeltaRia.ProgrammingPoints
{
	public class CustomFilterShippingBranchesParameters
	{
		#region Properties

		public ShippingBranchList ShippingBranchList { get; set; }
		public ShippingBranchList CompleteShippingBranchList { get; set; }
		public IDA.ARemoteDataAccessSQL RemoteDataAccess { get; set; }
		public Guid ClientID { get; set; }
		public string SQLServerConnectionString { get; set; }

		#endregion
	}
}
