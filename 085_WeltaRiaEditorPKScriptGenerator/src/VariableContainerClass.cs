/*
 * Groups script variables, question lists and custom function results under a sanitised class
 * name, with ObjectName set when the container is to be emitted as an object. Used reports whether
 * anything in the container is in use, and the two Find methods look up plain variables by
 * sanitised name and result variables by raw function name.
 */
using System;
using System.Collections.Generic;

namespace WeltaRiaEditor.PKScriptGenerator
{
    /// <summary> (This module generates VariableContainerClass classes for PKScriptGenerator) </summary>
	internal class VariableContainerClass
	{
		public List<ScriptVariable> Variables;
		public List<QuestionListVariable> QuestionLists;
		public List<CustomFunctionResultVariable> CustomFunctionResults;

		private String m_sClassName;
		private Boolean m_Used;

        public String ObjectName;  // if the class is not going to be needed as a class, but as an instantiated object

		public VariableContainerClass(String ClassName, String ObjectName)
		{
			this.ClassName = ClassName;
			this.ObjectName = ObjectName;
			Variables = new List<ScriptVariable>();
			QuestionLists = new List<QuestionListVariable>();
			CustomFunctionResults = new List<CustomFunctionResultVariable>();
			m_Used = false;
		}

		public string ClassName
		{
			get { return m_sClassName; }
			set { m_sClassName = ScriptVariable.SafeName(value); }
		}

		/// <summary>
		/// True when the explicit flag is set or when any plain variable, question list, question
		/// in a list, question value variable or custom function result is used; setting false
		/// cannot hide a used member.
		/// </summary>
		public virtual Boolean Used
		{
			get 
			{ 
                if (m_Used)
                {
                    return true;
                }

				Boolean bRetVal = false;
				foreach(ScriptVariable sv in Variables)
				{
					if (sv.Used)
					{
						bRetVal = true;
						break;
					}
				}
				if (!bRetVal)
				{
					foreach (QuestionListVariable qlv in QuestionLists)
					{
						if (qlv.Used)
						{
							bRetVal = true;
							break;
						}
						else
						{
							// A question list that is not itself used still counts when one of its
							// questions or their value variables is used.
							foreach (QuestionVariable qv in qlv.Questions)
							{
								if (qv.Used)
								{
									bRetVal = true;
									break;
								}
								else if(qv.ValueVariable != null)
								{
									if (qv.ValueVariable.Used)
									{
										bRetVal = true;
										break;
									}
								}
							}
			
							if (bRetVal)
							{
								break;
							}
						}
					}
				}

				if (!bRetVal)
				{
					foreach (CustomFunctionResultVariable cfr in CustomFunctionResults)
					{
						if (cfr.Used)
						{
							bRetVal = true;
							break;
						}
					}
				}

				return bRetVal;
			}
			set { m_Used = value; }
		}

		public ScriptVariable FindVariable(String Name)
		{
			// The name is sanitised first, so Width (mm) finds a variable stored as Widthmm; only
			// Variables is searched, not question lists or results.
			String sSafeName = ScriptVariable.SafeName(Name);
			foreach (ScriptVariable sv in Variables)
			{
				if (sv.VariableName == sSafeName)
				{
					return sv;
				}
			}
			return null;
		}

		public CustomFunctionResultVariable FindCustomResultVariable(String Name)
		{
			// Compares the unsanitised FunctionName, so Name must match it exactly.
			foreach (CustomFunctionResultVariable sv in CustomFunctionResults)
			{
				if (sv.FunctionName == Name)
				{
					return sv;
				}
			}
			return null;
		}
	}
}
