using System;
using System.Data.SqlClient;
using System.CodeDom;
using System.CodeDom.Compiler;

namespace WeltaRiaEditor.PKScriptGenerator
{
    /// <summary>
    /// Rule to create a drawing parametric object
    /// </summary>
    public class SetParametricDrawingRule : ADrawingRule
    {
        #region Internal Data
        /// <summary>
        /// Shared by reference between copies; neither Copy nor DeepCopy clones it.
        /// </summary>
        private ADrawingParametric oParametric;
        #endregion
        #region Constructors
        /// <summary>
        /// Default Constructor
        /// </summary>
        public SetParametricDrawingRule()
        {

        }

        /// <summary>
        /// Full constructor.
        /// </summary>
        /// <param name="ConnectionString">The connection string to use to connect to the SQL database.</param>
        /// <param name="r">The SqlDataReader object to reference when reading the data from the database.</param>
        /// <param name="Type">The type of object to be created.</param>
        /// <param name="SourceQuestions">The path of the conditions to reach this rule.</param>
        /// <param name="TargetQuestions">The target questions involed in creating this rule.</param>
        /// <param name="CustomConditions">The custom functions to use as conditions.</param>
        /// <param name="CustomActions">The custom functions to use as actions.</param>
        /// <param name="Silent">Whether the rule should notify the user of any errors during load.</param>
        public SetParametricDrawingRule(String ConnectionString, SqlDataReader r, SimpleRuleTypes Type, SimpleRuleQuestionList SourceQuestions, SimpleRuleQuestionList TargetQuestions, CustomFunctionList CustomConditions, CustomFunctionList CustomActions, bool Silent)
            : base(ConnectionString, r, Type, SourceQuestions, TargetQuestions, CustomConditions, CustomActions, Silent)
        {

        }
        #endregion

        #region Events and Delegates
        /// <summary>
        /// Event raised when the parametric changes
        /// </summary>
        public event EventHandler ParametricChanged;
        #endregion

        #region Functionality
        public override void Copy(SimpleRule SourceObject)
        {
            base.Copy(SourceObject);

            // If SourceObject is not a SetParametricDrawingRule this is null, and the last line of
            // the method throws.
            SetParametricDrawingRule SourceParametricRule = SourceObject as SetParametricDrawingRule;

            if (SourceObject.OrRules != null)
            {
                // A fresh list stops this rule from sharing the source's OR list; when the source
                // list is null the existing list is kept.
                OrRules = new SimpleRuleList();
                foreach (SimpleRule R in SourceObject.OrRules)
                {
                    // Child rules are rebuilt as SetParametricDrawingRule whatever their own type,
                    // which makes each child's Copy need that type too.
                    SetParametricDrawingRule NewRule = new SetParametricDrawingRule();
                    NewRule.Copy(R);
                    OrRules.Add(NewRule);
                }
            }

            if (SourceObject.AndedRules != null)
            {
                AndedRules = new SimpleRuleList();
                foreach (SimpleRule R in SourceObject.AndedRules)
                {
                    SetParametricDrawingRule NewRule = new SetParametricDrawingRule();
                    NewRule.Copy(R);
                    AndedRules.Add(NewRule);
                }
            }

            oParametric = SourceParametricRule.oParametric;
        }
        
        public override void DeepCopy(SimpleRule SourceObject)
        {
            base.DeepCopy(SourceObject);

            SetParametricDrawingRule SourceParametricRule = SourceObject as SetParametricDrawingRule;

            if (SourceObject.OrRules != null)
            {
                OrRules = new SimpleRuleList();
                foreach (SimpleRule R in SourceObject.OrRules)
                {
                    // Each nested rule is deep copied recursively; only the parametric remains
                    // shared.
                    SetParametricDrawingRule NewRule = new SetParametricDrawingRule();
                    NewRule.DeepCopy(R);
                    OrRules.Add(NewRule);
                }
            }

            if (SourceObject.AndedRules != null)
            {
                AndedRules = new SimpleRuleList();
                foreach (SimpleRule R in SourceObject.AndedRules)
                {
                    SetParametricDrawingRule NewRule = new SetParametricDrawingRule();
                    NewRule.DeepCopy(R);
                    AndedRules.Add(NewRule);
                }
            }

            // Even a deep copy keeps a reference to the same parametric object.
            oParametric = SourceParametricRule.oParametric;
        }
        #endregion
        #region Propetries
        /// <summary>
        /// Gets the type of this drawing rule.
        /// </summary>
        public override DrawingRuleTypes DrawingRuleType
        {
            get { return DrawingRuleTypes.SetParametric; }
        }
        /// <summary>
        /// The parametric to assign as true.
        /// </summary>
        public ADrawingParametric Parametric
        {
            get
            {
                return oParametric;
            }
            set
            {
                // Events only fire on a real change, and ParametricChanged fires before
                // PropertyChanged.
                if (oParametric != value)
                {
                    oParametric = value;
                    OnParametricChanged();
                    OnPropertyChanged("Parametric");
                }
            }
        }
        #endregion
        #region CodeDom Evaluation
        /// <summary>
        /// Generates the code statement for a single parameter value to statefull object
        /// </summary>
        /// <returns>the code associated with the assinging of a value</returns>
        public CodeStatementCollection GenerateSetParametricStatements()
        {
            // Parametric must be set, or reading BackendName throws.
            CodeStatementCollection RetVal = new CodeStatementCollection();//Results

            // Assign the parametric name
            RetVal.Add(new CodeAssignStatement(
                new CodePropertyReferenceExpression(new CodeArgumentReferenceExpression("DrawingInfo"), "ParametricName"),
                new CodePrimitiveExpression(Parametric.BackendName)));

            // return the statemnets
            return RetVal;
        }
        #endregion
        #region Event Handlers
        /// <summary>
        /// Raises the private event handler if it has any subscribers.
        /// </summary>
        protected virtual void OnParametricChanged()
        {
            // The null check skips raising the event when no handlers are attached.
            if (ParametricChanged != null)
            {
                ParametricChanged(this, new EventArgs());
            }
        }
        #endregion

    }
}
