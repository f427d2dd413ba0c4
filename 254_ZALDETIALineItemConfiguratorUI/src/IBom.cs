/*
 * Contract for a bill-of-materials editor: initialize it with application and line item data, load
 * or generate BOM XML, and check validity.
 */
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.LineItemConfigurator.UI
{
	/// <summary>
	/// Summary description for IBom.
	/// </summary>
	public interface IBom
	{
		string GenerateBOMXML();
		void LoadBOM(string sXML);
		void Initialize(ZALDETIA.ApplicationObject.clsApplicationObject appObject, clsLineItemMaster LineItemMaster, bool bManufacturer, bool UseLineItemDescriptionInTemplate);
		bool ValidData();	
	}
}
