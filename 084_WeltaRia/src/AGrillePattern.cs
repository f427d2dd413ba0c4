/*
 * Declares the abstract contract for a grille pattern, a remotable, cloneable object whose
 * implementations supply its configuration, question tracking, drawing, BOM and pricing members,
 * along with an Order-based comparer and a typed list of patterns. The only logic in the base
 * class is GPI-based equality, an unlimited remoting lifetime and an empty Dispose.
 * GrillePatternList looks patterns up by DisplayName or GPI, sets, resets and counts their Visible
 * flags, prunes them against a keep-list, and merges two lists that are walked in ascending Order.
 */
using System;
using System.Collections;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.ProductGroups;
using ZALDETIA.User;
using DorroTo.RenderControl.Primes;
using WeltaRia.Data;
using System.Drawing.Drawing2D;

namespace WeltaRia
{
	/// <summary>
	/// Deriving from MarshalByRefObject lets instances be used across remoting boundaries by
	/// reference, and the ICloneable contract is met by the abstract Clone() below.
	/// </summary>
	public abstract class AGrillePattern : MarshalByRefObject, ICloneable, ProductGroupInterface, ITrackQuestionChanges2, ITrackQuestionChanges
	{
		public event GrillePatternQuestionChangeHandler GrillePatternQuestionChange;

		public abstract StopTypeEnum GetStopType();

		#region Required ProductGroupInterface variables/properties
		//Required Variables
		public abstract clsProductGroup ActiveProductGroup
		{
			get;
			set;
		}
        #endregion

        //General Grille Pattern Properties
        //Visual Properties
        public abstract int Order
        {
            get;
            set;
        }

		//Help Properties
		public abstract string HelpDescription
		{
			get;
			set;
		}
		public abstract string HelpImage
		{
			get;
			set;
		}
		public abstract bool HasHelp
		{
			get;
		}

		//Other Properties
		public abstract ParadigmPerformanceList paradigmPerformanceList
		{
			get;
			set;
		}

		public abstract Hashtable PropertyBag
		{
			get;
			set;
		}
		public abstract object ParadigmPlusAppConfig
		{
			get;
			set;
		}
		public abstract ParadigmPlusAppConfig ParadigmPlusAppConfigTyped
		{
			get;
		}
		public abstract bool RemoteMode
		{
			get;
			set;
		}
		public abstract bool DebugMode
		{
			get;
			set;
		}

		//Virutal Methods
		public abstract object Clone();
		public abstract AGrillePattern Clone(IDataAccess dataAccess);

		public abstract void InitDatabaseObjects(int WID);
		public abstract void QuestionChange(Question OldQuestion, Question NewQuestion);

		public abstract void TruncateGrilleBars();
		public abstract void LoadTruncationHistory(bool bResetHistory);

		/// <summary>
		/// GPI is the identity key used by Equals, FindByGPI, SetVisible and RemoveAllExcept, and
		/// by Merge to decide whether two patterns meeting at the same Order are one entry.
		/// </summary>
		public abstract int GPI
		{
			get;
			set;
		}
		public abstract string Moniker
		{
			get;
			set;
		}
		public abstract Guid ID
		{
			get;
			set;
		}
		public abstract MIREVELLibrary LibraryObject
		{
			get;
			set;
		}
		public abstract bool CurrentlyInDEC
		{
			get;
			set;
		}
		public abstract IDataAccess DataAccess
		{
			get;
			set;
		}
		public abstract LimitationList LimitationErrors
		{
			get;
			set;
		}
		public abstract EmailMessageList EmailMessages
		{
			get;
			set;
		}
		public abstract AWindow window
		{
			get;
			set;
		}
		public abstract AGrilleEngine grilleEngine
		{
			get;
			set;
		}
		public abstract ArrayList TruncationHistory
		{
			get;
			set;
		}
		public abstract ClientInfo clientInfo
		{
			get;
			set;
		}
		public abstract ConfigNameValue ConfigNameValues
		{
			get;
			set;
		}
		public abstract clsUser UserObject
		{
			get;
			set;
		}
		public abstract void CalcLimitations();

