/*
 * Abstract contract for a post-processing step that subclasses set up with an icon and window
 * group, then run.
 */
using System.Windows.Forms;
using System.CodeDom;
using System.Drawing;



namespace WeltaRia
{
    public abstract class AConfiguratorPostProcess
    {
		public abstract void Initialize(System.Drawing.Icon icon, AWindowGroup oWG);
      
		public abstract bool HaveDataToProcess { get; }
		
        public abstract bool Run();

        public AConfiguratorPostProcess()
        {
        }
    }

}
