/*
 * A drawing rule that sets one parametric parameter to a string or numeric value and emits VB
 * CodeDom statements for that assignment. It extends ADrawingRule with a parameter reference, a
 * string value and a float value. Each of these raises its own change event and PropertyChanged,
 * but only when the value actually changes. Copy and DeepCopy rebuild the Or and And child lists
 * as new rules of this class before copying the three values. ScriptGenerator's drawing section
 * groups these rules by their parametric's BackendName before the drawing generator consumes them.
 */
using System.Data.SqlClient;
using System.CodeDom;
using WeltaRia;

namespace WeltaRiaEditor.PKScriptGenerator
{
    public class SetParameterValueDrawingRule : ADrawingRule
    {
        public event System.EventHandler ParameterChanged;
        public event System.EventHandler StringValueChanged;
        public event System.EventHandler FloatValueChanged;

        private string sStringValue = "";
        /// <summary>
        /// NaN until a value is assigned or copied in.
        /// </summary>
        private double dFloatValue = double.NaN;
        private ADrawingParametricParameter oParameter;

        #region ADrawingRule Members

        public SetParameterValueDrawingRule() : base () { }
        public SetParameterValueDrawingRule(string ConnectionString, SqlDataReader r, SimpleRuleTypes Type, SimpleRuleQuestionList SourceQuestions, SimpleRuleQuestionList TargetQuestions, CustomFunctionList CustomConditions, CustomFunctionList CustomActions, bool Silent) : base(ConnectionString, r, Type, SourceQuestions, TargetQuestions, CustomConditions, CustomActions, Silent) { }

        /// <summary>
        /// Each child rule is rebuilt as a new SetParameterValueDrawingRule filled by its own Copy,
        /// so the lists are not shared with the source. The parameter is assigned by reference, so
        /// both rules point at the same ADrawingParametricParameter.
        /// </summary>
        public override void Copy(SimpleRule SourceObject)
        {
            base.Copy(SourceObject);
            SetParameterValueDrawingRule oRule = SourceObject as SetParameterValueDrawingRule;

            if (SourceObject.OrRules != null)
            {
                this.OrRules = new SimpleRuleList();

                foreach (SimpleRule tRule in SourceObject.OrRules)
                {
                    SetParameterValueDrawingRule tr = new SetParameterValueDrawingRule();

                    tr.Copy(tRule);
                    this.OrRules.Add(tr as SimpleRule);
                }
            }

            if (SourceObject.AndedRules != null)
            {
                this.AndedRules = new SimpleRuleList();

                foreach (SimpleRule tRule in SourceObject.AndedRules)
                {
                    SetParameterValueDrawingRule tr = new SetParameterValueDrawingRule();

                    tr.Copy(tRule);
                    this.AndedRules.Add(tr as SimpleRule);
                }
            }

            this.oParameter = oRule.oParameter;
            this.sStringValue = oRule.sStringValue;
            this.dFloatValue = oRule.dFloatValue;
        }

        /// <summary>
        /// Same steps as Copy, but children are filled through DeepCopy. The parameter reference is
        /// still shared with the source.
        /// </summary>
        public override void DeepCopy(SimpleRule SourceObject)
        {
            base.DeepCopy(SourceObject);
            SetParameterValueDrawingRule oRule = SourceObject as SetParameterValueDrawingRule;

            if (SourceObject.OrRules != null)
            {
                this.OrRules = new SimpleRuleList();

                foreach (SimpleRule tRule in SourceObject.OrRules)
                {
                    SetParameterValueDrawingRule tr = new SetParameterValueDrawingRule();

                    tr.DeepCopy(tRule);
                    this.OrRules.Add(tr as SimpleRule);
                }
            }

            if (SourceObject.AndedRules != null)
            {
                this.AndedRules = new SimpleRuleList();

                foreach (SimpleRule tRule in SourceObject.AndedRules)
                {
                    SetParameterValueDrawingRule tr = new SetParameterValueDrawingRule();

                    tr.DeepCopy(tRule);
                    this.AndedRules.Add(tr as SimpleRule);
                }
            }

            this.oParameter = oRule.oParameter;
            this.sStringValue = oRule.sStringValue;
            this.dFloatValue = oRule.dFloatValue;
        }

        public override DrawingRuleTypes DrawingRuleType
        {
            get { return DrawingRuleTypes.SetParameterValue; }
        }

        /// <summary>
        /// A rule is valid only if the base checks pass and a parameter is assigned.
        /// </summary>
        public override bool IsRuleValid()
        {
            if (!base.IsRuleValid())
                return false;
            if (Parameter == null)
                return false;
            return true;
        }

        public ADrawingParametricParameter Parameter
        {
            get
            {
                return this.oParameter;
            }
            set
            {
                // The object casts force a reference comparison, so the events fire only when a
                // different instance is assigned.
                if ((object)this.oParameter != (object)value)
                {
                    this.oParameter = value;
                    OnParameterChanged();
                    OnPropertyChanged("Parameter");
                }
            }
        }

