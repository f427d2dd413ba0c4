using ZALDETIA.CommonLibrary;

namespace WeltaRia
{
	/// <summary>
	/// Carries the windowset whose call size grid is to be built.
	/// </summary>
	public class GetCallSizeGridParameters
    {
        private AWindowset m_oWindowset;

        /// <summary>
        /// Windowset to build the callsize grid for
        /// </summary>
        public AWindowset Windowset { get => m_oWindowset; set => m_oWindowset = value; }
  
        /// <summary>
        /// Constructor for CallSizeGridParams
        /// </summary>
        public GetCallSizeGridParameters(AWindowset windowSet)
        {
            // Keeps the given reference; the setter can replace it later.
            m_oWindowset = windowSet;
        }
    }
}