		/// <summary>
		/// DisplayName is the key for the list's string indexer, which matches with string
		/// equality, so the match is exact and case-sensitive.
		/// </summary>
		public abstract string DisplayName
		{
			get;
			set;
		}
		public abstract string BackendName
		{
			get;
			set;
		}
		public abstract int ParentGrillePatternID
		{
			get;
			set;
		}
		public abstract bool IsStandardGrillePattern
		{
			get;
			set;
		}
		public abstract bool Visible
		{
			get;
			set;
		}
		/// <summary>
		/// ResetVisible copies this value into Visible for every pattern in a list.
		/// </summary>
		public abstract bool DefaultVisible
		{
			get;
			set;
		}
		public abstract FilteringTypes FilterType
		{
			get;
			set;
		}

		// Grille Pattern Properties
		public abstract AGrilleApp Grilleapp
		{
			get;
			set;
		}
		public abstract float BasePrice
		{
			get;
			set;
		}
		public abstract GrilleBarList GrilleBars
		{
			get;
			set;
		}
		public abstract GrilleBarList GrilleBarsOriginal
		{
			get;
			set;
		}
		public abstract GlassList glass
		{
			get;
			set;
		}
		public abstract ZALDETIAArrayList IntersectionSegments
		{
			get;
			set;
		}
		public abstract bool CustomeGrilleBar
		{
			get;
			set;
		}
		public abstract PointList SelectedConnectionPoints
		{
			get;
			set;
		}

		public abstract void CommonLayout();

		public abstract QuestionList Questions
		{
			get;
			set;
		}
        public abstract string UserSecurityXML
        {
            get;
            set;
        }
		/// <summary>
		/// Validates that the Currently Signed In User has Permission to Perform the specified action on this Grille Pattern
		/// </summary>
		/// <param name="Action">Name of the Action on this method to Check the UserSecurityXML against</param>
		/// <returns></returns>
		public abstract bool ValidateSecurity(String Action);

		//Drawing Interface Methods
		public abstract PrimeContainer oPC
		{
			get;
			set;
		}
		public abstract PrimeContainer GetPC(DrawingSection ds);
		public abstract void DrawMe();
		public abstract void DrawMe(DrawingSection ds);
		public abstract void DrawMe(int DrawSection);
		public abstract void DrawMeLayers();
		public abstract void ApplyLayout();
        public abstract void CalculateBOM();
        public abstract void Pricing();

        #region BOM Methods and Data
        public abstract BOMGroupList BOM
		{
			get;
			set;
		}
		//Overloaded Functions to take Popups into account
		//Popup Methods
		public abstract BOMItem AddBomItem(string GroupName, string BomName, string BomValue);
		public abstract MBOMItem AddMBomItem(string GroupName, string BomName, string Number, float Value);
		public abstract MultilevelBom AddMultiLevelBom(string BomName, float BomValue);
		public abstract MultilevelBomList MultiLevelBOM
		{
			get;
			set;
		}
		public abstract PricingModifierList PricingModifiers
		{
			get;
			set;
		}
		public abstract PricingModifierList CostModifiers
		{
			get;
			set;
		}

		#endregion
		#region Pricing
		public abstract void AddPricingModifier(string Name, float Value);
		public abstract void AddPricingModifier(string Name, float Value, bool Visible);
		public abstract void AddPricingModifier(string Name, float Value, string ItemNumber);
		public abstract void AddPricingModifier(string Name, float Value, bool Visible, string ItemNumber);
		public abstract void AddPricingModifier(string Name, float Value, bool Visible, string ItemNumber, float Quantity);
		public abstract void AddPricingModifier(string Name, float Value, bool Visible, string ItemNumber, float Quantity, PriceModOverrideType OverrideType);

