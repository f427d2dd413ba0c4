/*
 * Loads a quote-header test control at run time from the assembly and class named in the
 * application configuration, and hosts it in a panel. Setting AppObject does the load; later Quote
 * and UpdateQuoteHeader calls are passed to the loaded control through its interface, and do
 * nothing while no control exists. Set AppObject before Quote: a quote set earlier is kept but
 * never handed to the control.
 */
using System;
using System.Reflection;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.BaseQuoteHeaderCustomControl;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia
{
    public class baseTestControl : UserControl
    {
        private clsQuotation m_oQuote;

        #region CustomHeader

        private IBaseQuoteHeaderCustomTestControl quoteHeaderCustomTestInterface;
        private UserControl quoteHeaderCustomControl1;

        #endregion

        private clsApplicationObject m_oAppObject;

        /// <summary>
        /// required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        private Panel panelCustomContainer;

        public baseTestControl()
        {
            InitializeComponent();
        }

        public void UpdateQuoteHeader()
        {
            if (quoteHeaderCustomTestInterface != null)
                quoteHeaderCustomTestInterface.UpdateQuoteHeader();
        }

        public clsApplicationObject AppObject
        {
            set
            {
                m_oAppObject = value;
                InitQuoteHeaderTestControl();
            }
        }

        public clsQuotation Quote
        {
            set
            {
                m_oQuote = value;
                if (quoteHeaderCustomTestInterface != null)
                    quoteHeaderCustomTestInterface.Quote = value;
            }
        }

        public void QuoteClosed()
        {
        }

        private void InitQuoteHeaderTestControl()
        {
            // The null check makes the load happen only once; setting AppObject again just
            // replaces m_oAppObject, and the control keeps the object it was given first.
            if (quoteHeaderCustomControl1 == null)
            {
                // Both the assembly and the class name must be configured, or nothing is loaded.
                if (m_oAppObject.AppConfig.BaseQuoteHeaderCustomTestAssembly != null && m_oAppObject.AppConfig.BaseQuoteHeaderCustomTestClass.Length > 0)
                {
                    quoteHeaderCustomControl1 = CreateQuoteHeaderCustomControl();
                    // The cast throws if the created control does not implement
                    // IBaseQuoteHeaderCustomTestControl.
                    quoteHeaderCustomTestInterface = (IBaseQuoteHeaderCustomTestControl)quoteHeaderCustomControl1;
                    quoteHeaderCustomTestInterface.AppObject = m_oAppObject;

                    this.SuspendLayout();
                    quoteHeaderCustomControl1.Dock = DockStyle.Fill;
                    quoteHeaderCustomControl1.Location = panelCustomContainer.Location;
                    quoteHeaderCustomControl1.Name = "quoterHeaderTestControl1";
                    // The panel takes the created control's own size, so assigning it back to the
                    // control leaves that size unchanged before the fill docking applies.
                    panelCustomContainer.Size = quoteHeaderCustomControl1.Size;
                    quoteHeaderCustomControl1.Size = panelCustomContainer.Size;
                    quoteHeaderCustomControl1.TabIndex = 2;
                    this.ResumeLayout(true);

                    panelCustomContainer.Controls.AddRange(new System.Windows.Forms.Control[] {quoteHeaderCustomControl1});
                }
            }
        }

        private UserControl CreateQuoteHeaderCustomControl()
        {
            UserControl quoteHeaderCustomControl = null;
            // Assembly.Load throws when the assembly cannot be found rather than returning null.
            Assembly customAssembly = Assembly.Load(m_oAppObject.AppConfig.BaseQuoteHeaderCustomTestAssembly);
            if (customAssembly != null)
            {
                // The class name is matched ignoring case; CreateInstance returns null when no
                // such type exists, which becomes the ApplicationException below. A type that is
                // not a UserControl makes the cast throw instead.
                quoteHeaderCustomControl = (UserControl)customAssembly.CreateInstance(m_oAppObject.AppConfig.BaseQuoteHeaderCustomTestClass, true);
                if (quoteHeaderCustomControl == null)
                {
                    throw (new ApplicationException("Could not create Quote Header object " + m_oAppObject.AppConfig.BaseQuoteHeaderCustomTestAssembly + "." + m_oAppObject.AppConfig.BaseQuoteHeaderCustomTestClass));
                }
            }
            return quoteHeaderCustomControl;
        }

        /// <summary>
        /// clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(baseTestControl));
            this.panelCustomContainer = new System.Windows.Forms.Panel();
            this.SuspendLayout();
            // 
            // panelCustomContainer
            // 
            resources.ApplyResources(this.panelCustomContainer, "panelCustomContainer");
            this.panelCustomContainer.Name = "panelCustomContainer";
            // 
            // baseTestControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.panelCustomContainer);
            this.Name = "baseTestControl";
            this.ResumeLayout(false);
        }
    }
}
