/*
 * Shows one message of the day: its title, with the full title as a tooltip, its date, and a
 * read-only body loaded as plain text or RTF depending on its format. Clicking a link opens it
 * only when it is an absolute http, https or mailto address. Clicking the title, or the body when
 * it has no vertical scrollbar, moves focus to the parent control.
 */
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Windows.Forms;

namespace DorroTo.MessageOfTheDayControl
{
	using ZALDETIA.CommonLibrary;
	using ZALDETIA.CommonLibrary.MessageOfTheDay;

	/// <summary>
	/// Summary description for Message.
	/// </summary>
	internal class Message : System.Windows.Forms.UserControl
	{
		#region Private Members
		private clsMessageOfTheDay m_oMessage;
		#endregion
		private System.Windows.Forms.ToolTip toolTip;
		private System.Windows.Forms.Panel pnlMsgHeader;
		private System.Windows.Forms.Panel pnlMsgContents;
		private System.Windows.Forms.Label lblMsgTitle;
		private System.Windows.Forms.Label lblDatePosted;
		private System.Windows.Forms.RichTextBox rtxtMessage;

		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;

		public Message()
		{
			// This call is required by the Windows.Forms Designer.
			InitializeComponent();
		}

		/// <summary>
		/// A null message leaves the designer defaults untouched; a format other than Text or
		/// RichText leaves the body empty.
		/// </summary>
		public void Initialize(clsMessageOfTheDay message)
		{
			this.m_oMessage = message;

			if(this.m_oMessage != null)
			{
				this.toolTip = new ToolTip();
				this.toolTip.SetToolTip(this.lblMsgTitle, this.m_oMessage.Title);
				
				this.lblMsgTitle.Text = this.m_oMessage.Title;
				this.lblDatePosted.Text = this.m_oMessage.LastUpdated.ToString();
				if(this.m_oMessage.Format == MessageFormat.Text)
				{
					this.rtxtMessage.Text = this.m_oMessage.Contents;
				}
				else if(this.m_oMessage.Format == MessageFormat.RichText)
				{
					this.rtxtMessage.Rtf = this.m_oMessage.Contents;
				}

				// Set after the contents are loaded, so users cannot edit the shown message.
				this.rtxtMessage.ReadOnly = true;
			}		
		}

		private void rtxtMessage_LinkClicked(object sender, System.Windows.Forms.LinkClickedEventArgs e)
		{
			// Empty link text and links failing the scheme check are ignored, so nothing is
			// launched for them.
			if(string.IsNullOrEmpty(e.LinkText) == false && isWebLink(e.LinkText))
			{
				Process.Start(e.LinkText);
			}
		}

		/// <summary>
		/// Relative or malformed text fails TryCreate and returns false; the scheme must then be
		/// http, https or mailto, so a file scheme link is rejected.
		/// </summary>
		private static bool isWebLink(string linkText)
		{
			Uri uri;
			if(!Uri.TryCreate(linkText, UriKind.Absolute, out uri))
			{
				return false;
			}
			return uri.Scheme == Uri.UriSchemeHttp
				|| uri.Scheme == Uri.UriSchemeHttps
				|| uri.Scheme == Uri.UriSchemeMailto;
		}

		private void lblMsgTitle_Click(object sender, System.EventArgs e)
		{
			// Assumes the control is hosted in a parent; a null Parent would throw here.
			this.Parent.Focus();
		}

		private void rtxtMessage_Click(object sender, System.EventArgs e)
		{
			// Focus leaves the body only when it has no vertical scrollbar.
			if(this.checkRichTextBoxVScrollVisible() != true)
			{
				this.Parent.Focus();
			}
		}

		/// <summary> 
		/// Determines if there is a scrollbar and it is visible
		/// </summary>
		/// <returns>True if it is visible</returns>
		private bool checkRichTextBoxVScrollVisible()
		{
			const int GWL_STYLE = -16;
			const long WS_VSCROLL = 0x200000;

			// Reading Handle creates the window if it does not exist yet; the style word is read
			// with the GWL_STYLE index and the WS_VSCROLL bit is tested.
			long nStyle = UIHelper.GetWindowLong(this.rtxtMessage.Handle, GWL_STYLE);

			// Logical AND the WS_VSCROLL value with the current style
			return (nStyle & WS_VSCROLL) != 0;
		}
		
		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				if (components != null)
				{
					components.Dispose();
				}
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
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(Message));
			this.pnlMsgHeader = new System.Windows.Forms.Panel();
			this.lblDatePosted = new System.Windows.Forms.Label();
			this.lblMsgTitle = new System.Windows.Forms.Label();
			this.pnlMsgContents = new System.Windows.Forms.Panel();
			this.rtxtMessage = new System.Windows.Forms.RichTextBox();
			this.pnlMsgHeader.SuspendLayout();
			this.pnlMsgContents.SuspendLayout();
			this.SuspendLayout();
			// 
			// pnlMsgHeader
			// 
			this.pnlMsgHeader.BackColor = System.Drawing.Color.Silver;
			this.pnlMsgHeader.Controls.Add(this.lblDatePosted);
			this.pnlMsgHeader.Controls.Add(this.lblMsgTitle);
			resources.ApplyResources(this.pnlMsgHeader, "pnlMsgHeader");
			this.pnlMsgHeader.Name = "pnlMsgHeader";
			// 
			// lblDatePosted
			// 
			resources.ApplyResources(this.lblDatePosted, "lblDatePosted");
			this.lblDatePosted.ForeColor = System.Drawing.Color.Red;
			this.lblDatePosted.Name = "lblDatePosted";
			// 
			// lblMsgTitle
			// 
			this.lblMsgTitle.AutoEllipsis = true;
			resources.ApplyResources(this.lblMsgTitle, "lblMsgTitle");
			this.lblMsgTitle.Name = "lblMsgTitle";
			this.lblMsgTitle.Click += new System.EventHandler(this.lblMsgTitle_Click);
			// 
			// pnlMsgContents
			// 
			this.pnlMsgContents.BackColor = System.Drawing.Color.White;
			this.pnlMsgContents.Controls.Add(this.rtxtMessage);
			resources.ApplyResources(this.pnlMsgContents, "pnlMsgContents");
			this.pnlMsgContents.Name = "pnlMsgContents";
			// 
			// rtxtMessage
			// 
			resources.ApplyResources(this.rtxtMessage, "rtxtMessage");
			this.rtxtMessage.Name = "rtxtMessage";
			this.rtxtMessage.LinkClicked += new System.Windows.Forms.LinkClickedEventHandler(this.rtxtMessage_LinkClicked);
			this.rtxtMessage.Click += new System.EventHandler(this.rtxtMessage_Click);
			// 
			// Message
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.pnlMsgContents);
			this.Controls.Add(this.pnlMsgHeader);
			this.Name = "Message";
			this.pnlMsgHeader.ResumeLayout(false);
			this.pnlMsgContents.ResumeLayout(false);
			this.ResumeLayout(false);

		}
		#endregion
	}
}
