/*
 * Defines the abstract grille app, a sorter by Order, and a list type that finds, merges and trims
 * grille apps. AGrilleApp is remotable through MarshalByRefObject and declares settings,
 * question-change tracking and security checks for subclasses; its only bodies are lifetime,
 * Dispose and Equals. GrilleAppList looks apps up in two ways: by GAI for identity (FindByGAI,
 * SetVisible, RemoveAllExcept, and Equals on the app) and by DisplayName for the string indexer.
 * Merge walks both lists as if each were in ascending Order, which is the order GrilleAppComparer
 * produces.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Linq;

using ZALDETIA.CommonLibrary;
using WeltaRia.Data;
using ZALDETIA.User;
using ZALDETIA.CommonLibrary.ProductGroups;

namespace WeltaRia
{

    /// <summary>
    /// Summary description for AGrilleApp.
    /// </summary>
    public abstract class AGrilleApp :
        System.MarshalByRefObject,
        System.ICloneable,
        ProductGroupInterface,
        ITrackQuestionChanges2
    {
        #region Instance Methods
        public abstract object Clone();
        public abstract AGrilleApp Clone(IDataAccess dataAccess);
        public abstract void InitDatabaseObjects(int WID);

        public abstract StopTypeEnum GetStopType();
        #endregion
        #region Instance Properties

        public abstract ParadigmPerformanceList paradigmPerformanceList { get; set; }
        public abstract string HelpDescription { get; set; }
        public abstract string HelpImage { get; set; }
        public abstract bool HasHelp { get; }
        public abstract clsProductGroup ActiveProductGroup { get; set; }
        public abstract Hashtable PropertyBag { get; set; }

        public abstract object ParadigmPlusAppConfig { get; set; }        
        public abstract ParadigmPlusAppConfig ParadigmPlusAppConfigTyped { get; }
        public abstract bool RemoteMode { get; set; }
        public abstract bool DebugMode { get; set; }
        public abstract MIREVELLibrary LibraryObject { get; set; }

        public abstract LimitationList LimitationErrors { get; set; }
        public abstract EmailMessageList EmailMessages { get; set; }

        public abstract void CalcLimitations();

        #region GrilleApp Security
        public abstract bool ValidateSecurity( String Action );
        public abstract String UserSecurityXML { get; set; }
        #endregion

        public abstract String Moniker { get; set; }

        public abstract IDataAccess DataAccess { get; set; }
        public abstract ClientInfo clientInfo { get; set; }

        // Define the QuestionChange object to handle changes made by the client. 
        // This logic was placed in the GrilleApp as apposed to FormBuilder,
        // because FB needs to see definitions for these questions, and GrilleApps 
        // could have extra logic where 'ExteriorOffset' is set to automatically 
        // follow other definitions.
        public abstract void QuestionChange(Question OldQuestion, Question NewQuestion);
        public abstract Guid ID { get; set; }
        public abstract int Order { get; set; }
        public abstract float BarThickness { get; set; }
        public abstract String DisplayName { get; set; }

        public abstract float ExteriorOffset { get; set; }
        public abstract float InteriorOffset { get; set; }
        public abstract float InternalOffset { get; set; }
        public abstract float LightSpeedOffsetHead { get; set; }
        public abstract float LightSpeedOffsetSide { get; set; }
        public abstract float MinDistance { get; set; }
        public abstract int GAI { get; set; }
        public abstract bool TDL { get; set; }
        public abstract QuestionList Questions { get; set; }
        public abstract bool Visible { get; set; }
        public abstract bool DefaultVisible { get; set; }
        public abstract AWindow window { get; set; }
        public abstract ConfigNameValue ConfigNameValues { get; set; }
        public abstract clsUser UserObject { get; set; }
        public abstract FilteringTypes FilterType { get; set; }
        public abstract String HoverText { get; set; }
        #endregion

        public abstract void TrackQuestionChange(Question question, Answer answer, AnsweredBy answeredBy);
        public abstract void TrackQuestionChange(Question question, String stringvalue, AnsweredBy answeredBy);
        public abstract void TrackQuestionChange(Question question, float floatvalue, AnsweredBy answeredBy);

        [Obsolete("You may use the overloaded method which requires to pass in AnsweredBy parameter", false)]
        public abstract void TrackQuestionChange(Question question, Answer answer);
        [Obsolete("You may use the overloaded method which requires to pass in AnsweredBy parameter", false)]
        public abstract void TrackQuestionChange(Question question, String stringvalue);
        [Obsolete("You may use the overloaded method which requires to pass in AnsweredBy parameter", false)]
        public abstract void TrackQuestionChange(Question question, float floatvalue);

        public event GrilleAppQuestionChangeHandler GrilleAppQuestionChange;

        public override object InitializeLifetimeService()
        {
            // This method is configured to never expire
            return null;
        }

        public void Dispose()
        {
        }

        /// <summary>
        /// Two apps count as equal when their GAI values match, whatever else differs, and a null
        /// argument gives false. This overload takes an AGrilleApp and does not override
        /// object.Equals or GetHashCode, so Hashtable and similar lookups still use reference
        /// identity.
        /// </summary>
        public virtual bool Equals(AGrilleApp grilleApp)
        {
            if (grilleApp == null)
            {
                return false;
            }

            return this.GAI == grilleApp.GAI; 
        }

        #region ProductGroup
        public abstract bool NeedsQuestionChangeLogicForQA { get; set; }

        #endregion

        public abstract void QuestionChangeLogic(Question NewQuestion, Question OldQuestion);
        public abstract void Initialize();
        public abstract float GetGlobalSystemSetting(string Name);
    }

    public class GrilleAppComparer : IComparer
    {
        #region IComparer Members

        /// <summary>
        /// Orders apps by ascending Order and returns 0 for ties, so the sort decides where tied
        /// apps end up. Both arguments are cast to AGrilleApp, so any other type throws
        /// InvalidCastException, and a null throws NullReferenceException when its Order is read.
        /// </summary>
        public int Compare(object obj1, object obj2)
        {
            AGrilleApp g1 = (AGrilleApp)obj1;
            AGrilleApp g2 = (AGrilleApp)obj2;

            if (g1.Order < g2.Order) { return -1; }
            else if (g1.Order > g2.Order) { return 1; }

            return 0;
        }

        #endregion
    }

	public class GrilleAppList : ZALDETIA.CommonLibrary.ZALDETIAArrayList
	{
        public GrilleAppList()
        {}

        public GrilleAppList(int capacity) : base(capacity)
        {}

        public GrilleAppList(System.Collections.ICollection collection) : base(collection)
        {}

        #region Instance Properties

        public AGrilleApp this[int indexin]
        {
            get
            {
                return (AGrilleApp)base[indexin];
            }
            set
            {
                base[indexin] = value;
            }
        }	

		/// <summary>
		/// Looks up by DisplayName, not GAI. Get returns the first app whose name matches exactly,
		/// or null if none does. The setter replaces every matching entry and adds nothing when no
		/// name matches.
		/// </summary>
		public AGrilleApp this[string name]
		{
			get
			{
				foreach(AGrilleApp item in this)
				{
					if(item.DisplayName == name) return item;
				}
				return null;
			}
			set
			{
				for(int i = 0 ; i < this.Count ; i ++)
					if(this[i].DisplayName == name) this[i] = value;
			}
		}	

		/// <summary>
		/// Combines two lists already sorted by ascending Order in one pass, like the merge step of
		/// merge sort. For example, this [A:1, C:3] and them [B:2, D:3] give [A, B, C] when C and D
		/// share a GAI, or [A, B, C, D] when they do not.
		/// </summary>
		public void Merge(GrilleAppList them)
		{
			// A null or empty incoming list changes nothing. An empty own list simply takes all
			// incoming apps in their given order.
			if( them == null || them.Count == 0 ) return;
			if( this.Count == 0 )
			{
				this.AddRange(them);
				return;
			}

			GrilleAppList merged = new GrilleAppList();
			int count1 = 0;
			int count2 = 0;
			
			AGrilleApp itemThis = this[0];
			AGrilleApp itemThem = them[0];

			while( itemThis != null && itemThem != null)
			{
				// two items have the same sequence number
				if( itemThem.Order == itemThis.Order )
				{
					// On equal Order, an app with the same GAI is kept once, as this list's
					// instance. Apps with different GAIs are both kept, with the own item first.
					// Both cursors then advance.
					if ( itemThem.GAI == itemThis.GAI )
					{
						// the same item
						merged.Add(itemThis);
					}
					else
					{
						// different items
						// we'll put the "this" first and let Sync remove the old one.
						merged.Add(itemThis);
						merged.Add(itemThem);
					}

					if(++count1 < this.Count) itemThis = this[count1];
					else itemThis = null;

					if(++count2 < them.Count) itemThem = them[count2];
					else itemThem = null;
					continue;
				}

				// The app with the lower Order goes next, and only the list it came from advances.
				if( itemThem.Order < itemThis.Order )
				{
					merged.Add(itemThem);
					
					if(++count2 < them.Count) itemThem = them[count2];
					else itemThem = null;
					continue;
				}

				// itemThis.Order < itemThem.Order
				merged.Add(itemThis);
				if(++count1 < this.Count) itemThis = this[count1];
				else itemThis = null;
			}

			// Once either list runs out, the rest of the other list is already in Order and is
			// copied as it is.
			if( itemThis != null )
			{
				for(;count1 < this.Count;count1++)
				{
					merged.Add(this[count1]);
				}

			}
			else if ( itemThem != null )
			{
				for(;count2 < them.Count;count2++)
					merged.Add(them[count2]);
			}
			
			// Merged holds this.Count plus them.Count, less one for each pair matched on both
			// Order and GAI. Equal counts therefore mean every incoming app was already here, and
			// the list is left untouched; otherwise its contents are replaced.
			if( this.Count != merged.Count)
			{
				this.Clear();
				this.AddRange(merged);
			}
		}	

		/// <summary>
		/// Returns the first app with the given GAI, or null.
		/// </summary>
		public AGrilleApp FindByGAI(int GAI)
		{
			foreach (AGrilleApp item in this)
			{
				if(item.GAI == GAI) return item;
			}
			return null;
		}

		/// <summary>
		/// Returns false, and changes nothing, when no app has the given GAI.
		/// </summary>
		public bool SetVisible(bool Visible, int GAI)
		{
			AGrilleApp gridItem = FindByGAI(GAI);
			if (gridItem != null) gridItem.Visible = Visible;

			return (gridItem != null);
		}

		/// <summary>
		/// Puts every app back to its DefaultVisible value.
		/// </summary>
		public void ResetVisible(  )
		{
			foreach (AGrilleApp gridItem in this)
			{
				gridItem.Visible = gridItem.DefaultVisible;
			}
		}
		
		/// <summary>
		/// Drops each app whose GAI is not found in keep and returns the dropped apps. Keep is
		/// searched once for each own item, so it must not be null unless this list is empty.
		/// </summary>
		public GrilleAppList RemoveAllExcept(GrilleAppList keep)
		{
			// Can't remove in a loop becuase the list will shift then
			// so we store them & remove them afterwards
			GrilleAppList removed = new GrilleAppList();
			foreach (AGrilleApp item in this)
			{
				AGrilleApp found = keep.FindByGAI(item.GAI);
				if(found ==null)
					removed.Add(item);
			}

			foreach (AGrilleApp item in removed)
			{
				this.Remove(item);
			}
			return removed;
		}
		/// <summary>
		/// Counted afresh on each read by walking the whole list.
		/// </summary>
		public int VisibleCount
		{
			get
			{
				int visiblecount = 0;
				foreach (AGrilleApp gridItem in this)
				{
					if (gridItem.Visible) 
						visiblecount++;
				}
				return visiblecount;
			}
		}
        #endregion
    }
}
