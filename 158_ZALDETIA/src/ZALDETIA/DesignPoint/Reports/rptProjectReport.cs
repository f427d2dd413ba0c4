/*
 * Renders a project report whose page header shows project, contact and design-pressure settings,
 * and whose detail rows list line items with an optional product picture. InitializeReport loads
 * the layout, binds every control by section and index, and then attaches two handlers.
 * PageHeader_Format reads txtSetDP to choose between the wind-related fields and a manual-DP note.
 * Detail_BeforePrint turns each row's base64 text and type name into a bitmap, or shows a
 * placeholder instead. Both handlers read bound text box values, so they depend on the layout's
 * data fields filling those boxes before the events fire. TransparentImage converts an image into
 * a bitmap whose top-left colour becomes transparent.
 */
using System;
using DataDynamics.ActiveReports;
using DataDynamics.ActiveReports.Document;

namespace ZALDETIA.DesignPoint.Reports
{
	internal class rptProjectReport: DataDynamics.ActiveReports.ActiveReport
	{
		private DataDynamics.ActiveReports.PageHeader PageHeader;
		private DataDynamics.ActiveReports.Label Label11;
		private DataDynamics.ActiveReports.Label lblProjectName;
		private DataDynamics.ActiveReports.TextBox TextBox1;
		private DataDynamics.ActiveReports.Label Label1;
		private DataDynamics.ActiveReports.TextBox txtAddress;
		private DataDynamics.ActiveReports.TextBox TextBox2;
		private DataDynamics.ActiveReports.TextBox TextBox3;
		private DataDynamics.ActiveReports.TextBox TextBox4;
		private DataDynamics.ActiveReports.TextBox TextBox5;
		private DataDynamics.ActiveReports.Label Label12;
		private DataDynamics.ActiveReports.Label Label13;
		private DataDynamics.ActiveReports.TextBox txtComapy;
		private DataDynamics.ActiveReports.TextBox TextBox8;
		private DataDynamics.ActiveReports.TextBox TextBox9;
		private DataDynamics.ActiveReports.TextBox TextBox10;
		private DataDynamics.ActiveReports.TextBox TextBox11;
		private DataDynamics.ActiveReports.TextBox txtFirstName;
		private DataDynamics.ActiveReports.TextBox txtLastName;
		private DataDynamics.ActiveReports.TextBox TextBox12;
		private DataDynamics.ActiveReports.TextBox TextBox13;
		private DataDynamics.ActiveReports.TextBox TextBox14;
		private DataDynamics.ActiveReports.TextBox TextBox15;
		private DataDynamics.ActiveReports.Label Label14;
		private DataDynamics.ActiveReports.Label Label15;
		private DataDynamics.ActiveReports.Label lblWindSpeed;
		private DataDynamics.ActiveReports.Label lblMeanRoof;
		private DataDynamics.ActiveReports.Label lblExposureCate;
		private DataDynamics.ActiveReports.Label lblBuildingCate;
		private DataDynamics.ActiveReports.Label lblRegion;
		private DataDynamics.ActiveReports.Label lblImpact;
		private DataDynamics.ActiveReports.TextBox txtWindSpeed;
		private DataDynamics.ActiveReports.TextBox txtMeanRoof;
		private DataDynamics.ActiveReports.TextBox txtExposureCate;
		private DataDynamics.ActiveReports.TextBox txtBuildingCate;
		private DataDynamics.ActiveReports.TextBox txtRegion;
		private DataDynamics.ActiveReports.TextBox txtImpact;
		private DataDynamics.ActiveReports.TextBox txtSetDP;
		private DataDynamics.ActiveReports.TextBox txtManualSetDP;
		private DataDynamics.ActiveReports.GroupHeader gpLineItemHeader;
		private DataDynamics.ActiveReports.Line Line1;
		private DataDynamics.ActiveReports.Line Line2;
		private DataDynamics.ActiveReports.Label Label7;
		private DataDynamics.ActiveReports.Label Label8;
		private DataDynamics.ActiveReports.Label lblDimension;
		private DataDynamics.ActiveReports.Label lblDP;
		private DataDynamics.ActiveReports.Label lblLineNUmber;
		private DataDynamics.ActiveReports.Label lblZone;
		private DataDynamics.ActiveReports.Label lblTestNumber;
		private DataDynamics.ActiveReports.Detail Detail;
		private DataDynamics.ActiveReports.TextBox LineItemID1;
		private DataDynamics.ActiveReports.TextBox LineItemID2;
		private DataDynamics.ActiveReports.TextBox txtDimension;
		private DataDynamics.ActiveReports.TextBox txtDP;
		private DataDynamics.ActiveReports.Picture imgPicture;
		private DataDynamics.ActiveReports.TextBox txtImgBase64;
		private DataDynamics.ActiveReports.TextBox txtType;
		private DataDynamics.ActiveReports.TextBox txtLineNumber;
		private DataDynamics.ActiveReports.TextBox txtZone;
		private DataDynamics.ActiveReports.TextBox txtTestNumber;
		private DataDynamics.ActiveReports.TextBox txtBlankImgPath;
		private DataDynamics.ActiveReports.TextBox txtBlankProduct;
		private DataDynamics.ActiveReports.GroupFooter gpLineItemFooter;
		private DataDynamics.ActiveReports.Line Line3;
		private DataDynamics.ActiveReports.PageFooter PageFooter;
		private DataDynamics.ActiveReports.Label Ll18Builder;
		private DataDynamics.ActiveReports.TextBox TeB42Builder;
		private DataDynamics.ActiveReports.Label Ll19Builder;
		private DataDynamics.ActiveReports.TextBox TeB43Builder;

