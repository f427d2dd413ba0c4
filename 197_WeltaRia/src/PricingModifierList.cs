/*
 * Defines an untyped list of name-value modifiers. Items can be read by position or by
 * case-insensitive name, and the list carries a dirty flag. Clone deep-copies every modifier.
 */
using System;
using System.Collections;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;

namespace WeltaRia
{
	/// <summary>
	/// Summary description for PricingModifierList.
	/// </summary>
	public class PricingModifierList : ZALDETIAArrayList, ICloneable
	{	
		public PricingModifierList() { }

		public PricingModifierList(int capacity) : base(capacity) { }

		public PricingModifierList(ICollection collection) : base(collection) { }

		/// <summary>Set when the window's history data changes, so the modifiers are recalculated (Window).</summary>
		public bool PricingModifiersDirty { get; set; }

		public new clsNameValueVisible this[int indexin]
		{
			get
			{
				return ((clsNameValueVisible)base[indexin]);
			}
			set
			{
				base[indexin] = value;
			}
		}

        /// <summary>
        /// The name match ignores case, so "Width" and "WIDTH" find the same item. The getter
        /// returns the first match, or null if there is none.
        /// </summary>
        public clsNameValueVisible this[String name]
        {
            get
            {
                foreach( clsNameValueVisible question in this )
                {
                    if( question.Name.Equals( name, StringComparison.OrdinalIgnoreCase ) )
                    {
                        return question;
                    }
                }

                return null;
            }
            // Replaces only the first item whose name matches. If no name matches, nothing is
            // added, and the new value is silently dropped.
            set
            {
                for( int i = 0 ; i < this.Count ; i++ )
                {
                    if( this[i].Name.Equals( name, StringComparison.OrdinalIgnoreCase ) )
                    {
                        this[i] = value;
                        break;
                    }
                }
            }
        }

		/// <summary>
		/// Clones each modifier into a new list. PricingModifiersDirty is not copied, so the copy
		/// starts with it false.
		/// </summary>
		public override object Clone()
		{
			PricingModifierList oPricingModList = new PricingModifierList();
			foreach(clsNameValueVisible o in this)
			{
				clsNameValueVisible oClone = (clsNameValueVisible)o.Clone();
				oPricingModList.Add( oClone );
			}
			return oPricingModList ;
		}
	}
}