        public string StringValue
        {
            get
            {
                return this.sStringValue;
            }
            set
            {
                // Compares the strings by value, so assigning equal text raises no events.
                if (this.sStringValue != value)
                {
                    this.sStringValue = value;
                    OnStringValueChanged();
                    OnPropertyChanged("StringValue");
                }
            }
        }

        public double FloatValue
        {
            get
            {
                return this.dFloatValue;
            }
            set
            {
                // NaN compares unequal to itself, so assigning NaN while the value is already NaN
                // still raises FloatValueChanged and PropertyChanged.
                if (this.dFloatValue != value)
                {
                    this.dFloatValue = value;
                    OnFloatValueChanged();
                    OnPropertyChanged("FloatValue");
                }
            }
        }

        /// <summary>
        /// Emits a single If: when DrawingInfo.Parameters already contains BackendName, the value
        /// goes through SetValue, otherwise through Add. DrawingInfo is emitted as an argument
        /// reference, so the statements compile only inside a method with a parameter of that name.
        /// Parameter must be set, as IsRuleValid checks.
        /// </summary>
        public CodeStatementCollection GenerateSetParameterValueStatements()
        {
            CodeStatementCollection Statements = new CodeStatementCollection();
            CodeExpression expValue = null;
            switch (this.Parameter.ValueType)
            {
                case ParametricParameterValueTypes.StringValue:
                    expValue = new CodePrimitiveExpression(this.StringValue);
                    break;
                // Set casts FloatValue to float. PlusEquals and TimesEquals read the current value
                // through GetFloatValue(BackendName, 0) and combine it with FloatValue. For
                // example, TimesEquals 1.5 on "Width" yields SetValue("Width",
                // GetFloatValue("Width", 0) * (float)1.5).
                case ParametricParameterValueTypes.NumericValue:
                    switch (this.Action)
                    {
                        case SRActions.Set:
                            expValue = new CodeCastExpression(new CodeTypeReference(typeof(float)), new CodePrimitiveExpression(this.FloatValue));
                            break;
                        case SRActions.PlusEquals:
                            expValue = new CodeBinaryOperatorExpression(
                                new CodeMethodInvokeExpression(
                                    new CodePropertyReferenceExpression(new CodeArgumentReferenceExpression("DrawingInfo"), "Parameters"), 
                                    "GetFloatValue", 
                                    new CodePrimitiveExpression(this.Parameter.BackendName), 
                                    new CodePrimitiveExpression(0)),
                                CodeBinaryOperatorType.Add, 
                                new CodeCastExpression(typeof(float),
                                new CodePrimitiveExpression(this.FloatValue)));
                            break;
                        case SRActions.TimesEquals:
                            expValue = new CodeBinaryOperatorExpression(
                                new CodeMethodInvokeExpression(
                                    new CodePropertyReferenceExpression(new CodeArgumentReferenceExpression("DrawingInfo"), "Parameters"), 
                                    "GetFloatValue", 
                                    new CodePrimitiveExpression(this.Parameter.BackendName), 
                                    new CodePrimitiveExpression(0)),
                                CodeBinaryOperatorType.Multiply, 
                                new CodeCastExpression(typeof(float),
                                new CodePrimitiveExpression(this.FloatValue)));
                            break;
                    }
                    break;
            }

            CodeExpression exp1 = new CodeMethodInvokeExpression(
                new CodeMethodReferenceExpression(new CodePropertyReferenceExpression(new CodeArgumentReferenceExpression("DrawingInfo"), "Parameters"), "SetValue"), 
                new CodePrimitiveExpression(this.Parameter.BackendName), 
                expValue);
            CodeExpression exp2 = new CodeMethodInvokeExpression(
                new CodeMethodReferenceExpression(new CodePropertyReferenceExpression(new CodeArgumentReferenceExpression("DrawingInfo"), "Parameters"), "Add"),
                new CodePrimitiveExpression(this.Parameter.BackendName),
                expValue);

            // The same value expression serves both branches, so any read of the current value is
            // evaluated inside whichever branch runs.
            CodeConditionStatement Condition = new CodeConditionStatement(
                new CodeMethodInvokeExpression(
                    new CodePropertyReferenceExpression(new CodeArgumentReferenceExpression("DrawingInfo"), "Parameters"), "Contains", 
                    new CodePrimitiveExpression(this.Parameter.BackendName)));
            Condition.TrueStatements.Add(new CodeExpressionStatement(exp1));
            Condition.FalseStatements.Add(new CodeExpressionStatement(exp2));

            Statements.Add(Condition);

            return Statements;
        }
        #endregion

        #region Events
        /// <summary>
        /// Each On method raises its event only when there is a subscriber, passing this rule and
        /// empty EventArgs.
        /// </summary>
        protected virtual void OnParameterChanged()
        {
            if (ParameterChanged != null)
                ParameterChanged(this, new System.EventArgs());
        }

        protected virtual void OnStringValueChanged()
        {
            if (StringValueChanged != null)
                StringValueChanged(this, new System.EventArgs());
        }

        protected virtual void OnFloatValueChanged()
        {
            if (FloatValueChanged != null)
                FloatValueChanged(this, new System.EventArgs());
        }
        #endregion
    }
}