		public rptProjectReport()
		{
			InitializeReport();
		}

		/// <summary>
		/// Runs for each detail record just before it prints. It chooses between showing imgPicture
		/// and showing the txtBlankProduct placeholder for that row.
		/// </summary>
		private void Detail_BeforePrint(object sender, System.EventArgs eArgs)
		{
			// This tests for null and empty. An empty string goes to the placeholder branch,
			// since deserializing it as a byte array would yield no usable bitmap.
			if (!String.IsNullOrEmpty(txtImgBase64.Text))
			{
				string strText = txtImgBase64.Text;
				
				// The text is wrapped as an XML document whose root is base64Binary, the element
				// name XmlSerializer uses for a byte[]. For example, text "QUJD" becomes the
				// declaration followed by <base64Binary>QUJD</base64Binary>. The utf-16
				// declaration matches reading from an in-memory string.
				strText = "<?xml version=\"1.0\" encoding = \"utf-16\" ?><base64Binary>" + strText;
				strText += "</base64Binary>";

                // The type comes from the row's txtType text through Type.GetType. That call finds
                // a name without an assembly qualifier only in the calling assembly or mscorlib,
                // so "System.Byte[]" resolves. A name that resolves to null makes the
                // XmlSerializer constructor throw.
                System.Xml.Serialization.XmlSerializer objSerializer = new System.Xml.Serialization.XmlSerializer(Type.GetType(this.txtType.Text));

				System.Xml.XmlTextReader objXmlReader = new System.Xml.XmlTextReader(new System.IO.StringReader(strText));
                
				// The deserialized object must be a byte[], and those bytes must be an image
				// format that Bitmap can read. The MemoryStream is left open, and GDI+ needs it
				// open for as long as the Bitmap lives.
				this.imgPicture.Image = new System.Drawing.Bitmap(new System.IO.MemoryStream((byte[])objSerializer.Deserialize(objXmlReader)));
				// The reader is closed only once the bitmap has been built.
				objXmlReader.Close();
				// Controls keep their Visible state from one record to the next, so each row sets
				// both flags rather than relying on defaults.
				this.txtBlankProduct.Visible = false;
				this.imgPicture.Visible = true;
			}
			else
			{
				// The placeholder appears only for rows that have a line number. A row with
				// neither an image nor a line number leaves both controls as the previous row or
				// the layout left them. The Empty test comes first, but a null value still fails
				// the second test.
				if (this.txtLineNumber.Text!=String.Empty && this.txtLineNumber.Text!=null)
				{
					this.txtBlankProduct.Visible = true;
					this.imgPicture.Visible = false;
				}
			}

		}
		/// <summary>
		/// Saving to BMP and reading it back turns any Image into a Bitmap, which MakeTransparent
		/// requires. The pixel at (0, 0) sets the key colour, and every pixel of that colour
		/// becomes transparent, not only the edges. For example, a product drawn on a white
		/// background loses all its white pixels, inner ones included.
		/// </summary>
		private System.Drawing.Image TransparentImage(System.Drawing.Image objImage)
		{
			System.IO.MemoryStream objMemStream = new System.IO.MemoryStream();
			objImage.Save(objMemStream, System.Drawing.Imaging.ImageFormat.Bmp);

			System.Drawing.Bitmap objBimg = (System.Drawing.Bitmap) System.Drawing.Image.FromStream(objMemStream);
			objBimg.MakeTransparent(objBimg.GetPixel(0, 0));

			return (System.Drawing.Image) objBimg;
		}

