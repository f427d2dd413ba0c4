/*
 * Generates random order-number strings from digits and uppercase letters, and defines a plain
 * MarketSegment holder for an ID and a display name.
 */
using System;
using System.Text;

namespace ZALDETIA.CommonLibrary
{
	public static class OrderGen
	{
		#region GenerateOrderNumber
		public static string GenerateOrderNumber( int length )
		{
		    StringBuilder builder = new StringBuilder();
			// The seed is the number of milliseconds since midnight; 01:00:00.500 gives 3600000 +
			// 500 = 3600500. Calls within the same millisecond get the same string.
			Random r = new Random(DateTime.Now.Hour * 3600000 + DateTime.Now.Minute * 60000 + DateTime.Now.Second * 1000 + DateTime.Now.Millisecond);
		    while ( builder.Length < length )
		    {
		        // Next(0, 36) yields 0 to 35, one index for each character of sSeed; a length of
		        // zero or less returns an empty string.
		        builder.Append( sSeed[r.Next( 0, 36 )]);
		    }

		    return builder.ToString();
		}
		#endregion

        private static String sSeed = "0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZ";
	}

    public class MarketSegment
    {
        private string m_sID = "";
        public string ID { get { return m_sID; } set { m_sID = value; } }

        private string m_sDisplayName = "";
        public string DisplayName { get { return m_sDisplayName; } set { m_sDisplayName = value; } }

        public override string ToString()
        {
            return m_sDisplayName;
        }
    }
}