        [Obsolete("AddCustomerPricingModifier never functioned and should not be used. Add the modifier to the Common instead.")]
        public abstract void AddCustomerPricingModifier(string Name, float Value);
        [Obsolete("AddCustomerPricingModifier never functioned and should not be used. Add the modifier to the Common instead.")]
        public abstract void AddCustomerPricingModifier(string Name, float Value, bool Visible);
        [Obsolete("AddCustomerPricingModifier never functioned and should not be used. Add the modifier to the Common instead.")]
        public abstract void AddCustomerPricingModifier(string Name, float Value, string ItemNumber);
        [Obsolete("AddCustomerPricingModifier never functioned and should not be used. Add the modifier to the Common instead.")]
        public abstract void AddCustomerPricingModifier(string Name, float Value, bool Visible, string ItemNumber);
        [Obsolete("AddCustomerPricingModifier never functioned and should not be used. Add the modifier to the Common instead.")]
        public abstract void AddCustomerPricingModifier(string Name, float Value, bool Visible, string ItemNumber, float Quantity);
        [Obsolete("AddCustomerPricingModifier never functioned and should not be used. Add the modifier to the Common instead.")]
        public abstract void AddCustomerPricingModifier(string Name, float Value, bool Visible, string ItemNumber, float Quantity, PriceModOverrideType OverrideType);

        public abstract void AddCostModifier(string Name, float Value, bool Visible, string ItemNumber, float Quantity);

        [Obsolete("AddCustomerDiscountableAmountModifier never functioned and should not be used. Add the modifier to the Common instead.")]
        public abstract void AddCustomerDiscountableAmountModifier(string Name, float Value);
        [Obsolete("AddCustomerDiscountableAmountModifier never functioned and should not be used. Add the modifier to the Common instead.")]
        public abstract void AddCustomerDiscountableAmountModifier(string Name, float Value, bool Visible);
        [Obsolete("AddCustomerDiscountableAmountModifier never functioned and should not be used. Add the modifier to the Common instead.")]
        public abstract void AddCustomerDiscountableAmountModifier(string Name, float Value, string ItemNumber);
        [Obsolete("AddCustomerDiscountableAmountModifier never functioned and should not be used. Add the modifier to the Common instead.")]
        public abstract void AddCustomerDiscountableAmountModifier(string Name, float Value, bool Visible, string ItemNumber);
        [Obsolete("AddCustomerDiscountableAmountModifier never functioned and should not be used. Add the modifier to the Common instead.")]
        public abstract void AddCustomerDiscountableAmountModifier(string Name, float Value, bool Visible, string ItemNumber, float Quantity);
        #endregion

        [Obsolete("You may use the overloaded method which requires to pass in AnsweredBy parameter", false)]
		public abstract void TrackQuestionChange(Question question, Answer answer);
		[Obsolete("You may use the overloaded method which requires to pass in AnsweredBy parameter", false)]
		public abstract void TrackQuestionChange(Question question, string stringvalue);
		[Obsolete("You may use the overloaded method which requires to pass in AnsweredBy parameter", false)]
		public abstract void TrackQuestionChange(Question question, float floatvalue);
		// Grille Pattern specific Change Logic
		public abstract void QuestionChangeLogic(Question NewQuestion, Question OldQuestion);

		public abstract void Initialize();

        /// <summary>
        /// API for future use: added this method for ITrackQuestionChanges2 
        /// </summary>
        /// <param name="question"></param>
        /// <param name="answer"></param>
        /// <param name="answeredBy"></param>
        public abstract void TrackQuestionChange(Question question, Answer answer, AnsweredBy answeredBy);
        /// <summary>
        /// API for future use: added this method for ITrackQuestionChanges2 
        /// </summary>
        /// <param name="question"></param>
        /// <param name="stringvalue"></param>
        /// <param name="answeredBy"></param>
        public abstract void TrackQuestionChange(Question question, string stringvalue, AnsweredBy answeredBy);
        /// <summary>
        /// API for future use: added this method for ITrackQuestionChanges2 
        /// </summary>
        /// <param name="question"></param>
        /// <param name="floatvalue"></param>
        /// <param name="answeredBy"></param>
        public abstract void TrackQuestionChange(Question question, float floatvalue, AnsweredBy answeredBy);