		/// <summary>
		/// Runs as each page header is formatted. "1" shows the five wind, roof, exposure, building
		/// and region fields with their labels and hides the manual note. "2" does the reverse and
		/// fills in the note text. Any other value, including empty or " 1" with a space, leaves
		/// visibility as the layout defines it. lblImpact and txtImpact are not touched in either
		/// branch.
		/// </summary>
		private void PageHeader_Format(object sender, System.EventArgs eArgs)
		{
			if(txtSetDP.Text=="1")
			{
				txtManualSetDP.Visible=false;
				txtWindSpeed.Visible=true;
				txtMeanRoof.Visible=true;
				txtExposureCate.Visible=true;
				txtBuildingCate.Visible=true;
				txtRegion.Visible=true;
				lblWindSpeed.Visible=true;
				lblMeanRoof.Visible=true;
				lblExposureCate.Visible=true;
				lblBuildingCate.Visible=true;
				lblRegion.Visible=true;
			}
			else if(txtSetDP.Text=="2")
			{
				// The note's text is set here, so whatever the layout holds for it is replaced
				// only in the manual case.
				txtManualSetDP.Text="Manually Set DP value.";
				txtManualSetDP.Visible=true;
				txtWindSpeed.Visible=false;
				txtMeanRoof.Visible=false;
				txtExposureCate.Visible=false;
				txtBuildingCate.Visible=false;
				txtRegion.Visible=false;
				lblWindSpeed.Visible=false;
				lblMeanRoof.Visible=false;
				lblExposureCate.Visible=false;
				lblBuildingCate.Visible=false;
				lblRegion.Visible=false;
			}
		}

