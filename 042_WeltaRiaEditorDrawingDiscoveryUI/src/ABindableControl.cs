using System.ComponentModel;
using System.Windows.Forms;

namespace WeltaRiaEditor.DrawingDiscovery.UI
{
    /// <summary>
    /// A control bound to one object, its DataContext; a derived control shows it when OnDataContextChanged is called.
    /// </summary>
    public class ABindableControl<T> : UserControl where T : class
    {
        private T m_oDataContext;

        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public T DataContext
        {
            get { return m_oDataContext; }
            set
            {
                if (!ReferenceEquals(m_oDataContext, value))
                {
                    m_oDataContext = value;
                    OnDataContextChanged();
                }
            }
        }

        protected virtual void OnDataContextChanged()
        {
        }
    }
}