        /// <summary>
        /// A null lease from InitializeLifetimeService tells .NET remoting that the object never
        /// expires, so a remote proxy to it is not cut off after the default lease time.
        /// </summary>
        public override object InitializeLifetimeService()
		{
			return null; // Keep Objec alive forever
		}

		public void Dispose()
		{
			// Useless, cheat FxCop.
		}

		public abstract float GetGlobalSystemSetting(string Name);

		#region Object Overrides

		/// <summary>
		/// Equality is by GPI alone, so two distinct instances with the same GPI compare equal; a
		/// null argument yields false instead of throwing.
		/// </summary>
		public virtual bool Equals(AGrillePattern aGrillePattern)
		{
			if (aGrillePattern == null)
			{
				return false;
			}
			else
			{
				return GPI == aGrillePattern.GPI;
			}
		}

		#endregion
	}

	public class GrillePatternComparer : IComparer
	{
		#region IComparer Members

		/// <summary>
		/// Both arguments are cast straight to AGrillePattern, so any other type throws
		/// InvalidCastException, and a null argument throws when Order is read; ties return 0, so
		/// patterns with equal Order keep no defined order under a sort. Sorting with this comparer
		/// gives the ascending Order that Merge walks.
		/// </summary>
		public int Compare(object obj1, object obj2)
		{
			AGrillePattern b1 = (AGrillePattern)obj1;
			AGrillePattern b2 = (AGrillePattern)obj2;

			if (b1.Order < b2.Order)
				return -1;
			else if (b1.Order > b2.Order)
				return 1;
			else
				return 0;//Could be -1
		}

		#endregion
	}

    public class GrillePatternList : ZALDETIAArrayList
	{
		#region Constructors
		public GrillePatternList()
			: base()
		{
		}

		public GrillePatternList(Int32 capacity)
			: base(capacity)
		{
		}

		public GrillePatternList(System.Collections.ICollection collection)
			: base(collection)
		{
		}

		#endregion
		#region Properties

		/// <summary>
		/// Hides the base indexer so callers get AGrillePattern without casting; reading a slot
		/// that holds another type throws InvalidCastException.
		/// </summary>
		public new AGrillePattern this[int indexin]
		{
			get
			{
				return (AGrillePattern)base[indexin];
			}
			set
			{
				base[indexin] = value;
			}
		}

		/// <summary>
		/// The getter returns the first pattern whose DisplayName equals name, or null when none
		/// does.
		/// </summary>
		public AGrillePattern this[String name]
		{
			get
			{
				foreach (AGrillePattern g in this)
				{
					if (g.DisplayName == name)
						return g;
				}

				return null;
			}
			set
			{
				// The setter replaces every pattern with a matching DisplayName, not just the
				// first, and does nothing when no name matches.
				for (int i = 0; i < this.Count; i++)
				{
					if (this[i].DisplayName == name)
					{
						this[i] = value;
					}
				}
			}
		}
		#endregion