		#region ActiveReports Designer generated code
        public void InitializeReport()
        {
            // The resource name must match the embedded .rpx manifest name exactly.
            this.LoadLayout(this.GetType(), "ZALDETIA.ActiveReports.rptProjectReport.rpx");
            // Section names must match those in the layout; the group header and footer are looked
            // up by their custom names.
            this.PageHeader = ((DataDynamics.ActiveReports.PageHeader)(this.Sections["PageHeader"]));
            this.gpLineItemHeader = ((DataDynamics.ActiveReports.GroupHeader)(this.Sections["gpLineItemHeader"]));
            this.Detail = ((DataDynamics.ActiveReports.Detail)(this.Sections["Detail"]));
            this.gpLineItemFooter = ((DataDynamics.ActiveReports.GroupFooter)(this.Sections["gpLineItemFooter"]));
            this.PageFooter = ((DataDynamics.ActiveReports.PageFooter)(this.Sections["PageFooter"]));
            // Page header controls are bound by position, 38 of them at indices 0 to 37. Adding,
            // removing or reordering a control in the layout shifts every later index, causing
            // cast failures or wrong bindings.
            this.Label11 = ((DataDynamics.ActiveReports.Label)(this.PageHeader.Controls[0]));
            this.lblProjectName = ((DataDynamics.ActiveReports.Label)(this.PageHeader.Controls[1]));
            this.TextBox1 = ((DataDynamics.ActiveReports.TextBox)(this.PageHeader.Controls[2]));
            this.Label1 = ((DataDynamics.ActiveReports.Label)(this.PageHeader.Controls[3]));
            this.txtAddress = ((DataDynamics.ActiveReports.TextBox)(this.PageHeader.Controls[4]));
            this.TextBox2 = ((DataDynamics.ActiveReports.TextBox)(this.PageHeader.Controls[5]));
            this.TextBox3 = ((DataDynamics.ActiveReports.TextBox)(this.PageHeader.Controls[6]));
            this.TextBox4 = ((DataDynamics.ActiveReports.TextBox)(this.PageHeader.Controls[7]));
            this.TextBox5 = ((DataDynamics.ActiveReports.TextBox)(this.PageHeader.Controls[8]));
            this.Label12 = ((DataDynamics.ActiveReports.Label)(this.PageHeader.Controls[9]));
            this.Label13 = ((DataDynamics.ActiveReports.Label)(this.PageHeader.Controls[10]));
            this.txtComapy = ((DataDynamics.ActiveReports.TextBox)(this.PageHeader.Controls[11]));
            this.TextBox8 = ((DataDynamics.ActiveReports.TextBox)(this.PageHeader.Controls[12]));
            this.TextBox9 = ((DataDynamics.ActiveReports.TextBox)(this.PageHeader.Controls[13]));
            this.TextBox10 = ((DataDynamics.ActiveReports.TextBox)(this.PageHeader.Controls[14]));
            this.TextBox11 = ((DataDynamics.ActiveReports.TextBox)(this.PageHeader.Controls[15]));
            this.txtFirstName = ((DataDynamics.ActiveReports.TextBox)(this.PageHeader.Controls[16]));
            this.txtLastName = ((DataDynamics.ActiveReports.TextBox)(this.PageHeader.Controls[17]));
            this.TextBox12 = ((DataDynamics.ActiveReports.TextBox)(this.PageHeader.Controls[18]));
            this.TextBox13 = ((DataDynamics.ActiveReports.TextBox)(this.PageHeader.Controls[19]));
            this.TextBox14 = ((DataDynamics.ActiveReports.TextBox)(this.PageHeader.Controls[20]));
            this.TextBox15 = ((DataDynamics.ActiveReports.TextBox)(this.PageHeader.Controls[21]));
            this.Label14 = ((DataDynamics.ActiveReports.Label)(this.PageHeader.Controls[22]));
            this.Label15 = ((DataDynamics.ActiveReports.Label)(this.PageHeader.Controls[23]));
            this.lblWindSpeed = ((DataDynamics.ActiveReports.Label)(this.PageHeader.Controls[24]));
            this.lblMeanRoof = ((DataDynamics.ActiveReports.Label)(this.PageHeader.Controls[25]));
            this.lblExposureCate = ((DataDynamics.ActiveReports.Label)(this.PageHeader.Controls[26]));
            this.lblBuildingCate = ((DataDynamics.ActiveReports.Label)(this.PageHeader.Controls[27]));
            this.lblRegion = ((DataDynamics.ActiveReports.Label)(this.PageHeader.Controls[28]));
            this.lblImpact = ((DataDynamics.ActiveReports.Label)(this.PageHeader.Controls[29]));
            this.txtWindSpeed = ((DataDynamics.ActiveReports.TextBox)(this.PageHeader.Controls[30]));
            this.txtMeanRoof = ((DataDynamics.ActiveReports.TextBox)(this.PageHeader.Controls[31]));
            this.txtExposureCate = ((DataDynamics.ActiveReports.TextBox)(this.PageHeader.Controls[32]));
            this.txtBuildingCate = ((DataDynamics.ActiveReports.TextBox)(this.PageHeader.Controls[33]));
            this.txtRegion = ((DataDynamics.ActiveReports.TextBox)(this.PageHeader.Controls[34]));
            this.txtImpact = ((DataDynamics.ActiveReports.TextBox)(this.PageHeader.Controls[35]));
            this.txtSetDP = ((DataDynamics.ActiveReports.TextBox)(this.PageHeader.Controls[36]));
            this.txtManualSetDP = ((DataDynamics.ActiveReports.TextBox)(this.PageHeader.Controls[37]));
            // The group header holds two lines and seven labels, at indices 0 to 8.
            this.Line1 = ((DataDynamics.ActiveReports.Line)(this.gpLineItemHeader.Controls[0]));
            this.Line2 = ((DataDynamics.ActiveReports.Line)(this.gpLineItemHeader.Controls[1]));
            this.Label7 = ((DataDynamics.ActiveReports.Label)(this.gpLineItemHeader.Controls[2]));
            this.Label8 = ((DataDynamics.ActiveReports.Label)(this.gpLineItemHeader.Controls[3]));
            this.lblDimension = ((DataDynamics.ActiveReports.Label)(this.gpLineItemHeader.Controls[4]));
            this.lblDP = ((DataDynamics.ActiveReports.Label)(this.gpLineItemHeader.Controls[5]));
            this.lblLineNUmber = ((DataDynamics.ActiveReports.Label)(this.gpLineItemHeader.Controls[6]));
            this.lblZone = ((DataDynamics.ActiveReports.Label)(this.gpLineItemHeader.Controls[7]));
            this.lblTestNumber = ((DataDynamics.ActiveReports.Label)(this.gpLineItemHeader.Controls[8]));
            // The Detail section holds twelve controls at indices 0 to 11. The handler reads
            // txtImgBase64, txtType and txtLineNumber at 5 to 7 and toggles imgPicture and
            // txtBlankProduct at 4 and 11.
            this.LineItemID1 = ((DataDynamics.ActiveReports.TextBox)(this.Detail.Controls[0]));
            this.LineItemID2 = ((DataDynamics.ActiveReports.TextBox)(this.Detail.Controls[1]));
            this.txtDimension = ((DataDynamics.ActiveReports.TextBox)(this.Detail.Controls[2]));
            this.txtDP = ((DataDynamics.ActiveReports.TextBox)(this.Detail.Controls[3]));
            this.imgPicture = ((DataDynamics.ActiveReports.Picture)(this.Detail.Controls[4]));
            this.txtImgBase64 = ((DataDynamics.ActiveReports.TextBox)(this.Detail.Controls[5]));
            this.txtType = ((DataDynamics.ActiveReports.TextBox)(this.Detail.Controls[6]));
            this.txtLineNumber = ((DataDynamics.ActiveReports.TextBox)(this.Detail.Controls[7]));
            this.txtZone = ((DataDynamics.ActiveReports.TextBox)(this.Detail.Controls[8]));
            this.txtTestNumber = ((DataDynamics.ActiveReports.TextBox)(this.Detail.Controls[9]));
            this.txtBlankImgPath = ((DataDynamics.ActiveReports.TextBox)(this.Detail.Controls[10]));
            this.txtBlankProduct = ((DataDynamics.ActiveReports.TextBox)(this.Detail.Controls[11]));
            this.Line3 = ((DataDynamics.ActiveReports.Line)(this.gpLineItemFooter.Controls[0]));
            // Footer controls are bound in layout order, labels alternating with text boxes.
            this.Ll18Builder = ((DataDynamics.ActiveReports.Label)(this.PageFooter.Controls[0]));
            this.TeB42Builder = ((DataDynamics.ActiveReports.TextBox)(this.PageFooter.Controls[1]));
            this.Ll19Builder = ((DataDynamics.ActiveReports.Label)(this.PageFooter.Controls[2]));
            this.TeB43Builder = ((DataDynamics.ActiveReports.TextBox)(this.PageFooter.Controls[3]));
            // The handlers are attached after the fields they read are bound, so every instance
            // built by the constructor gets both.
            this.Detail.BeforePrint += new System.EventHandler(this.Detail_BeforePrint);
            this.PageHeader.Format += new System.EventHandler(this.PageHeader_Format);
        }
		#endregion
	}
}
