/*
 * Keeps an ordered collection of question groups that can be looked up by position, by Guid ID, or
 * by BackendName through the base class's keyed lookup. Question searches walk the groups in list
 * order and stop at the first hit. Merge, RemoveAllExcept and RemoveAllQuestions combine or trim
 * this list against another group list. Merge matches groups on GroupOrder and ID, and the other
 * two match on BackendName. Merge expects both lists in ascending GroupOrder, which InsertInOrder
 * maintains. GetStopType folds every group's stop type into the strictest one.
 */
using System;
using System.Collections;
using System.Text;
using ZALDETIA.CommonLibrary;

namespace WeltaRia
{
	/// <summary>
	/// Summary description for QuestionGroupList.
	/// </summary>
	public class QuestionGroupList : ParadigmPlusArrayList, ICloneable
	{
		public QuestionGroupList() { }

		public QuestionGroupList(int capacity) : base(capacity) { }

		public QuestionGroupList(ICollection collection) : base(collection) { }

		public new QuestionGroup this[int indexin]
		{
			get
			{
				return ((QuestionGroup)base[indexin]);
			}
			set
			{
				base[indexin] = value;
			}
		}

		/// <summary>
		/// Performs a linear search by ID and returns the first match, or null. There is no setter,
		/// so a group cannot be replaced by ID.
		/// </summary>
		public QuestionGroup this[Guid ID]
		{
			get
			{
				foreach(QuestionGroup oQuestionGroup in this)
				{
					if(oQuestionGroup.ID == ID)
					{
						return oQuestionGroup;
					}
				}

				return null;				
			}
		}

        /// <summary>
        /// The Obsolete attribute's error flag makes any call fail to compile, and the body only
        /// returns an empty string.
        /// </summary>
        [Obsolete("This has been replaced with binary serialization", true)]
        public string GetVSAScript( string ObjectName, string CollectionName, bool AddToCollection
			, ref int Counter, Translator oTranslator, TranslationTables eQuestionGroupTable
			, TranslationTables eQuestionsTable, TranslationTables eAnswersTable
			, ref StringBuilder sbFunctions )
		{
			return String.Empty;
		}
		/// <summary>
		/// Takes out special characters that would prvent the VBA from compiling.
		/// </summary>
		private string MakeSafeString (string input)
		{
			// Each Replace removes every occurrence of one character. For example, "A-B (2)"
			// becomes "AB2". A null input throws NullReferenceException.
			return input.Replace(" ","").Replace("-","").Replace("\"","").Replace("\\","").Replace("/","").Replace("&","").Replace(")","").Replace("(","");
		}

		public QuestionGroup this[String name]
		{
			get
			{
				return (QuestionGroup)GetValueForKey( name );
			}
			set
			{
				SetValueForKey( name, value );
			}
		}

		/// <summary>
		/// Supplies the group's BackendName as its key for the base class's keyed lookup used by
		/// the string indexer.
		/// </summary>
		protected override String GetKey(object target)
		{
			return ((QuestionGroup)target).BackendName;
		}	
		/// <summary>
		/// Sorting with no arguments uses QuestionGroupComparer.
		/// </summary>
		public override void Sort	()
		{
			Sort (new QuestionGroupComparer());
		}
        
		/// <summary>
		/// Clones each group, so the copy's groups and their questions are separate from this
		/// list's.
		/// </summary>
		public override object Clone()
		{
			QuestionGroupList oQuestionGroupList = new QuestionGroupList();
			foreach(QuestionGroup o in this)
				oQuestionGroupList.Add( (QuestionGroup)o.Clone() );
			return oQuestionGroupList;
		}
        
		/// <summary>
		/// Starts from None and keeps the stricter of the running value and each group's stop type.
		/// </summary>
		public StopTypeEnum GetStopType()
		{
			StopTypeEnum StopType = StopTypeEnum.None;
			foreach( QuestionGroup group in this )
			{
				StopType = CommonFunctions.GetStricterStopType( StopType, group.GetStopType() );
				// Alert is the strictest type, so no later group can change the result, and the
				// loop stops early.
				if(StopType == StopTypeEnum.Alert)
					break;
			}
			return StopType;
		}

