/*
 * Shows one drawing parametric: its name, its illustration and the rules that set its parameter
 * values. The constructor picks one of two rule editors: the designer's RuleListingControl, or a
 * UCPPRuleView hosted in an ElementHost. A null oParameterRules is what marks the hosted view for
 * later code. Setting DataContext rebinds the name and image, passes the parametric's ID to
 * whichever editor is present, then calls RefreshParameterRules.
 */
using System.Collections.Generic;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing;
using System.Windows.Forms;
using WeltaRiaEditor.RuleBuilder.UI;
using WeltaRiaEditor.PKScriptGenerator;

namespace WeltaRiaEditor.DrawingDiscovery.UI
{
    public partial class DrawingParametricControl : GC_DrawingParametricControl
    {
        /// <summary>
        /// Starts true to match the DefaultValue on ShowParametricName.
        /// </summary>
        private bool bShowParametricName = true;

        public DrawingParametricControl()
        {

            InitializeComponent();

            // When this flag is set, the designer's rule list is removed and disposed and a hosted
            // view takes its place. oParameterRules stays null from here on, and
            // OnDataContextChanged and RefreshParameterRules test that null to tell the two
            // layouts apart.
            if (PKRuleViewUtility.LoadZALDETIARuleView)
            {
                System.Windows.Forms.Integration.ElementHost oRulesElementHost = new System.Windows.Forms.Integration.ElementHost();
                this.splitContainer1.Panel2.Controls.Remove(this.oParameterRules);
                this.oParameterRules.Dispose();
                this.oParameterRules = null;

                UCPPRuleView oRuleView = new UCPPRuleView(ZALDETIARuleViewTypes.DrawingParametrics, TemplatesLogicCore.CoreSettings.CurrentSystemSettings.ParadigmPlusConnectionString);
                oRulesElementHost.Dock = DockStyle.Fill;
                oRulesElementHost.Location = new System.Drawing.Point(0, 13);
                // OnDataContextChanged searches Panel2 for this name, so the two strings must stay
                // equal.
                oRulesElementHost.Name = "rlvParameterRules";
                oRulesElementHost.Size = new System.Drawing.Size(859, 426);
                oRulesElementHost.TabIndex = 0;
                oRulesElementHost.Child = oRuleView;

                this.splitContainer1.Panel2.Controls.Add(oRulesElementHost);
                // Docking is laid out from the back of the z-order, so moving the host to the
                // front makes it dock after label1 and fill the space below that label.
                oRulesElementHost.BringToFront();

            }
            else
            {
                // Offers the parameter value rule type in the designer's rule list; the hosted
                // view gets its type from its constructor argument instead.
                this.oParameterRules.AvailableRuleTypes.Add(new KeyValuePair<string, SimpleRuleTypes>("Parameter Value Rules", SimpleRuleTypes.SetDrawingParameterValue));
            }
        }

        protected override void OnDataContextChanged()
        {
            // A null DataContext changes nothing here, so the name, image and rules of the last
            // parametric stay on screen.
            if (this.DataContext != null)
            {
                // Clearing first matters because WinForms rejects a second binding on the same
                // property, and each new parametric would otherwise add one.
                this.lblParametricName.DataBindings.Clear();
                this.lblParametricName.DataBindings.Add(new Binding("Text", this.DataContext, "Name"));

                if (this.oParameterRules != null)
                {
                    // The list is reset to a single entry, the current parametric's name and ID.
                    this.oParameterRules.AvailableParametricIDs.Clear();
                    this.oParameterRules.AvailableParametricIDs.Add(new KeyValuePair<string, int>(this.DataContext.Name, this.DataContext.ID));
                }
                else
                {
                    // Looks up the host by the name set in the constructor; if it is not found,
                    // the view keeps its previous ID.
                    Control[] oRulesCtrls = this.splitContainer1.Panel2.Controls.Find("rlvParameterRules", false);
                    if (oRulesCtrls.Length > 0)
                    {
                        System.Windows.Forms.Integration.ElementHost oRulesElementHost = oRulesCtrls[0] as System.Windows.Forms.Integration.ElementHost;
                        UCPPRuleView oRuleView = oRulesElementHost.Child as UCPPRuleView;

                        oRuleView.CurrentParametricID = this.DataContext.ID;
                    }
                }


                // A parametric with no illustration shows the PictureBox's ErrorImage instead of a
                // bound image.
                if (this.DataContext.Illustration != null)
                {
                    this.pbImage.DataBindings.Clear();
                    this.pbImage.DataBindings.Add(new Binding("Image", this.DataContext, "Illustration"));
                }
                else
                {
                    this.pbImage.Image = this.pbImage.ErrorImage;
                }
                this.RefreshParameterRules();
            }

            base.OnDataContextChanged();
        }

        [DefaultValue(true)]
        public bool ShowParametricName
        {
            get
            {
                return this.bShowParametricName;
            }
            set
            {
                // Only a real change raises OnShowParametricNameStateChanged, so assigning the
                // same value twice does no work.
                if (this.bShowParametricName != value)
                {
                    this.bShowParametricName = value;
                    this.OnShowParametricNameStateChanged();
                }
            }
        }

        /// <summary>
        /// Reloads the designer's rule list for the current parametric and does nothing when the
        /// hosted view is in use. DataContext must be set first, since its Parameters are read. New
        /// rules are allowed only when the parametric has at least one parameter: 0 parameters sets
        /// AllowNew to false, 2 sets it to true.
        /// </summary>
        public void RefreshParameterRules()
        {
            if (this.oParameterRules != null)
            {
                if (this.DataContext.Parameters.Count > 0)
                {
                    this.oParameterRules.AllowNew = true;
                }
                else
                {
                    this.oParameterRules.AllowNew = false;
                }

                this.oParameterRules.ReloadCurrentRulesFromCurrentType();
            }
            
        }

        /// <summary>
        /// Virtual so a derived control can react to the change in its own way.
        /// </summary>
        protected virtual void OnShowParametricNameStateChanged()
        {
            this.lblParametricName.Visible = this.ShowParametricName;
        }

    }
}
