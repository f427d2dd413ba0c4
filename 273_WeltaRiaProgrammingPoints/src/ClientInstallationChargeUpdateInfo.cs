/*
 * Carries one quote ID, its manufacturer, dealer and customer installation charges, and an
 * installer type code, together with the application object.
 */
using System;
using ZALDETIA.ApplicationObject;

namespace WeltaRia.ProgrammingPoints
{
	public class ClientInstallationChargeUpdateInfo : BaseProgrammingPointParams
	{
		/// <summary>
		/// The parameter names match the property names, so each assignment needs the this.
		/// qualifier to target the property.
		/// </summary>
		public ClientInstallationChargeUpdateInfo(Guid QuoteId, double ManufacturerCharge, double DealerCharge, double CustomerCharge, int InstallerType, clsApplicationObject appObject) :
			base(appObject)
		{
			this.QuoteId = QuoteId;
			this.ManufacturerCharge = ManufacturerCharge;
			this.DealerCharge = DealerCharge;
			this.CustomerCharge = CustomerCharge;
			this.InstallerType = InstallerType;
		}

		public Guid QuoteId { get; set; }
		public double ManufacturerCharge { get; set; }
		public double DealerCharge { get; set; }
		public double CustomerCharge { get; set; }
		public int InstallerType { get; set; }
	}
}
