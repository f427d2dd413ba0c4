/*
 * Models the variables that the generator writes into script text as declaration lines of the form
 * Dim name as type, optionally with an initialiser. Each name assigned through VariableName passes
 * through SafeName, which strips everything except ASCII letters, digits and underscore, and
 * FullVariableName prefixes a container name when one is set. The subclasses build names from a
 * prefix, a counter and backend names. Custom function results pair a result variable with a
 * Boolean not-set flag, questions and dimensions each create a companion value variable whose type
 * and value property depend on the condition type, and question lists collect question variables.
 */
using System;
using System.Collections.Generic;

namespace WeltaRiaEditor.PKScriptGenerator
{
    /// <summary> (This module generates ScriptVariable classes for PKScriptGenerator) </summary>
	internal class ScriptVariable
	{
		private String m_sVariableName;
		public String VariableType;
		public String DefaultValue;
		public Boolean Used;
		public String ContainerName;  // if this is not empty, then the questions variable is assigned to a different object

		public ScriptVariable()
		{
			m_sVariableName = null;
			VariableType = null;
			Used = false;
			// Subclasses that call this constructor implicitly keep this default, so their
			// declarations end in = Nothing unless they set DefaultValue themselves.
			DefaultValue = "Nothing";
			ContainerName = null;
		}

		public ScriptVariable(String VariableName, String VariableType, String DefaultValue, String ContainerName) :
			this()
		{
			this.VariableName = VariableName;
			this.VariableType = VariableType;
			this.DefaultValue = DefaultValue;
			this.ContainerName = ContainerName;
		}

		public String VariableName
		{
			get { return m_sVariableName; }
			// Sanitised on every assignment; assigning null throws because SafeName calls
			// ToCharArray on it.
			set { m_sVariableName = SafeName(value); }
		}
		public String GetDeclaration()
		{
			// A null or empty DefaultValue omits the initialiser, e.g. name X, type Single and
			// default -1 give Dim X as Single = -1.
			if (DefaultValue != null && DefaultValue.Length > 0)
			{
				return "Dim " + m_sVariableName + " as " + VariableType + " = " + DefaultValue;
			}
			else
			{
				return "Dim " + m_sVariableName + " as " + VariableType;
			}
		}

		/// <summary>
		/// Same text as GetDeclaration with Public in place of Dim.
		/// </summary>
		public String GetPropertyDeclaration()
		{
			if (DefaultValue != null && DefaultValue.Length > 0)
			{
				return "Public " + m_sVariableName + " as " + VariableType + " = " + DefaultValue;
			}
			else
			{
				return "Public " + m_sVariableName + " as " + VariableType;
			}
		}

		public String FullVariableName
		{
			get
			{
				String sRetVal = m_sVariableName;
				// With ContainerName Cont and name Width this yields Cont.Width; a null or empty
				// container leaves the bare name.
				if (ContainerName != null && ContainerName.Length > 0)
				{
					sRetVal = ContainerName + "." + m_sVariableName;
				}

				return sRetVal;
			}
		}

		public static String SafeName(String Name)
		{
			// Compares UTF-16 code units, so accented and other non-ASCII letters are dropped too;
			// e.g. Width (mm) becomes Widthmm, and a name made only of symbols becomes an empty
			// string.
			char[] chars = Name.ToCharArray();
			char[] newChars = new char[chars.Length];
			int nextChar = 0;
			foreach (char c in chars)
			{
                Boolean bSafeOne = false;
                bSafeOne |= c.CompareTo('a') >= 0 && c.CompareTo('z') <= 0;
                bSafeOne |= c.CompareTo('A') >= 0 && c.CompareTo('Z') <= 0;
                bSafeOne |= c.CompareTo('0') >= 0 && c.CompareTo('9') <= 0;
                bSafeOne |= c == '_';
                if (bSafeOne)
                {
                    newChars[nextChar++] = c;
                }
            }
			// Only the first nextChar slots of newChars are filled, so the string is cut to that
			// length.
			return new string(newChars, 0, nextChar);
		}
	}

	/******************************************/

