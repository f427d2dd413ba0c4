using System;
using System.Collections.Generic;
using System.Text;
using System.Data;
using System.CodeDom;
using System.Data.SqlClient;
using WeltaRia;
using System.ComponentModel;

namespace WeltaRiaEditor.PKScriptGenerator
{
	/// <summary>
	/// Encapsulates a rule with associated drawing rule information.
	/// </summary>
	public abstract class ADrawingRule : SimpleRule, INotifyPropertyChanged
	{
        /// <summary>
        /// Retrieves rules of type TargetType from the data source.
        /// </summary>
        /// <param name="SourceConnectionString">The data source to retreive rules from.</param>
        /// <param name="TargetType">The type of the rules to return.</param>
        /// <returns>The requested DrawingRules.</returns>
        public static ADrawingRule[] GetAllFromDatabase(string SourceConnectionString, SimpleRuleTypes TargetType)
        {
            // Returns one entry per loaded rule; rules whose type is neither drawing type are
            // added as null entries, so callers must skip nulls.
            List<ADrawingRule> ruleCollection = new List<ADrawingRule>();
            SimpleRuleList rules = new SimpleRuleList();
            rules.LoadFromDB(SourceConnectionString, TargetType);

            ADrawingRule objADrawingRule;

            foreach (SimpleRule simpleRule in rules)
            {
                objADrawingRule = null;
                switch(simpleRule.RuleType)
                {
                    case SimpleRuleTypes.SwitchDrawingParametric:
                        objADrawingRule = new SetParametricDrawingRule();
                        break;
                    case SimpleRuleTypes.SetDrawingParameterValue:
                        objADrawingRule = new SetParameterValueDrawingRule();
                        break;
                }
                
                //Act only if we were able to construct a DrawingRule
                if (objADrawingRule != null)
                {
                    // Copy runs before the drawing fields are read, since Copy from a plain
                    // SimpleRule leaves DrawingRuleID and StandardRule untouched.
                    objADrawingRule.Copy(simpleRule);

                    //Retrieve the information about the DrawingRule
                    SqlConnection myConnection = new SqlConnection(SourceConnectionString);
                    myConnection.Open();
                    SqlCommand myCommand = new SqlCommand("SELECT * FROM DrawingRules WHERE SimpleRuleID = @SimpleRuleID", myConnection);
                    myCommand.Parameters.AddWithValue("@SimpleRuleID", simpleRule.ID);
                    // SingleRow limits the read to the first matching row, so only one
                    // DrawingRules record per rule is used.
                    SqlDataReader myReader = myCommand.ExecuteReader(CommandBehavior.SingleRow);
                    
                    while (myReader.Read())
                    {
                        objADrawingRule.DrawingRuleID = myReader.GetInt32(myReader.GetOrdinal("ID"));
                        // Assigning through the properties raises change events during loading as
                        // well.
                        objADrawingRule.StandardRule = myReader.GetBoolean(myReader.GetOrdinal("StandardRule"));
                        switch (objADrawingRule.RuleType)
						{
							case SimpleRuleTypes.SwitchDrawingParametric:
								((SetParametricDrawingRule)objADrawingRule).Parametric = ADrawingParametric.GetFromDatabase(SourceConnectionString, myReader.GetInt32(myReader.GetOrdinal("TargetParametric")));
								break;
							case SimpleRuleTypes.SetDrawingParameterValue:
								((SetParameterValueDrawingRule)objADrawingRule).Parameter = ADrawingParametricParameter.GetFromDatabase(SourceConnectionString, myReader.GetInt32(myReader.GetOrdinal("TargetParametricParameter")), ADrawingParametric.GetFromDatabase(SourceConnectionString, myReader.GetInt32(myReader.GetOrdinal("TargetParametric"))));
                                // Value columns are nullable, so each is read only when present
                                // and the other keeps its default.
                                if (!myReader.IsDBNull(myReader.GetOrdinal("ParameterStringValue")))
                                    ((SetParameterValueDrawingRule)objADrawingRule).StringValue = myReader.GetString(myReader.GetOrdinal("ParameterStringValue"));
                                if (!myReader.IsDBNull(myReader.GetOrdinal("ParameterFloatValue")))
                                    ((SetParameterValueDrawingRule)objADrawingRule).FloatValue = myReader.GetDouble(myReader.GetOrdinal("ParameterFloatValue"));
								break;
						}
                    }

                    myConnection.Close();
                }

                ruleCollection.Add(objADrawingRule);
            }

            return ruleCollection.ToArray();
        }


