using System.Collections;

namespace WeltaRia
{
	public class GlassList : ZALDETIA.CommonLibrary.ZALDETIAArrayList
	{
		public GlassList() : base(){}
		public GlassList(int capacity) : base(capacity){}
		public GlassList(ICollection collection) : base(collection){}

		/// <summary>Set when the glass changed, so its bill of materials and price modifiers are due again.</summary>
		public bool BillOfMaterialsDirty { get; set; }
		public bool PricingModifiersDirty { get; set; }

		/// <summary>
		/// The cast fails with InvalidCastException if a non-Glass item was stored through the base
		/// list's untyped members.
		/// </summary>
		new public Glass this[int indexin] 
		{
			get 
			{
				return (Glass)base[indexin];
			}
			set 
			{
				base[indexin] = value;
			}
		}

		public int GlassQuestionCount(string backendName, bool IncludeInvisible)
		{
			int c = 0;
			foreach (Glass g in this)
			{
				Question q = g.Questions[backendName];
				// A missing question returns null and is never counted; hidden ones count only
				// when IncludeInvisible is true.
				if (q != null && (q.Visible || IncludeInvisible)) c++;
			}

			return c;
		}
	}
}
