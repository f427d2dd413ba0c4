namespace DorroTo.GroupGrid {
    using TenTec.Windows.iGridLib;
    
    public partial class GroupGridControl {
        private void InitializeComponent() {
            ((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
            this.SuspendLayout();
            // 
            // GroupGridControl
            // 
            ((System.ComponentModel.ISupportInitialize)(this)).EndInit();
            this.ResumeLayout(false);
        }
    }
}