		/// <summary>
		/// Returns the question from the first group, in list order, whose Questions indexer gives
		/// a non-null result for the name, or null when no group has it.
		/// </summary>
		public Question FindQuestion(string questionBackendName)
		{
			Question question = null;

			foreach( QuestionGroup qg in this )
			{
				question = qg.Questions[questionBackendName];
				if(question != null)
				{
					break;
				}
			}

			return question;
		}
        
        /// <summary>
        /// Same search as the name overload, but looks each question up by its Guid ID.
        /// </summary>
        public Question FindQuestion(Guid id)
        {
            Question question = null;

            foreach (QuestionGroup qg in this)
            {
                question = qg.Questions[id];
                if (question != null)
                {
                    break;
                }
            }

            return question;
        }

		/// <summary>
		/// The out group is the group that held the question, and it stays null when no group has
		/// the question.
		/// </summary>
		public Question FindQuestion(string questionBackendName, out QuestionGroup group)
		{
			group = null;
			Question question = null;

			foreach( QuestionGroup qg in this )
			{
				question = qg.Questions[questionBackendName];
				if(question != null)
				{			
					group = qg;
					break;
				}
			}

			return question;
		}

        public Question FindQuestion(Guid id, out QuestionGroup group)
        {
            group = null;
            Question question = null;

            foreach (QuestionGroup qg in this)
            {
                question = qg.Questions[id];
                if (question != null)
                {
                    group = qg;
                    break;
                }
            }

            return question;
        }

		/// <summary>
		/// Finds the group by BackendName first. A missing group gives null, and otherwise the
		/// result is whatever that group's Questions indexer returns.
		/// </summary>
		public Question GetQuestion(string groupBackendName, string questionBackendName)
		{
			QuestionGroup group = this[groupBackendName];
			if(group != null)
			{
				return group.Questions[questionBackendName];
			}

			return null;
		}
        
		/// <summary>
		/// Combines two lists that are each in ascending GroupOrder in one pass, without
		/// re-sorting. Groups from them are added by reference, not copied.
		/// </summary>
		public void Merge(QuestionGroupList them)
		{
			// A null or empty them leaves this list unchanged. An empty this list simply takes all
			// of them.
			if( them == null || them.Count == 0 )
				return;
			else if( this.Count == 0 )
			{
				this.AddRange( them );
				return;
			}

			QuestionGroupList combined = new QuestionGroupList();

			// ix walks this list (current group eax) and jx walks them (current group ebx). A null
			// group marks that side as used up.
			int ix = 0;
			int jx = 0;

			// Because both collections are sorted, we can walk down the two of them adding them into the combined list
			// in State.GroupOrder.  Hence we can avoid "slow" resorting.
			QuestionGroup eax = this[ix];
			QuestionGroup ebx = them[jx];

			while(eax != null && ebx != null)
			{
				// For equal GroupOrder, the same ID folds ebx's questions into eax and keeps only
				// eax. Different IDs keep both, with eax first. Both cursors then advance.
				if( ebx.GroupOrder == eax.GroupOrder )
				{
					// Same group.
					if(ebx.ID == eax.ID)
					{
						// same group.
						eax.Questions.Merge( ebx.Questions );
						combined.Add( eax );
					}
					else
					{
						// different groups.
						combined.Add( eax );
						combined.Add( ebx );
					}

					// Advance to next group.
					if( (++ix) < this.Count )
						eax = this[ix];
					else
						eax = null;
					
					if( (++jx) < them.Count )
						ebx = them[jx];
					else
						ebx = null;
				}
				else if( ebx.GroupOrder < eax.GroupOrder )
				{
					// Value sequencing is just important.  It defines the visibility and clean - run order for the question group
					// The group with the lowest order goes first.

					// them shows up first.  Add it
					combined.Add( ebx );

					// Advance to next group in them
					if( (++jx) < them.Count )
						ebx = them[jx];
					else
						ebx = null;
				}
				else
				{
					// this shows up first.  Add it.
					combined.Add( eax );

					// Advance to next group
					if( (++ix) < this.Count )
						eax = this[ix];
					else
						eax = null;
				}
			}

			// When the loop ends at most one side still has groups left, and they are already in
			// order, so the rest is appended as-is.
			if( eax != null )
			{
				// Copy the rest of this into the combined list.
				for( ; ix < this.Count; ix++ )
					combined.Add( this[ix] );
			}
			else if( ebx != null )
			{
				// Copy the rest of them into the combined list
				for( ; jx < them.Count; jx++ )
					combined.Add( them[jx] );
			}

			// The counts match only when every group of them was merged into a same-ID group. Then
			// combined holds this list's groups in the same order, so the rebuild is skipped.
			if( Count != combined.Count )
			{
				Clear();
				AddRange( combined );
			}
		}
        
