/*
 * Holds one imported line item: a comment, a float quantity, an integer line number and the raw
 * import XML. All are plain get/set properties that start empty or zero, with no serialization of
 * their own.
 */
namespace ZALDETIA.CommonLibrary
{
	public class EDILineItemsStruct
    {
		#region Constructor
		public EDILineItemsStruct()
		{
			sComment=	"";
			fLineQty=	0;
			sImportXML="";
			iLINumber=0;
		}

		#endregion

		#region Properties
		public string Comment
		{
			get{return sComment;}
			set{sComment=value;}
		}
		public float LineQty	
		{
			get{return fLineQty;}
			set{fLineQty=value;}
		}
		public int LINumber
		{
			get{return iLINumber;}
			set{iLINumber=value;}
		}
		public string ImportXML
		{
			get{return sImportXML;}
			set{sImportXML=value;}
		}
		#endregion


		#region private members
		private string sComment;
		private float fLineQty;
		private string sImportXML;
		private int iLINumber;
		#endregion
	}
}
