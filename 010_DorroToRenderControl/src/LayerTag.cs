/*
 * Holds a layer's internal name, optional display name and visibility flag; ToString shows the
 * display name when it is non-empty and otherwise the internal name.
 */
using System;

namespace DorroTo.RenderControl
{
	public class LayerTag
	{
		public string sName;
		public string sDisplayName;
		public bool fVisible;

		public LayerTag(string sName, bool fVisible)
		{
			this.sName = sName;
			this.fVisible = fVisible;
		}

		public LayerTag(string sDisplayName, string sName, bool fVisible)
		{
			this.sDisplayName = sDisplayName;
			this.sName = sName;
			this.fVisible = fVisible;
		}

		public override string ToString()
		{
			if (!String.IsNullOrEmpty(sDisplayName)) return sDisplayName;

			return sName;
		}
	}
}
