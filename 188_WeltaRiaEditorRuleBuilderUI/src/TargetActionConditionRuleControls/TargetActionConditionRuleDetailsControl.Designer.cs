namespace WeltaRiaEditor.RuleBuilder.UI.TargetActionConditionRuleControls
{
    partial class TargetActionConditionRuleDetailsControl
    {
        /// <summary> 
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(TargetActionConditionRuleDetailsControl));
            this.gbTarget = new System.Windows.Forms.GroupBox();
            this.oGrilleTargetControl = new WeltaRiaEditor.RuleBuilder.UI.TargetActionConditionRuleControls.TargetControls.GrilleTargetControl();
            this.oQnATargetControl = new WeltaRiaEditor.RuleBuilder.UI.TargetActionConditionRuleControls.TargetControls.QnATargetControl();
            this.oPricingModifierTargetControl = new WeltaRiaEditor.RuleBuilder.UI.TargetActionConditionRuleControls.TargetControls.PricingModifierTargetControl();
            this.oBOMTargetControl = new WeltaRiaEditor.RuleBuilder.UI.TargetActionConditionRuleControls.TargetControls.BOMTargetControl();
            this.gbAction = new System.Windows.Forms.GroupBox();
            this.oSwitchPriceBookControl = new WeltaRiaEditor.RuleBuilder.UI.TargetActionConditionRuleControls.ActionControls.SwitchPriceBookControl();
            this.oSwitchDrawingParametricControl = new WeltaRiaEditor.RuleBuilder.UI.TargetActionConditionRuleControls.ActionControls.SwitchDrawingParametricControl();
            this.oTransformActionControl = new WeltaRiaEditor.RuleBuilder.UI.TargetActionConditionRuleControls.ActionControls.TransformActionControl();
            this.oShowEnableHideDisableActionControl = new WeltaRiaEditor.RuleBuilder.UI.TargetActionConditionRuleControls.ActionControls.ShowEnableHideDisableActionControl();
            this.oPricingValueActionControl = new WeltaRiaEditor.RuleBuilder.UI.TargetActionConditionRuleControls.ActionControls.PricingValueActionControl();
            this.oBOMValueActionControl = new WeltaRiaEditor.RuleBuilder.UI.TargetActionConditionRuleControls.ActionControls.BOMValueActionControl();
            this.oExcludeIncludeActionControl = new WeltaRiaEditor.RuleBuilder.UI.TargetActionConditionRuleControls.ActionControls.ExcludeIncludeActionControl();
            this.oDrawingParamterTargetControl = new WeltaRiaEditor.RuleBuilder.UI.TargetActionConditionRuleControls.TargetControls.DrawingParameterTargetControl();
            this.oDrawingParameterValueActionControl = new WeltaRiaEditor.RuleBuilder.UI.TargetActionConditionRuleControls.ActionControls.DrawingParameterValueActionControl();
            this.gbCondition = new System.Windows.Forms.GroupBox();
            this.oStandardConditionControl = new WeltaRiaEditor.RuleBuilder.UI.TargetActionConditionRuleControls.ConditionControls.StandardConditionControl();
            this.gbTarget.SuspendLayout();
            this.gbAction.SuspendLayout();
            this.gbCondition.SuspendLayout();
            this.SuspendLayout();
            // 
            // gbTarget
            // 
            this.gbTarget.AutoSize = true;
            this.gbTarget.Controls.Add(this.oGrilleTargetControl);
            this.gbTarget.Controls.Add(this.oQnATargetControl);
            this.gbTarget.Controls.Add(this.oPricingModifierTargetControl);
            this.gbTarget.Controls.Add(this.oBOMTargetControl);
            this.gbTarget.Controls.Add(this.oDrawingParamterTargetControl);
            this.gbTarget.Dock = System.Windows.Forms.DockStyle.Top;
            this.gbTarget.Location = new System.Drawing.Point(0, 0);
            this.gbTarget.Name = "gbTarget";
            this.gbTarget.Size = new System.Drawing.Size(632, 125);
            this.gbTarget.TabIndex = 0;
            this.gbTarget.TabStop = false;
            this.gbTarget.Text = "Target";
            // 
            // oGrilleTargetControl
            // 
            this.oGrilleTargetControl.AutoSize = true;
            this.oGrilleTargetControl.Dock = System.Windows.Forms.DockStyle.Top;
            this.oGrilleTargetControl.Location = new System.Drawing.Point(3, 100);
            this.oGrilleTargetControl.Name = "oGrilleTargetControl";
            this.oGrilleTargetControl.Size = new System.Drawing.Size(626, 22);
            this.oGrilleTargetControl.TabIndex = 2;
            this.oGrilleTargetControl.Visible = false;
            // 
            // oQnATargetControl
            // 
            this.oQnATargetControl.AutoSize = true;
            this.oQnATargetControl.Dock = System.Windows.Forms.DockStyle.Top;
            this.oQnATargetControl.Location = new System.Drawing.Point(3, 37);
            this.oQnATargetControl.Name = "oQnATargetControl";
            this.oQnATargetControl.SelectedAnswer = ((System.Collections.Generic.KeyValuePair<string,string>)(resources.GetObject("oQnATargetControl.SelectedAnswer")));
            this.oQnATargetControl.SelectedQuestion = ((System.Collections.Generic.KeyValuePair<string,string>)(resources.GetObject("oQnATargetControl.SelectedQuestion")));
            this.oQnATargetControl.SelectedQuestionGroup = ((System.Collections.Generic.KeyValuePair<string,string>)(resources.GetObject("oQnATargetControl.SelectedQuestionGroup")));
            this.oQnATargetControl.AutoRefreshAvailableQuestionGroups = false;
            this.oQnATargetControl.AutoRefreshAvailableQuestions = false;
            this.oQnATargetControl.AutoRefreshAvailableAnswers = false;
            this.oQnATargetControl.Size = new System.Drawing.Size(626, 63);
            this.oQnATargetControl.TabIndex = 1;
            this.oQnATargetControl.Visible = false;
            this.oQnATargetControl.SelectedQuestionChanged += new System.EventHandler(this.oQnATargetControl_SelectedQuestionChanged);
            this.oQnATargetControl.SelectedAnswerChanged += new System.EventHandler(this.oQnATargetControl_SelectedAnswerChanged);
            this.oQnATargetControl.SelectedQuestionGroupChanged += new System.EventHandler(this.oQnATargetControl_SelectedQuestionGroupChanged);
            // 
            // oPricingModifierTargetControl
            // 
            this.oPricingModifierTargetControl.AutoSize = true;
            this.oPricingModifierTargetControl.Dock = System.Windows.Forms.DockStyle.Top;
            this.oPricingModifierTargetControl.Location = new System.Drawing.Point(3, 16);
            this.oPricingModifierTargetControl.Name = "oPricingModifierTargetControl";
            this.oPricingModifierTargetControl.Size = new System.Drawing.Size(626, 21);
            this.oPricingModifierTargetControl.TabIndex = 0;
            this.oPricingModifierTargetControl.Visible = false;
            // 
            // oBOMTargetControl
            // 
            this.oBOMTargetControl.AutoSize = true;
            this.oBOMTargetControl.Dock = System.Windows.Forms.DockStyle.Top;
            this.oBOMTargetControl.Location = new System.Drawing.Point(3, 16);
            this.oBOMTargetControl.Name = "oBOMTargetControl";
            this.oBOMTargetControl.Size = new System.Drawing.Size(626, 0);
            this.oBOMTargetControl.TabIndex = 0;
            this.oBOMTargetControl.Visible = false;
            // 
            // oDrawingParamterTargetControl
            // 
            this.oDrawingParamterTargetControl.AutoSize = true;
            this.oDrawingParamterTargetControl.Dock = System.Windows.Forms.DockStyle.Top;
            this.oDrawingParamterTargetControl.Location = new System.Drawing.Point(3, 16);
            this.oDrawingParamterTargetControl.Name = "oDrawingParamterTargetControl";
            this.oDrawingParamterTargetControl.Size = new System.Drawing.Size(626, 0);
            this.oDrawingParamterTargetControl.TabIndex = 0;
            this.oDrawingParamterTargetControl.Visible = false;
            this.oDrawingParamterTargetControl.SelectedDrawingParameterChanged += new System.EventHandler(this.oDrawingParamterTargetControl_SelectedDrawingParameterChanged);
            // 
            // gbAction
            // 
            this.gbAction.AutoSize = true;
            this.gbAction.Controls.Add(this.oSwitchPriceBookControl);
            this.gbAction.Controls.Add(this.oSwitchDrawingParametricControl);
            this.gbAction.Controls.Add(this.oTransformActionControl);
            this.gbAction.Controls.Add(this.oShowEnableHideDisableActionControl);
            this.gbAction.Controls.Add(this.oPricingValueActionControl);
            this.gbAction.Controls.Add(this.oBOMValueActionControl);
            this.gbAction.Controls.Add(this.oExcludeIncludeActionControl);
            this.gbAction.Controls.Add(this.oDrawingParameterValueActionControl);
            this.gbAction.Dock = System.Windows.Forms.DockStyle.Top;
            this.gbAction.Location = new System.Drawing.Point(0, 125);
            this.gbAction.Name = "gbAction";
            this.gbAction.Size = new System.Drawing.Size(632, 473);
            this.gbAction.TabIndex = 1;
            this.gbAction.TabStop = false;
            this.gbAction.Text = "Action";
            // 
            // oSwitchDrawingParametricControl
            // 
            this.oSwitchDrawingParametricControl.AutoSize = true;
            this.oSwitchDrawingParametricControl.Dock = System.Windows.Forms.DockStyle.Top;
            this.oSwitchDrawingParametricControl.Location = new System.Drawing.Point(3, 449);
            this.oSwitchDrawingParametricControl.Name = "oSwitchDrawingParametricControl";
            this.oSwitchDrawingParametricControl.Size = new System.Drawing.Size(626, 21);
            this.oSwitchDrawingParametricControl.TabIndex = 5;
            this.oSwitchDrawingParametricControl.Visible = false;
            // 
            // oSwitchPriceBookControl
            // 
            this.oSwitchPriceBookControl.AutoSize = true;
            this.oSwitchPriceBookControl.Dock = System.Windows.Forms.DockStyle.Top;
            this.oSwitchPriceBookControl.Location = new System.Drawing.Point(3, 449);
            this.oSwitchPriceBookControl.Name = "oSwitchPriceBookControl";
            this.oSwitchPriceBookControl.Size = new System.Drawing.Size(626, 21);
            this.oSwitchPriceBookControl.TabIndex = 5;
            this.oSwitchPriceBookControl.Visible = false;
            // 
            // oTransformActionControl
            // 
            this.oTransformActionControl.AutoSize = true;
            this.oTransformActionControl.Dock = System.Windows.Forms.DockStyle.Top;
            this.oTransformActionControl.Location = new System.Drawing.Point(3, 429);
            this.oTransformActionControl.Name = "oTransformActionControl";
            this.oTransformActionControl.Size = new System.Drawing.Size(626, 20);
            this.oTransformActionControl.TabIndex = 4;
            this.oTransformActionControl.Visible = false;
            // 
            // oShowEnableHideDisableActionControl
            // 
            this.oShowEnableHideDisableActionControl.AutoSize = true;
            this.oShowEnableHideDisableActionControl.Dock = System.Windows.Forms.DockStyle.Top;
            this.oShowEnableHideDisableActionControl.Location = new System.Drawing.Point(3, 409);
            this.oShowEnableHideDisableActionControl.Name = "oShowEnableHideDisableActionControl";
            this.oShowEnableHideDisableActionControl.Size = new System.Drawing.Size(626, 20);
            this.oShowEnableHideDisableActionControl.TabIndex = 3;
            this.oShowEnableHideDisableActionControl.Visible = false;
            this.oShowEnableHideDisableActionControl.FilterTypeChanged += new System.EventHandler(this.oShowEnableHideDisableActionControl_FilterTypeChanged);
            // 
            // oPricingValueActionControl
            // 
            this.oPricingValueActionControl.Dock = System.Windows.Forms.DockStyle.Top;
            this.oPricingValueActionControl.Location = new System.Drawing.Point(3, 239);
            this.oPricingValueActionControl.Name = "oPricingValueActionControl";
            this.oPricingValueActionControl.Size = new System.Drawing.Size(626, 180);
            this.oPricingValueActionControl.TabIndex = 2;
            this.oPricingValueActionControl.Visible = false;
            // 
            // oBOMValueActionControl
            // 
            this.oBOMValueActionControl.Dock = System.Windows.Forms.DockStyle.Top;
            this.oBOMValueActionControl.Location = new System.Drawing.Point(3, 49);
            this.oBOMValueActionControl.Name = "oBOMValueActionControl";
            this.oBOMValueActionControl.Size = new System.Drawing.Size(626, 190);
            this.oBOMValueActionControl.TabIndex = 1;
            this.oBOMValueActionControl.Visible = false;
            this.oBOMValueActionControl.AddEditTableLookupClicked += new System.EventHandler(this.oBOMValueActionControl_AddEditTableLookupClicked);
            // 
            // oExcludeIncludeActionControl
            // 
            this.oExcludeIncludeActionControl.AutoSize = true;
            this.oExcludeIncludeActionControl.Dock = System.Windows.Forms.DockStyle.Top;
            this.oExcludeIncludeActionControl.Location = new System.Drawing.Point(3, 16);
            this.oExcludeIncludeActionControl.Name = "oExcludeIncludeActionControl";
            this.oExcludeIncludeActionControl.Size = new System.Drawing.Size(626, 33);
            this.oExcludeIncludeActionControl.TabIndex = 0;
            this.oExcludeIncludeActionControl.Visible = false;
            // 
            // oDrawingParameterValueActionControl
            // 
            this.oDrawingParameterValueActionControl.Dock = System.Windows.Forms.DockStyle.Top;
            this.oDrawingParameterValueActionControl.Location = new System.Drawing.Point(3, 16);
            this.oDrawingParameterValueActionControl.Name = "oDrawingParameterValueActionControl";
            this.oDrawingParameterValueActionControl.Size = new System.Drawing.Size(626, 80);
            this.oDrawingParameterValueActionControl.TabIndex = 0;
            this.oDrawingParameterValueActionControl.Visible = false;
            // 
            // gbCondition
            // 
            this.gbCondition.AutoSize = true;
            this.gbCondition.Controls.Add(this.oStandardConditionControl);
            this.gbCondition.Dock = System.Windows.Forms.DockStyle.Fill;
            this.gbCondition.Location = new System.Drawing.Point(0, 598);
            this.gbCondition.Name = "gbCondition";
            this.gbCondition.Size = new System.Drawing.Size(632, 520);
            this.gbCondition.TabIndex = 2;
            this.gbCondition.TabStop = false;
            this.gbCondition.Text = "Condition";
            // 
            // oStandardConditionControl
            // 
            this.oStandardConditionControl.CustomFunctionType = WeltaRiaEditor.PKScriptGenerator.CustomFunctionTypes.NotSet;
            this.oStandardConditionControl.Dock = System.Windows.Forms.DockStyle.Fill;
            this.oStandardConditionControl.Location = new System.Drawing.Point(3, 16);
            this.oStandardConditionControl.Name = "oStandardConditionControl";
            this.oStandardConditionControl.Size = new System.Drawing.Size(626, 501);
            this.oStandardConditionControl.SourceRule = null;
            this.oStandardConditionControl.TabIndex = 0;
            this.oStandardConditionControl.Visible = false;
            // 
            // TargetActionConditionRuleDetailsControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.Controls.Add(this.gbCondition);
            this.Controls.Add(this.gbAction);
            this.Controls.Add(this.gbTarget);
            this.Name = "TargetActionConditionRuleDetailsControl";
            this.Size = new System.Drawing.Size(632, 1118);
            this.gbTarget.ResumeLayout(false);
            this.gbTarget.PerformLayout();
            this.gbAction.ResumeLayout(false);
            this.gbAction.PerformLayout();
            this.gbCondition.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.GroupBox gbTarget;
        private System.Windows.Forms.GroupBox gbAction;
        private System.Windows.Forms.GroupBox gbCondition;
        private WeltaRiaEditor.RuleBuilder.UI.TargetActionConditionRuleControls.ActionControls.ExcludeIncludeActionControl oExcludeIncludeActionControl;
        private WeltaRiaEditor.RuleBuilder.UI.TargetActionConditionRuleControls.ActionControls.BOMValueActionControl oBOMValueActionControl;
        private WeltaRiaEditor.RuleBuilder.UI.TargetActionConditionRuleControls.ConditionControls.StandardConditionControl oStandardConditionControl;
        private WeltaRiaEditor.RuleBuilder.UI.TargetActionConditionRuleControls.TargetControls.BOMTargetControl oBOMTargetControl;
        private WeltaRiaEditor.RuleBuilder.UI.TargetActionConditionRuleControls.TargetControls.PricingModifierTargetControl oPricingModifierTargetControl;
        private WeltaRiaEditor.RuleBuilder.UI.TargetActionConditionRuleControls.ActionControls.PricingValueActionControl oPricingValueActionControl;
        private WeltaRiaEditor.RuleBuilder.UI.TargetActionConditionRuleControls.ActionControls.ShowEnableHideDisableActionControl oShowEnableHideDisableActionControl;
        private WeltaRiaEditor.RuleBuilder.UI.TargetActionConditionRuleControls.TargetControls.QnATargetControl oQnATargetControl;
        private WeltaRiaEditor.RuleBuilder.UI.TargetActionConditionRuleControls.ActionControls.TransformActionControl oTransformActionControl;
        private WeltaRiaEditor.RuleBuilder.UI.TargetActionConditionRuleControls.TargetControls.GrilleTargetControl oGrilleTargetControl;
        private WeltaRiaEditor.RuleBuilder.UI.TargetActionConditionRuleControls.ActionControls.SwitchPriceBookControl oSwitchPriceBookControl;
        private WeltaRiaEditor.RuleBuilder.UI.TargetActionConditionRuleControls.ActionControls.SwitchDrawingParametricControl oSwitchDrawingParametricControl;
        private WeltaRiaEditor.RuleBuilder.UI.TargetActionConditionRuleControls.TargetControls.DrawingParameterTargetControl oDrawingParamterTargetControl;
        private WeltaRiaEditor.RuleBuilder.UI.TargetActionConditionRuleControls.ActionControls.DrawingParameterValueActionControl oDrawingParameterValueActionControl;
    }
}