		#region Constructors

		/// <summary>
		/// Initialize all instance variables.
		/// </summary>
		public ADrawingRule()
		{
		}


		/// <summary>
		/// Initialize all instance variables based on a SQL datareader.
		/// </summary>
		public ADrawingRule(string ConnectionString, SqlDataReader r, SimpleRuleTypes Type,
			SimpleRuleQuestionList SourceQuestions, SimpleRuleQuestionList TargetQuestions,
			CustomFunctionList CustomConditions, CustomFunctionList CustomActions, bool Silent) : base(ConnectionString, r, Type, SourceQuestions, TargetQuestions, CustomConditions, CustomActions, Silent)
		{
		}


		/// <summary>
		/// Shallow copy of a simple rule.
		/// </summary>
		public override void Copy(SimpleRule SourceObject)
		{
			base.Copy(SourceObject);

			// Drawing fields are copied only when the source is itself a drawing rule.
			ADrawingRule SourceRule = SourceObject as ADrawingRule;
			if (SourceRule != null)
			{
				iDrawingRuleID = SourceRule.iDrawingRuleID;
				bStandardRule = SourceRule.bStandardRule;
			}
		}


		/// <summary>
		/// Deep copy of a simple rule.
		/// </summary>
		public override void DeepCopy(SimpleRule SourceObject)
		{
			base.DeepCopy(SourceObject);

			ADrawingRule SourceRule = SourceObject as ADrawingRule;
			if (SourceRule != null)
			{
				iDrawingRuleID = SourceRule.iDrawingRuleID;
				bStandardRule = SourceRule.bStandardRule;
			}
		}
		#endregion


		#region Public Properties
		/// <summary>
		/// The drawing rule's ID.
		/// </summary>
		public int DrawingRuleID
		{
			get { return iDrawingRuleID; }
			set
			{
				if (iDrawingRuleID != value)
				{
					iDrawingRuleID = value;
					OnIDChanged();
					// The event names "ID" rather than "DrawingRuleID", so bindings must listen
					// for "ID".
					OnPropertyChanged("ID");
				}
			}
		}


		/// <summary>
		/// Is this rule a standard rule?
		/// </summary>
		public bool StandardRule
		{
			get { return bStandardRule; }
			set
			{
				if (bStandardRule != value)
				{
					bStandardRule = value;
					OnStandardRuleStateChanged();
					OnPropertyChanged("StandardRule");
				}
			}
		}


		/// <summary>
		/// The specific type of drawing this rule is concerned about.
		/// </summary>
		public abstract DrawingRuleTypes DrawingRuleType
		{
			get;
		}
		#endregion


		#region Public Methods
		/// <summary>
		/// Is this rule valid? A rule is valid as long as it has something to change.
		/// </summary>
		public virtual bool IsRuleValid()
		{
			return true;
		}


		/// <summary>
		/// Create a series of statements based on this rule.
		/// </summary>
		/// <returns>A collection of code statements.</returns>
		public virtual CodeStatementCollection GenerateRuleStatements()
		{
			return new CodeStatementCollection();
		}
		#endregion

		
		#region Protected Methods

		/// <summary>
		/// A property has been changed in this rule.
		/// </summary>
		/// <param name="PropertyName">The name of the property that changed.</param>
		protected virtual void OnPropertyChanged(string PropertyName)
		{
			if (PropertyChanged != null)
				PropertyChanged(this, new PropertyChangedEventArgs(PropertyName));
		}


		/// <summary>
		/// Send an event indicating that the ID of this drawing rule changed.
		/// </summary>
		protected virtual void OnIDChanged()
		{
			if (IDChanged != null)
				IDChanged(this, new EventArgs());
		}
	

		/// <summary>
		/// Send an event indicating that the drawing rule changed into or out of a standard rule.
		/// </summary>
		protected virtual void OnStandardRuleStateChanged()
		{
			if (StandardRuleStateChanged != null)
				StandardRuleStateChanged(this, new EventArgs());
		}
		#endregion


		#region Events

		public event PropertyChangedEventHandler PropertyChanged;
		public event EventHandler IDChanged;
		public event EventHandler StandardRuleStateChanged;
		#endregion


		#region Instance Data
		/// <summary>
		/// -1 means the drawing rule has no database record yet.
		/// </summary>
		private int iDrawingRuleID = -1;
		private bool bStandardRule;
		#endregion
	}
}
