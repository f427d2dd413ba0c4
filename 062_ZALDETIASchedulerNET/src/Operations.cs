/*
 * Holds one operation record of ID, resource ID, name and hours; the constructor sets zero and
 * empty-string defaults, and ToString shows the name alone.
 */
namespace ZALDETIA.SchedulerNET
{
	public class Operations
	{
		private int myID;
		private int myRscID;
		private string myName;
		private double myHours;
		
		public Operations()
		{	
			myID=0;
			myRscID=0;
			myName="";
			myHours=0.0;
		}
		public int ID
		{
			get{return myID;}
			set{myID=value;}
			
		}
		public int rscID
		{
			get{return myRscID;}
			set{myRscID=value;}
		}
		public string Name
		{
			get{return myName;}
			set{myName=value;}
		}
		public double Hours
		{
			get{return myHours;}
			set{myHours=value;}
		}
		public override string ToString()
		{
			return myName;
		}

	}
}
