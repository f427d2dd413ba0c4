using System.Collections.Generic;

namespace WeltaRia.WebCommon
{
	/// <summary>
	/// Plain list of ClientData with no serialization of its own.
	/// </summary>
	public class ClientDataList : List<ClientData>
	{
		/// <summary>
		/// Initializes a new instance of the <see cref="ClientDataList"/> class.
		/// </summary>
		public ClientDataList()
			: base()
		{
		}
	}
}