	internal class CustomFunctionResultVariable : ScriptVariable
	{
		/// <summary>
		/// Boolean flag named CFNotSet_ plus the function name, declared True and placed in the
		/// same container as the result.
		/// </summary>
		public ScriptVariable NotSetVariable;
		public String FunctionName;

		/// <summary>
		/// The result variable gets a null default, so its declaration has no initialiser; e.g.
		/// function Price gives CF_Price.
		/// </summary>
		public CustomFunctionResultVariable(String FunctionName, String ReturnType, String ContainerName) :
			base("CF_" + FunctionName, ReturnType, null, ContainerName)
		{
			// Kept unsanitised because FindCustomResultVariable matches on this raw name.
			this.FunctionName = FunctionName;
			NotSetVariable = new ScriptVariable("CFNotSet_" + FunctionName, "Boolean", "True", ContainerName);
		}
	}

	/******************************************/

	internal class QuestionListVariable : ScriptVariable
	{
		public Guid GroupID;  // or QuestionGroup.GroupID for custom window
		public String GroupBackendName;
		public List<QuestionVariable> Questions;

		public QuestionListVariable(Guid GroupID, string GroupName, Int32 Counter)
		{
			this.GroupID = GroupID;
			GroupBackendName = GroupName;
			// E.g. counter 3 and group Frame give Group3_Frame.
			VariableName = "Group" + Counter + "_" + GroupName;
			Questions = new List<QuestionVariable>();
            VariableType = "QuestionGroup";
		}

		/// <summary>
		/// For a list without a group: the type is AGrilleApp, GroupID is empty, and the backend
		/// name keeps the raw Name while VariableName is sanitised.
		/// </summary>
		public QuestionListVariable(String Name)
		{
			VariableName = Name;
			VariableType = "AGrilleApp";
			GroupID = Guid.Empty;
			GroupBackendName = Name;
			Questions = new List<QuestionVariable>();
		}

	}

	/******************************************/

	internal class QuestionVariable : ScriptVariable
	{
		public Guid QuestionID;
		public String QuestionBackendName;
		public QuestionValueVariable ValueVariable;
		private QuestionConditionTypes m_eCondType;
		
		public QuestionVariable(Guid QuestionID, string QuestionName,
			Int32 Counter, QuestionConditionTypes QType, string GroupName)
		{
			m_eCondType = QType;

		    // The group part is added only when GroupName is non-empty; e.g. counter 2, group
		    // Size, question Width and FreeNumeric give Q2_Size_WidthFreeNumeric.
		    String sName = "Q" + Counter + "_";
		    if (GroupName != null && GroupName.Length > 0)
		    {
			    sName += GroupName + "_";
		    }
			VariableName = sName + QuestionName;
			switch (QType)
			{
				case QuestionConditionTypes.FreeText:
					VariableName += "FreeText";
					break;
				case QuestionConditionTypes.FreeNumeric:
					VariableName += "FreeNumeric";
					break;
			}
			// Question variables start as used, while their value variables start unused.
			Used = true;
			this.QuestionID = QuestionID;
			QuestionBackendName = QuestionName;
			VariableType = "Question";
			ValueVariable = new QuestionValueVariable(QuestionName, Counter, QType, GroupName);
		}

		public QuestionConditionTypes QuestionConditionType
		{
			get { return m_eCondType; }
		}

	}

	/******************************************/

	internal class QuestionValueVariable : ScriptVariable
	{
		public string ValueProperty;
		public QuestionValueVariable(string QuestionName,
			Int32 Counter, QuestionConditionTypes QType, String GroupName)
		{
		    // Mirrors the question name with a QV prefix; the same FreeNumeric example gives
		    // QV2_Size_WidthFloatValue.
		    String sName = "QV" + Counter + "_";
		    if (GroupName != null && GroupName.Length > 0)
		    {
			    sName += GroupName + "_";
		    }
			VariableName = sName + QuestionName;
			switch (QType)
			{
				case QuestionConditionTypes.MultiChoiceAnswer:
					VariableName += "Answer";
					break;
				case QuestionConditionTypes.FreeText:
					VariableName += "StringValue";
					break;
				case QuestionConditionTypes.FreeNumeric:
					VariableName += "FloatValue";
					break;
			}
			Used = false;
			// FreeNumeric values are Single with -1 as initial value; every other condition type
			// is a String read from a string or answer property and keeps the base default
			// Nothing.
			switch (QType)
			{
				case QuestionConditionTypes.FreeNumeric:
					VariableType = "Single";
					DefaultValue = "-1";
					ValueProperty = ".CurrentFloatValue";
					break;
				case QuestionConditionTypes.FreeText:
					VariableType = "String"; 
					ValueProperty = ".CurrentStringValue";
					break;
				default:
					VariableType = "String"; 
					ValueProperty = ".CurrentAnswerBackendName";
					break;
			}

		}
	}

