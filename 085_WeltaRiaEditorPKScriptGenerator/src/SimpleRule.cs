/*
 * SimpleRule holds one condition-and-action rule: condition fields, a source question, and nested
 * AND and OR rule lists that are compared recursively. The parameterless constructor sets every
 * field to a "not specified" value. The data-reader constructor chains to it, then overwrites only
 * the columns that are not DBNull. Lookup problems during loading do not abort it; they go through
 * OnLookupErrorOccured, which sets ErrorOnLookup, appends to LookupErrorMessage and raises
 * LookupErrorOccured. Because no outside handler can subscribe before construction ends, callers
 * see these errors through the two properties. Copy and DeepCopy transfer state between rules, and
 * subclasses extend both.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using WeltaRia;

namespace WeltaRiaEditor.PKScriptGenerator
{
	/// <summary>
	/// Encapsulates a single condition and action rule.
	/// </summary>
	public class SimpleRule
	{
		#region Constructors

		/// <summary>
		/// Resets fields to their sentinels so the data-reader constructor can leave any DBNull
		/// column untouched. m_lAndedRules becomes null, but m_lOrRules is not reset here and keeps
		/// its field initializer, an empty list.
		/// </summary>
		public SimpleRule()
		{
			ProductType = ProductTypes.NotSpecified;
			BaseProductType = ProductTypes.NotSpecified;
			Shape = WindowTypes.NotSet;
			SeriesID = SERIES_NOTSPECIFIED;
			ProductConfiguration = PCONF_NULL;
			ShapeGroup = ShapeGroups.NotSpecified;
			Source = null;
			Target = null;
			Action = SRActions.None;
			WindowLocation = StandardWindowLocations.NotSpecified;
			TargetProductType = ProductTypes.NotSpecified;
			TargetShape = WindowTypes.NotSet;
			CustomSizing = CustomSizings.NotSpecified;
			CustomConditionFunctionID = CUSTOM_FUNCTION_NOTSPECIFIED;
			CustomActionFunctionID = CUSTOM_FUNCTION_NOTSPECIFIED;
			CustomConditionFunction = null;
			CustomActionFunction = null;
			m_lAndedRules = null;
			SubUnitType = SUTYPE_NULL;
			SubUnitName = null;
			ID = 0;
			RuleType = SimpleRuleTypes.NotSet;
            RuleOrder = 0.0f;
			m_sCompositeDescription = null;
			// Replaces the instance created by the field initializer with the default
			// designations.
			ConditionTypes = SimpleRuleConditionDesignations.GetDefault();
		}

		/// <summary>
		/// Reads the reader's current row. ID, RuleType and RuleOrder are always set; other columns
		/// apply only when not DBNull. Silent decides whether a missing custom condition function
		/// throws.
		/// </summary>
		public SimpleRule(string ConnectionString, SqlDataReader r, SimpleRuleTypes Type, 
			SimpleRuleQuestionList SourceQuestions, SimpleRuleQuestionList TargetQuestions, 
			CustomFunctionList CustomConditions, CustomFunctionList CustomActions, bool Silent)
			: this()
		{
			ID = (int)r["SimpleRuleID"];
			RuleType = Type;
            // Convert.ToSingle accepts any numeric column type, but a DBNull RuleOrder throws
            // InvalidCastException.
            RuleOrder  = System.Convert.ToSingle(r["RuleOrder"]);

			// The (int) unbox needs the column to hold an Int32. ShapeGroup, Action,
			// WindowLocation and CustomSizing use Convert.ToInt32 instead, so those may be stored
			// as other numeric types.
			object oTemp = r["SeriesID"];
			if (oTemp != DBNull.Value)
				SeriesID = (int)oTemp;
			oTemp = r["ShapeID"];
			if (oTemp != DBNull.Value)
				Shape = (WindowTypes)(int)oTemp;
			oTemp = r["ProductTypeID"];
			if (oTemp != DBNull.Value)
				ProductType = (ProductTypes)(int)oTemp;
			oTemp = r["BaseProductTypeID"];
			if (oTemp != DBNull.Value)
				BaseProductType = (ProductTypes)(int)oTemp;
			oTemp = r["ProductConfigurationID"];
			if (oTemp != DBNull.Value)
				ProductConfiguration = (ProductConfigurations)(int)oTemp;
			oTemp = r["ShapeGroup"];
			if (oTemp != DBNull.Value)
				ShapeGroup = (ShapeGroups) Convert.ToInt32(oTemp);
			oTemp = r["Action"];
			if (oTemp != DBNull.Value)
				Action = (SRActions)Convert.ToInt32(oTemp);
			// The target columns are read only for WindowTransform rules; other rule types keep
			// NotSet and NotSpecified targets.
			if (Type == SimpleRuleTypes.WindowTransform)
			{
				oTemp = r["TargetShapeID"];
				if (oTemp != DBNull.Value)
					TargetShape = (WindowTypes)(int)oTemp;
				oTemp = r["TargetProductTypeID"];
				if (oTemp != DBNull.Value)
					TargetProductType = (ProductTypes)(int)oTemp;
			}
			oTemp = r["WindowLocation"];
			if (oTemp != DBNull.Value)
				WindowLocation = (StandardWindowLocations) Convert.ToInt32(oTemp);
			oTemp = r["CustomSizing"];
			if (oTemp != DBNull.Value)
				CustomSizing = (CustomSizings) Convert.ToInt32(oTemp);

			// If the ID is not in SourceQuestions, the exception is recorded as a lookup error and
			// Source stays null, so loading goes on.
			oTemp = r["SourceQuestionID"];
			try
			{
				if (oTemp != DBNull.Value)
					Source = SourceQuestions[(int)oTemp];
			}
			catch (Exception TempException)
			{
				OnLookupErrorOccured(TempException.Message + "  This is most likely because a question or answer that this rule references was removed from the system.");
			}
			oTemp = r["TargetQuestionID"];
			try
			{
				if (oTemp != DBNull.Value)
					Target = TargetQuestions[(int)oTemp];
			}
			catch (Exception TempException)
			{
				OnLookupErrorOccured(TempException.Message + "  This is most likely because a question or answer that this rule references was removed from the system.");
			}
			// An empty catch swallows any exception from these two columns, such as a column
			// missing from the result set, and keeps the SUTYPE_NULL and null defaults.
			try
			{
				oTemp = r["SubUnitTypeID"];
				if (oTemp != DBNull.Value)
					SubUnitType = (SubUnitTypes) (int)oTemp;

				oTemp = r["SubUnitName"];
				if (oTemp != DBNull.Value)
					SubUnitName = (string)oTemp;
			}
			catch {}

			// The ID is kept even when no function is found. A null CustomConditions skips the
			// lookup and leaves CustomConditionFunction null. An unknown ID throws
			// ApplicationException unless Silent is true.
			oTemp = r["CustomConditionFunctionID"];
			if (oTemp != null && oTemp != DBNull.Value)
			{
				CustomConditionFunctionID = (int)oTemp;
				if (CustomConditions != null)
				{
					if (CustomConditions.ContainsKey(CustomConditionFunctionID))
						CustomConditionFunction = CustomConditions[CustomConditionFunctionID];
					else if (!Silent)
						throw new ApplicationException("The custom function record is missing for one of the rules. Custom function ID " + CustomConditionFunctionID.ToString() + 
							", rule ID " + ID.ToString());
				}
			}

			// Same lookup as for conditions, but the empty catch below also catches the
			// ApplicationException thrown here. A missing action function therefore never stops
			// loading, and the ID is still stored.
			try
			{
				oTemp = r["CustomActionFunctionID"];
				if (oTemp != null && oTemp != DBNull.Value)
				{
					CustomActionFunctionID = (int)oTemp;
					if (CustomActions != null)
					{
						if (CustomActions.ContainsKey(CustomActionFunctionID))
							CustomActionFunction = CustomActions[CustomActionFunctionID];
						else if (!Silent)
							throw new ApplicationException("The custom function record is missing for one of the rules. Custom function ID " + CustomActionFunctionID.ToString() + 
								", rule ID " + ID.ToString());
					}
				}
			}
			catch {}

			//New fields - optional so as not to break backward compatibility
			try
			{
				// Reading a column the reader lacks throws; the catch turns that into null, so
				// Description stays null.
				oTemp = r["Description"];
			}
			catch
			{
				oTemp = null;
			}
			if (oTemp != null && oTemp != DBNull.Value)
				Description = ((string)oTemp).Trim();//Trim whitespace
			
			//Condition types designations
			try
			{
				oTemp = r["ConditionTypesID"];
			}
			catch
			{
				oTemp = null;
			}
			if (oTemp != null && oTemp != DBNull.Value)
			{
				// Falls back to the default when the lookup returns null, so ConditionTypes is
				// never null after this constructor.
				ConditionTypes = SimpleRuleConditionDesignations.GetFromDatabase(ConnectionString, (int)oTemp);
				if (ConditionTypes == null)
					ConditionTypes = SimpleRuleConditionDesignations.GetDefault();
			}
			else
				ConditionTypes = SimpleRuleConditionDesignations.GetDefault();

			//Is this rule created using the Editor?
			if(!IsEditorCreated(ConnectionString, r))
				OnLookupErrorOccured("Rule was not created using the Editor.");
		}
		#endregion

		#region Public Methods

		/// <summary>
		/// Shallow copy. Questions, custom functions and ConditionTypes become shared references.
		/// The AND and OR lists are new list objects that hold the same rule instances: adding to
		/// this list leaves the source alone, but editing a contained rule affects both. A null
		/// source list leaves this rule's list as it was.
		/// </summary>
		public virtual void Copy(SimpleRule SourceObject)
		{			
			Source = SourceObject.Source;
			Target = SourceObject.Target;
			if (SourceObject.m_lAndedRules != null)
			{
				m_lAndedRules = new SimpleRuleList();
				foreach (SimpleRule TempRule in SourceObject.m_lAndedRules)
					m_lAndedRules.Add(TempRule);
			}
			if (SourceObject.m_lOrRules != null)
			{
				m_lOrRules = new SimpleRuleList();
				foreach (SimpleRule TempRule in SourceObject.m_lOrRules)
					m_lOrRules.Add(TempRule);
			}
			ProductType = SourceObject.ProductType;
			BaseProductType = SourceObject.BaseProductType;
			Shape = SourceObject.Shape;
			SeriesID = SourceObject.SeriesID;
			ProductConfiguration = SourceObject.ProductConfiguration;
			WindowLocation = SourceObject.WindowLocation;
			ShapeGroup = SourceObject.ShapeGroup;
			CustomSizing = SourceObject.CustomSizing;
			CustomConditionFunctionID = SourceObject.CustomConditionFunctionID;
			CustomActionFunctionID = SourceObject.CustomActionFunctionID;
			CustomConditionFunction = SourceObject.CustomConditionFunction;
			CustomActionFunction = SourceObject.CustomActionFunction;
			SubUnitType = SourceObject.SubUnitType;
			SubUnitName = SourceObject.SubUnitName;
			ID = SourceObject.ID;
			RuleType = SourceObject.RuleType;
			RuleOrder = SourceObject.RuleOrder;
			m_sCompositeDescription = SourceObject.m_sCompositeDescription;
			Action = SourceObject.Action;
			TargetProductType = SourceObject.TargetProductType;
			TargetShape = SourceObject.TargetShape;
			ConditionTypes = SourceObject.ConditionTypes;
			// The lookup error state travels with the copy, so a copied rule still reports its
			// load problems.
			ErrorOnLookup = SourceObject.ErrorOnLookup;
			LookupErrorMessage = SourceObject.LookupErrorMessage;
		}

		/// <summary>
		/// DeepCopy clones the questions, rebuilds the nested AND and OR lists recursively, and
		/// clones ConditionTypes. CustomFunction references and strings are still shared. A null
		/// source question or list leaves this rule's current value in place.
		/// </summary>
		public virtual void DeepCopy(SimpleRule SourceObject)
		{
			if (SourceObject.Source != null)
			{
				Source = new SimpleRuleQuestion();
				Source.DeepCopy(SourceObject.Source);
			}
			if (SourceObject.Target != null)
			{
				Target = new SimpleRuleQuestion();
				Target.DeepCopy(SourceObject.Target);
			}
			if (SourceObject.m_lOrRules != null)
			{
				m_lOrRules = new SimpleRuleList();
				foreach (SimpleRule TempRule in SourceObject.m_lOrRules)
				{
					// Each nested copy is a plain SimpleRule, whatever the runtime type of
					// TempRule. The recursive DeepCopy handles any depth of nesting.
					SimpleRule TargetRule = new SimpleRule();
					TargetRule.DeepCopy(TempRule);
					m_lOrRules.Add(TargetRule);
				}
			}
			if (SourceObject.m_lAndedRules != null)
			{
				m_lAndedRules = new SimpleRuleList();
				foreach (SimpleRule TempRule in SourceObject.m_lAndedRules)
				{
					SimpleRule TargetRule = new SimpleRule();
					TargetRule.DeepCopy(TempRule);
					m_lAndedRules.Add(TargetRule);
				}
			}
			ProductType = SourceObject.ProductType;
			BaseProductType = SourceObject.BaseProductType;
			Shape = SourceObject.Shape;
			SeriesID = SourceObject.SeriesID;
			ProductConfiguration = SourceObject.ProductConfiguration;
			WindowLocation = SourceObject.WindowLocation;
			ShapeGroup = SourceObject.ShapeGroup;
			CustomSizing = SourceObject.CustomSizing;
			CustomConditionFunctionID = SourceObject.CustomConditionFunctionID;
			CustomActionFunctionID = SourceObject.CustomActionFunctionID;
			CustomConditionFunction = SourceObject.CustomConditionFunction;
			CustomActionFunction = SourceObject.CustomActionFunction;
			SubUnitType = SourceObject.SubUnitType;
			SubUnitName = SourceObject.SubUnitName;
			ID = SourceObject.ID;
			RuleType = SourceObject.RuleType;
			RuleOrder = SourceObject.RuleOrder;
			m_sCompositeDescription = SourceObject.m_sCompositeDescription;
			Action = SourceObject.Action;
			TargetProductType = SourceObject.TargetProductType;
			TargetShape = SourceObject.TargetShape;
			// A fresh designation object is filled from the source, so later edits to either
			// rule's ConditionTypes stay separate.
			ConditionTypes = new SimpleRuleConditionDesignations();
			ConditionTypes.DeepCopy(SourceObject.ConditionTypes);
			ErrorOnLookup = SourceObject.ErrorOnLookup;
			LookupErrorMessage = SourceObject.LookupErrorMessage;
		}
		#endregion

		#region Public Properties

		public string Description
		{
			get {return m_sCompositeDescription;}
			set {m_sCompositeDescription = value;}
		}

		/// <summary>
		/// AndedRules may be null after the parameterless constructor, while OrRules starts as an
		/// empty list, so readers of AndedRules must check for null.
		/// </summary>
		public SimpleRuleList AndedRules
		{
			get {return m_lAndedRules;}
			set {m_lAndedRules = value;}
		}

		public SimpleRuleList OrRules
		{
			get {return m_lOrRules;}
			set {m_lOrRules = value;}
		}

		/// <summary>
		/// Compares only condition data. Action, Target, the target fields, ID, RuleOrder and the
		/// custom action function are ignored. CustomConditionFunction is compared by reference.
		/// Nested lists must match element by element in the same order, and a null list counts as
		/// zero rules, so null equals empty.
		/// </summary>
		public virtual bool SameCondition(SimpleRule rule)
		{
			if(rule == null)
				return false;
          bool SameCondition = ProductType == rule.ProductType && BaseProductType == rule.BaseProductType;
			SameCondition &= Shape == rule.Shape && SeriesID == rule.SeriesID;
			SameCondition &= WindowLocation == rule.WindowLocation;
			SameCondition &= ShapeGroup == rule.ShapeGroup;
			SameCondition &= ProductConfiguration == rule.ProductConfiguration;
			SameCondition &= CustomSizing == rule.CustomSizing;
			SameCondition &= CustomConditionFunction == rule.CustomConditionFunction;
			SameCondition &= SubUnitType == rule.SubUnitType;
			SameCondition &= SubUnitName == rule.SubUnitName;
			// The && skips ConditionTypes.SameCondition once an earlier field differs.
			SameCondition = SameCondition && ConditionTypes.SameCondition(rule.ConditionTypes);
			if (SameCondition)
			{
				// With no Source, the rules match only if the other's Source is also null;
				// otherwise the comparison is delegated, possibly with a null argument.
				if (Source == null)
					SameCondition = rule.Source == null;
				else
					SameCondition = Source.SameCondition(rule.Source);
			}
			int RuleCount1 = m_lAndedRules == null ? 0 : m_lAndedRules.Count;
			int RuleCount2 = rule.AndedRules == null ? 0 : rule.AndedRules.Count;
			SameCondition &= RuleCount1 == RuleCount2;
			// The loop condition stops at the first nested mismatch.
			for (int i = 0; SameCondition && i < RuleCount1; ++i)
				SameCondition &= m_lAndedRules[i].SameCondition(rule.AndedRules[i]);

			RuleCount1 = m_lOrRules == null ? 0 : m_lOrRules.Count;
			RuleCount2 = rule.OrRules == null ? 0 : rule.OrRules.Count;
			SameCondition &= RuleCount1 == RuleCount2;
			for (int i = 0; SameCondition && i < RuleCount1; ++i)
				SameCondition &= m_lOrRules[i].SameCondition(rule.OrRules[i]);

			return SameCondition;
		}

		/// <summary>
		/// Looks at this rule and its direct AND rules only, one level deep; OR rules are not
		/// examined. An ID of CUSTOM_FUNCTION_NOTSPECIFIED (0) means no custom condition.
		/// </summary>
		public bool UsesCustomCondition
		{
			get 
			{
				if (CustomConditionFunctionID != CUSTOM_FUNCTION_NOTSPECIFIED)
					return true;
				if (m_lAndedRules != null)
				{
					foreach (SimpleRule TempRule in m_lAndedRules)
					{
						if (TempRule.CustomConditionFunctionID != CUSTOM_FUNCTION_NOTSPECIFIED)
							return true;
					}
				}
				return false;
			}
		}

		/// <summary>
		/// Both setters are protected, so only this class hierarchy (OnLookupErrorOccured, Copy,
		/// DeepCopy) changes the error state. No change event is raised.
		/// </summary>
		public bool ErrorOnLookup
		{
			get {return bErrorOnLookup;}
			protected set
			{
				if(bErrorOnLookup != value)
					bErrorOnLookup = value;
			}
		}
		public string LookupErrorMessage
		{
			get {return sLookupErrorMessage;}
			protected set
			{
				if(sLookupErrorMessage != value)
					sLookupErrorMessage = value;
			}
		}
		#endregion

		#region Protected Methods

		/// <summary>
		/// Messages accumulate with a leading line break each time. Starting from "", a first call
		/// with "A" gives "\r\nA", and a second with "B" gives "\r\nA\r\nB". The event carries only
		/// the newest message.
		/// </summary>
		protected virtual void OnLookupErrorOccured(string ErrorMessage)
		{
			ErrorOnLookup = true;
			LookupErrorMessage = LookupErrorMessage + "\r\n" + ErrorMessage;
			if(LookupErrorOccured != null)
				LookupErrorOccured(this, new LookupErrorOccuredEventArgs(ErrorMessage));
		}


		/// <summary>
		/// True when this rule or a direct AND rule has a window, wrapping or grille question as
		/// Source. OR rules are checked recursively, together with their own AND and OR rules.
		/// </summary>
		public bool ContainsQuestionCondition()
		{
			if (Source != null)
			{
				switch (Source.Type)
				{
					case SimpleRuleQuestionTypes.WindowQuestion:
					case SimpleRuleQuestionTypes.WrappingQuestion:
					case SimpleRuleQuestionTypes.GrilleAppQuestion:
						return true;
				}
			}
			if (m_lAndedRules != null)
			{
				foreach (SimpleRule TempRule in m_lAndedRules)
				{
					if (TempRule.Source != null)
					{
						switch (TempRule.Source.Type)
						{
							case SimpleRuleQuestionTypes.WindowQuestion:
							case SimpleRuleQuestionTypes.WrappingQuestion:
							case SimpleRuleQuestionTypes.GrilleAppQuestion:
								return true;
						}
					}
				}
			}
			// OrRules is iterated directly; it relies on m_lOrRules holding a list, which its
			// field initializer provides.
			foreach (SimpleRule TempRule in OrRules)
			{
				if (TempRule.ContainsQuestionCondition())
					return true;
			}
			return false;
		}

		#endregion

		#region Instance Data

		/// <summary>
		/// Source takes part in SameCondition and ContainsQuestionCondition, while Target is only
		/// loaded and copied.
		/// </summary>
		public SimpleRuleQuestion Source;
		public SimpleRuleQuestion Target;
		private SimpleRuleList m_lAndedRules;
		public ProductTypes ProductType;
		public ProductTypes BaseProductType;
		public WindowTypes Shape;
		public int SeriesID;
		public ProductConfigurations ProductConfiguration;
		public StandardWindowLocations WindowLocation;
		public ShapeGroups ShapeGroup;
		public CustomSizings CustomSizing;
		public int CustomConditionFunctionID;
		public int CustomActionFunctionID;
		public CustomFunction CustomConditionFunction;
		public CustomFunction CustomActionFunction;
		public SubUnitTypes SubUnitType;
		public string SubUnitName;
		public int ID;
		public SimpleRuleTypes RuleType;
        public float RuleOrder;
		private string m_sCompositeDescription;

		//Action stuff
		public SRActions Action;
		public ProductTypes TargetProductType;
		public WindowTypes TargetShape;

		//Error Data
		private bool bErrorOnLookup;

		#endregion
		
		#region Events

		public event EventHandler<LookupErrorOccuredEventArgs> LookupErrorOccured;

		#endregion

		#region Constants

		/// <summary>
		/// These are the sentinels the parameterless constructor assigns. An ID of 0 is what
		/// UsesCustomCondition treats as no custom function, and the -1 casts mark product
		/// configuration and sub-unit type as unset.
		/// </summary>
		public const int SERIES_NOTSPECIFIED = 0;
		public const int GAI_NOTSPECIFIED = 0;
		public const int GPI_NOTSPECIFIED = 0;
		internal const ProductConfigurations PCONF_NULL = (ProductConfigurations)(-1);
		internal const SubUnitTypes SUTYPE_NULL = (SubUnitTypes)(-1);
		public const int CUSTOM_FUNCTION_NOTSPECIFIED = 0;

		#endregion
		
		#region Public Fields

		/// <summary>
		/// Type of conditions for this rule set.
		/// </summary>
		public SimpleRuleConditionDesignations ConditionTypes = new SimpleRuleConditionDesignations();

		#endregion

		#region Private Implementation

		/// <summary>
		/// The lookup error message has a default value.
		/// </summary>
		private string sLookupErrorMessage = ""; 

		/// <summary>
		/// Starts as an empty list, unlike m_lAndedRules, and is replaced only by Copy, DeepCopy or
		/// the OrRules setter.
		/// </summary>
		SimpleRuleList m_lOrRules = new SimpleRuleList(); 

		/// <summary>
		/// This rule was created using the Editor?
		/// Starting with schema 34 this routine checks to see if the rule was created using the Editor by checking the
		/// EditorCreated field. With earlier schema it always returns true, because files were created using
		/// the COM interface.
		/// </summary>
		private bool IsEditorCreated(string ConnectionString, SqlDataReader oReader)
		{
			// Below schema 34 the reader is not consulted at all.
			if((int)DataAccess.DBSchema(ConnectionString) < 34)
				return true;
			else
			{
				// At schema 34 and above, a null reader still yields true, and a DBNull
				// EditorCreated value yields false.
				bool bRetVal = true;
				if(oReader != null)
				{
					object oVal = null;
					oVal = oReader["EditorCreated"];
					// The (bool) unbox needs EditorCreated to be a bit column.
					bRetVal = (oVal != null && oVal != DBNull.Value) ? (bool)oVal : false; 
				}

				return bRetVal;
			}
		}
		#endregion
	}
}
