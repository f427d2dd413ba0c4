namespace WeltaRia
{
    public partial class Window
    {
        /// <summary>
        /// The series ids the brickmould PK library (184) compares a window's SeriesID with. ODYSSEY_ID and LUMA_ID are the ids
        /// 035's ProductSeriesIDs gives ODYSSEY and LUMA; the others are held by the product database, not by the checkout, and
        /// take values below zero, which no series has.
        /// </summary>
        public enum SERIES
        {
            ODYSSEY_ID = 5,
            LUMA_ID = 18,
            LUMARETROFIT_ID = -1,
            LumaCollection_ID = -2,
            ECLIPSECOMPLETE_ID = -3,
            ECLIPSERETROFIT_ID = -4,
            ECLIPSEFPS_ID = -5,
            ENCOMPASS_ID = -6,
            ENCOMPASSLWD_ID = -7,
            ENCOMPASSCOLLECTION_ID = -8,
            Legacy_ID = -9
        }
    }
}