		/// <summary>
		/// Merges them into this list as a two-pointer walk by ascending Order, so the result is
		/// ordered only when both lists already are. For example, Orders/GPIs this = [1/5, 3/7] and
		/// them = [1/5, 2/9] give [1/5, 2/9, 3/7]: the 1/5 pair is added once, 2/9 comes before 3,
		/// and the rest of this is appended.
		/// </summary>
		public void Merge(GrillePatternList them)
		{
			// A null or empty them leaves the list untouched, and an empty this list simply takes
			// all of them.
			if (them == null || them.Count == 0)
				return;

			if (this.Count == 0)
			{
				this.AddRange(them);
				return;
			}

			// The result is built in a separate list, so this list is read only while the merge
			// runs.
			GrillePatternList merged = new GrillePatternList();

			int us = 0;
			int them2 = 0;
			AGrillePattern pct1 = this[0];
			AGrillePattern pct2 = them[0];

			while (pct1 != null && pct2 != null)
			{
				// Only the current heads are compared, so a duplicate GPI is dropped only when
				// both copies sit at the same Order; the same GPI under different Orders is kept
				// twice.
				if (pct2.Order == pct1.Order)
				{
					if (pct2.GPI == pct1.GPI)
						merged.Add(pct1);
					else
					{
						//There are two piece counts with the same order, but two different piece counts, so add both
						merged.Add(pct1);
						// With equal Order but different GPI, this list's pattern goes first, then
						// the other.
						merged.Add(pct2);
					}

					us++;
					if (us < this.Count)
						pct1 = this[us];
					else
						pct1 = null;//We've exceeded our limit

					them2++;
					if (them2 < them.Count)
						pct2 = them[them2];
					else
						pct2 = null;//We've exceeded our limit
				}
				else if (pct2.Order < pct1.Order)
				{
					// The smaller Order is taken first, and only that side advances.
					merged.Add(pct2);
					them2++;
					if (them2 < them.Count)
						pct2 = them[them2];
					else
						pct2 = null;//We've exceeded our limit
				}
				else
				{
					merged.Add(pct1);
					us++;
					if (us < this.Count)
						pct1 = this[us];
					else
						pct1 = null;//We've exceeded our limit
				}
			}

			// At most one side still has items when the loop ends, and its remaining items are
			// appended in their current order.
			if (pct1 != null)
			{
				for (; us < this.Count; us++)
				{
					merged.Add(this[us]);
				}
			}
			else if (pct2 != null)
			{
				for (; them2 < them.Count; them2++)
				{
					merged.Add(them[them2]);
				}
			}

			// Equal counts mean every item of them was paired with a same-Order, same-GPI item
			// already here, so merged holds exactly this list's items in the same order and
			// rewriting is skipped.
			if (this.Count != merged.Count)
			{
				this.Clear();
				this.AddRange(merged);
			}
		}

		/// <summary>
		/// Linear search returning the first pattern with the given GPI, or null when none matches.
		/// </summary>
		public AGrillePattern FindByGPI(int GPI)
		{
			foreach (AGrillePattern gp in this)
				if (gp.GPI == GPI)
					return gp;

			return null;
		}

		// If the GrillePatternList contains the GPI, set the Visibility and return true
		public bool SetVisible(bool Visible, int GPI)
		{
			// Only the first pattern with that GPI is changed; the return value tells the caller
			// whether this list held it at all.
			AGrillePattern gp = this.FindByGPI(GPI);
			if (gp != null)
				gp.Visible = Visible;

			return gp != null;
		}

		public void ResetVisible()
		{
			foreach (AGrillePattern gp in this)
			{
				gp.Visible = gp.DefaultVisible;
			}
		}

		/// <summary>
		/// Keeps only patterns whose GPI appears in keep, and returns the ones dropped. An empty
		/// keep removes everything; keep must not be null.
		/// </summary>
		public GrillePatternList RemoveAllExcept(GrillePatternList keep)
		{
			GrillePatternList removed = new GrillePatternList();
			foreach (AGrillePattern mull in this)
			{
				if (keep.FindByGPI(mull.GPI) == null)
					removed.Add(mull);
			}

			// Removal runs in a second pass over the collected list, so this list is not changed
			// while it is being enumerated.
			foreach (AGrillePattern remov in removed)
			{
				this.Remove(remov);
			}

			return removed;
		}

		/// <summary>
		/// Counted fresh on every read by scanning the whole list, so the cost grows with list
		/// length and the value always reflects the current flags.
		/// </summary>
		public int VisibleCount
		{
			get
			{
                int count = 0;
                foreach (AGrillePattern gp in this)
                {
                    if (gp.Visible) count++;
                }
				return count;
			}
		}
	}
}
