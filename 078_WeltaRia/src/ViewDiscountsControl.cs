#region using
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.ProgrammingPoints;
#endregion
namespace WeltaRia {
    /// <summary>
    /// A User control that has a tab control with Discounts pages.
    /// Use this control to display Discounts
    /// </summary>
    public class ViewDiscountsControl : UserControl {

        #region Designer Variables
        private ClientDiscountsControl clientDiscountsControl1;
        private System.Windows.Forms.TabControl tcDiscounts;
        private System.Windows.Forms.TabPage tpDiscounts;
        /// <summary>
        /// <see cref="Container"/> that contains the <see cref="Component"/>s used by this class
        /// </summary>
        private System.ComponentModel.Container components = null;
        #endregion

        #region Public Methods

        /// <summary>
        /// Display the discounts information for a quote
        /// </summary>
        /// <param name="Quote">Quote</param>
        public void DisplayQuote(clsQuotation Quote) {
            // The quote is passed to the inner control only; this control keeps no reference to
            // it.
            clientDiscountsControl1.DisplayQuote(Quote);
        }

        #endregion
        /// <summary>
        /// Constructor
        /// </summary>
        public ViewDiscountsControl() {
            // This call is required by the Windows.Forms Designer.
            InitializeComponent();
        }
        #region Dispose
        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing) {
            // Components are released only on an explicit Dispose, not from the finalizer.
            if (disposing) {
                if (components != null) {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }
        #endregion

        #region Public Properties

        /// <summary>
        /// Sets the AppObject
        /// </summary>
        public clsApplicationObject AppObject {
            // This property is set-only and forwarded to the inner discounts control; nothing is
            // stored on this control.
            set {
                clientDiscountsControl1.AppObject = value;
            }
        }

        /// <summary>
        /// Sets the Programming Points object
        /// </summary>
        public AProgrammingPoints ProgrammingPoints {
            // This property is forwarded like AppObject, with no copy kept here.
            set {
                clientDiscountsControl1.ProgrammingPoints = value;
            }
        }
        #endregion
        #region Windows Form Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent() {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ViewDiscountsControl));
            this.clientDiscountsControl1 = new ClientDiscountsControl();
            this.tcDiscounts = new System.Windows.Forms.TabControl();
            this.tpDiscounts = new System.Windows.Forms.TabPage();
            this.tcDiscounts.SuspendLayout();
            this.tpDiscounts.SuspendLayout();
            this.SuspendLayout();
            // 
            // clientDiscountsControl1
            // 
            resources.ApplyResources(this.clientDiscountsControl1, "clientDiscountsControl1");
            this.clientDiscountsControl1.Name = "clientDiscountsControl1";
            // 
            // tcDiscounts
            // 
            this.tcDiscounts.Controls.Add(this.tpDiscounts);
            resources.ApplyResources(this.tcDiscounts, "tcDiscounts");
            this.tcDiscounts.Name = "tcDiscounts";
            this.tcDiscounts.SelectedIndex = 0;
            // 
            // tpDiscounts
            // 
            this.tpDiscounts.Controls.Add(this.clientDiscountsControl1);
            resources.ApplyResources(this.tpDiscounts, "tpDiscounts");
            this.tpDiscounts.Name = "tpDiscounts";
            this.tpDiscounts.UseVisualStyleBackColor = true;
            // 
            // ViewDiscountsControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.tcDiscounts);
            this.Name = "ViewDiscountsControl";
            this.tcDiscounts.ResumeLayout(false);
            this.tpDiscounts.ResumeLayout(false);
            this.ResumeLayout(false);

        }
        #endregion
    }
}
