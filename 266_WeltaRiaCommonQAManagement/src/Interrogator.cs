using System;
using System.Collections;
using WeltaRia;

namespace WeltaRia.CommonQAManagement
{
	/// <summary>
	/// This .NET Class has the objective of comparing one Set of 
	/// Windows or a collection of Sets of Windows (AWindowsets) and
	/// to determine from these criterias what are the questions that 
	/// are common to all Windows.
	/// </summary>
	public class Interrogator : MarshalByRefObject, IInterrogator
	{
		/// <summary>
		/// Set by the constructor or by Initialize; MakeCommonQuestions reads it, so one of these
		/// must run first.
		/// </summary>
		private AWindowGroup oWG;

		public Interrogator()
		{
		}
		public Interrogator(AWindowGroup oWG)
		{
			this.oWG = oWG;
		}
		public void Initialize(AWindowGroup oWG)
		{
			this.oWG = oWG;
		}

		//########################################################################
		//################################### MAIN METHOD ########################
		public QuestionGroupList MakeCommonQuestions()
		{
			QuestionGroupList oRetQGL = new QuestionGroupList();

			AWindowset oWS;

			// Every window set in the group is examined and only questions common to all are kept.
			oWS = oWG.WindowSets[0];

			
			QuestionGroupList oQGLi = CreateQGLFromWindowset(oWS);

			for (int i = 1; i < oWG.WindowSets.Count; i++)
			{
				oWS = oWG.WindowSets[i];
				QuestionGroupList oQGLtmp = CreateQGLFromWindowset(oWS);
				if (oQGLi == null) oQGLi = oQGLtmp;
				else if (oQGLtmp != null) oQGLi = UnionQGL(oQGLi, oQGLtmp);
			}

			return oQGLi;
		}

		private QuestionGroupList CreateQGLFromWindowset(AWindowset oWS)
		{
			QuestionGroupList oReturnQGL = null;

			// With no windows this returns null rather than an empty list.
			if (oWS.Windows.Count > 0)
			{
				IEnumerator enumQGLFromWin = oWS.Windows.GetEnumerator();
				enumQGLFromWin.Reset();
				enumQGLFromWin.MoveNext();

				AWindow oRefWin = (AWindow)enumQGLFromWin.Current;

				// With a single window, its own QuestionGroups list is returned as is, not copied.
				oReturnQGL = oRefWin.QuestionGroups;

				while (enumQGLFromWin.MoveNext())
				    {
					AWindow oWinFromEnumQGLFromWin = (AWindow)enumQGLFromWin.Current;
					QuestionGroupList oQGLtmp = oWinFromEnumQGLFromWin.QuestionGroups;

					oReturnQGL = UnionQGL(oReturnQGL, oQGLtmp);

					// Once nothing is common, later windows cannot add anything back, so the loop
					// stops early.
					if (oReturnQGL.Count == 0) break;
				}
			}


			return oReturnQGL;
		}

		private QuestionGroupList UnionQGL(QuestionGroupList oQGL1, 
			QuestionGroupList oQGL2)
		{
			QuestionGroupList oQGLResult = new QuestionGroupList();

			// Every pair of groups is tried, so a name that appears twice in either list gives
			// duplicate result groups.
			foreach (QuestionGroup oQGitemi in oQGL1)
			{
				foreach (QuestionGroup oQGitemii in oQGL2)
				{
					QuestionGroup oQGresItem = UnionQG(oQGitemi, oQGitemii);

					// Groups that share a name but no question display names are dropped.
					if (oQGresItem.Questions.Count > 0)
					{
						oQGLResult.Add(oQGresItem);
					}
				}
			}

			return oQGLResult;
		}

		private QuestionGroup UnionQG(QuestionGroup oQG1, QuestionGroup oQG2)
		{
			QuestionGroup oResQG = new QuestionGroup();

			if (oQG1.Name.Equals(oQG2.Name))
			{
				oResQG.Name = oQG1.Name;

				foreach (Question oQitemi in oQG1.Questions)
				{
					foreach (Question oQitemii in oQG2.Questions)
					{
						Question oResQItem = UnionQ(oQitemi, oQitemii);
						if (oResQItem != null)
						{
							oResQG.Questions.Add(oResQItem);
						}
					}
				}
			}

			return oResQG;
		}
		private Question UnionQ(Question oQ1, Question oQ2)
		{
			Question oResQ = null;

			if (oQ1.DisplayName.Equals(oQ2.DisplayName))
			{
				// Each match clones from the first question, so a question already cloned earlier
				// is cloned again.
				oResQ = (Question)oQ1.Clone();

				//this line is for creating another copy.
				oResQ.QuestionID = System.Guid.NewGuid();
			}

			return oResQ;
		}
	}
}