		/// <summary>
		/// Drops groups whose BackendName is absent from keep. Matching groups are trimmed to
		/// keep's questions and also dropped if left empty. Returns the dropped groups.
		/// </summary>
		public QuestionGroupList RemoveAllExcept(QuestionGroupList keep, bool CheckPreserve)
		{
			QuestionGroupList lstRemove = new QuestionGroupList();
			foreach(QuestionGroup oQuestionGroup in this)
			{
				QuestionGroup group = keep[ oQuestionGroup.BackendName ];

				if( group == null )
				{
					lstRemove.Add( oQuestionGroup );
				}
				else
				{
					oQuestionGroup.Questions.RemoveAllExcept( group.Questions, CheckPreserve );
					if( oQuestionGroup.Questions.Count == 0)
					{
						lstRemove.Add(oQuestionGroup);
					}
				}
			}

			// Removal happens after the loop so the list is not changed while it is being
			// enumerated.
			foreach(QuestionGroup o in lstRemove)
				this.Remove( o );
			return lstRemove;
		}


		/// <summary>
		/// Groups named in toRemove lose those questions and are dropped if left empty. Other
		/// groups are untouched. Unlike RemoveAllExcept, nothing is returned.
		/// </summary>
		public void RemoveAllQuestions( QuestionGroupList toRemove )
		{
			QuestionGroupList remove = new QuestionGroupList();
			foreach( QuestionGroup oQuestionGroup in this )
			{
				QuestionGroup group = toRemove[ oQuestionGroup.BackendName ];

				if( group != null )
				{
					oQuestionGroup.Questions.RemoveAllQuestions( group.Questions );
					if( oQuestionGroup.Questions.Count == 0)
					{
						remove.Add(oQuestionGroup);
					}
				}
			}

			foreach(QuestionGroup o in remove)
				this.Remove( o );
		}	

		public void ClearInvalidAnswers()
		{
			foreach(QuestionGroup o in this)
			{
				o.Questions.ClearInvalidAnswers();
			}
		}

		public void ResetVisibleAndLocked()
		{
			foreach(QuestionGroup o in this)
			{
				o.Questions.ResetVisibleAndLocked();
			}
		}

		/// <summary>
		/// Inserts before the first group with a strictly greater GroupOrder. For example,
		/// inserting order 3 into 1,3,3,5 puts it at index 3, after the existing 3s. With no
		/// greater order, it is appended.
		/// </summary>
		public void InsertInOrder(QuestionGroup obj)
		{
			bool bInserted = false;
			for( int i=0; i<this.Count; i++ )
			{
				if(((QuestionGroup)this[i]).GroupOrder > obj.GroupOrder)
				{
					bInserted = true;
					this.Insert(i,obj);
					break;
				}
			}
			//add to the end of the list
			if(!bInserted)
				this.Add(obj);
		}
	}
}