	/******************************************/

	/// <remarks/>
    internal class DimensionVariable : ScriptVariable
	{
		private Guid oDimensionID = Guid.Empty;
		private string sDimensionBackendName = string.Empty;
        private DimensionValueVariable oValueVariable;
        private QuestionConditionTypes m_eCondType;

        public DimensionVariable(Guid DimensionID, string DimensionName, Int32 Counter, QuestionConditionTypes DType)
		{
			m_eCondType = DType;

			String sName = "D" + Counter + "_";
			VariableName = sName + DimensionName;
			// Any type other than MultiChoiceAnswer gets the Free suffix, e.g. counter 1,
			// dimension Width and FreeNumeric give D1_WidthFree.
			if (DType != QuestionConditionTypes.MultiChoiceAnswer)
			{
				VariableName += "Free";
			}

			Used = true;
            this.DimensionID = DimensionID;
			DimensionBackendName = DimensionName;
			VariableType = "Dimension";
			// Created last, and this throws for condition types that DimensionValueVariable does
			// not handle, such as FreeText.
			ValueVariable = new DimensionValueVariable(DimensionName, Counter, DType);
		}

		public QuestionConditionTypes QuestionConditionType
		{
			get { return m_eCondType; }
		}

	    /// <remarks/>
		public Guid DimensionID
		{
			get
		    {
			    return oDimensionID;
		    }
		    set
		    {
			    if (this.oDimensionID != value)
			    {
				    this.oDimensionID = value;
			    }
		    }
	    }

		/// <remarks/>
		public string DimensionBackendName
		{
			get
			{
				return this.sDimensionBackendName;
			}
			set
			{
				if ((this.sDimensionBackendName != value) )
				{
					this.sDimensionBackendName = value;
				}
			}
		}

		/// <remarks/>
		public DimensionValueVariable ValueVariable
		{
			get
			{
				return this.oValueVariable;
			}
			set
			{
				if ((this.oValueVariable != value))
				{
					this.oValueVariable = value;
				}
			}
		}
	}

	/******************************************/

	/// <remarks/>
    internal class DimensionValueVariable : ScriptVariable
	{
		private String sValueProperty = String.Empty;
		public DimensionValueVariable(string DimensionName, Int32 Counter, QuestionConditionTypes DType)
		{
			String sName = "DV" + Counter + "_";
			VariableName = sName + DimensionName;
			// The value name ends in Answer for MultiChoiceAnswer and Value otherwise, e.g.
			// DV1_WidthValue.
			switch (DType)
			{
				case QuestionConditionTypes.MultiChoiceAnswer:
					VariableName += "Answer";
					break;
				default:
					VariableName += "Value";
					break;
			}
			Used = false;
			switch (DType)
			{
				case QuestionConditionTypes.FreeNumeric:
					VariableType = "Single";
					DefaultValue = "-1";
					ValueProperty = ".Value";
					break;
				case QuestionConditionTypes.MultiChoiceAnswer:
					VariableType = "String"; 
					ValueProperty = ".CurrentAnswer.BackendName";
					break;
				// Only FreeNumeric and MultiChoiceAnswer are handled; any other type throws
				// NotImplementedException.
				default :
					throw new NotImplementedException("Dimension type " + DType.ToString() + " is not recognized by the rule script generator");
			}
		}

		public string ValueProperty
		{
			get { return this.sValueProperty; }
			set 
			{ 
				if (this.sValueProperty != value)
				{ 
					this.sValueProperty = value; 
				}
			}
		}
	}
}
