namespace WeltaRia.SpecialOrder
{
    partial class FormSpecialOrderReadOnly
    {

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
                    if (drawControl1 != null)
                    {
                        this.drawControl1.Dispose();
                    }
                }
                base.Dispose(disposing);
            }

            #region Windows Form Designer generated code

            /// <summary>
            /// Required method for Designer support - do not modify
            /// the contents of this method with the code editor.
            /// </summary>
            private void InitializeComponent()
            {
                System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormSpecialOrderReadOnly));
                this.drawControl1 = new DorroTo.RenderControl.RenderControl();
                this.textDescription = new System.Windows.Forms.TextBox();
                this.label9 = new System.Windows.Forms.Label();
                this.textDealerPrice = new System.Windows.Forms.TextBox();
                this.label8 = new System.Windows.Forms.Label();
                this.comboStatus = new System.Windows.Forms.ComboBox();
                this.comboBoxCopy = new System.Windows.Forms.ComboBox();
                this.dtExpireDate = new System.Windows.Forms.DateTimePicker();
                this.comboApproval = new System.Windows.Forms.ComboBox();
                this.textPrice = new System.Windows.Forms.TextBox();
                this.lblLineItem = new System.Windows.Forms.Label();
                this.lblQuoteNumber = new System.Windows.Forms.Label();
                this.label7 = new System.Windows.Forms.Label();
                this.checkNeverExpire = new System.Windows.Forms.CheckBox();
                this.label6 = new System.Windows.Forms.Label();
                this.label5 = new System.Windows.Forms.Label();
                this.lblApproval = new System.Windows.Forms.Label();
                this.label3 = new System.Windows.Forms.Label();
                this.label2 = new System.Windows.Forms.Label();
                this.label1 = new System.Windows.Forms.Label();
                this.textDocument = new System.Windows.Forms.RichTextBox();
                this.label10 = new System.Windows.Forms.Label();
                this.panel1 = new System.Windows.Forms.Panel();
                this.label11 = new System.Windows.Forms.Label();
                this.textOrderFailed = new System.Windows.Forms.RichTextBox();
                this.panel2 = new System.Windows.Forms.Panel();
                this.panel3 = new System.Windows.Forms.Panel();
                this.splitter1 = new System.Windows.Forms.Splitter();
                this.btnOK = new System.Windows.Forms.Button();
                this.butEdit = new System.Windows.Forms.Button();
                this.butCancel = new System.Windows.Forms.Button();
                this.panel1.SuspendLayout();
                this.panel3.SuspendLayout();
                this.SuspendLayout();
                // 
                // drawControl1
                // 
                this.drawControl1.AllowRotation = true;
                this.drawControl1.BackColor = System.Drawing.SystemColors.Control;
                this.drawControl1.BlackOnWhite = false;
                this.drawControl1.CloseTolerance = 0.1F;
                this.drawControl1.CopyPrimeContainers = true;
                this.drawControl1.DisableHotSelect = false;
                resources.ApplyResources(this.drawControl1, "drawControl1");
                this.drawControl1.DragDropTempFileName = "";
                this.drawControl1.EnableDragDrop = true;
                this.drawControl1.ExportDimensionLine = true;
                this.drawControl1.ExportDXFLayerInfo = false;
                this.drawControl1.ExportPolylineAsLineArcs = false;
                this.drawControl1.FallbackBackgroundColor = System.Drawing.Color.Black;
                this.drawControl1.HideDimensions = false;
                this.drawControl1.HideTextPrimes = false;
                this.drawControl1.HotColor = System.Drawing.Color.Red;
                this.drawControl1.HotLayerSelectable = false;
                this.drawControl1.LineColorInsteadOfWhite = System.Drawing.Color.White;
                this.drawControl1.MultiSelect = false;
                this.drawControl1.Name = "drawControl1";
                this.drawControl1.NotHotOpacity = ((byte)(255));
                this.drawControl1.OffsetX = 0D;
                this.drawControl1.OffsetY = 0D;
                this.drawControl1.PCasLayer = false;
                this.drawControl1.PrimeContainers = null;
                this.drawControl1.RemoveLeadingSpace = false;
                this.drawControl1.SelectedImageID = new System.Guid("00000000-0000-0000-0000-000000000000");
                this.drawControl1.ShowCursorPosition = false;
                this.drawControl1.SkipDuplicateCustomBackgroundSettings = false;
                this.drawControl1.UseVectorDrawLib = false;
                this.drawControl1.WindowFillInnerColor = System.Drawing.Color.White;
                this.drawControl1.WindowFillOption = DorroTo.RenderControl.Primes.WindowFillOptions.DefaultColors;
                this.drawControl1.WindowFillOuterColor = System.Drawing.Color.Blue;
                this.drawControl1.WindowFillWithHotColor = true;
                this.drawControl1.WireOnly = false;
                this.drawControl1.ZeroStartPoint = true;
                this.drawControl1.Zoom = 1D;
                // 
                // textDescription
                // 
                resources.ApplyResources(this.textDescription, "textDescription");
                this.textDescription.Name = "textDescription";
                this.textDescription.ReadOnly = true;
                // 
                // label9
                // 
                resources.ApplyResources(this.label9, "label9");
                this.label9.Name = "label9";
                // 
                // textDealerPrice
                // 
                resources.ApplyResources(this.textDealerPrice, "textDealerPrice");
                this.textDealerPrice.Name = "textDealerPrice";
                this.textDealerPrice.ReadOnly = true;
                // 
                // label8
                // 
                resources.ApplyResources(this.label8, "label8");
                this.label8.Name = "label8";
                // 
                // comboStatus
                // 
                this.comboStatus.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
                resources.ApplyResources(this.comboStatus, "comboStatus");
                this.comboStatus.Name = "comboStatus";
                // 
                // comboBoxCopy
                // 
                this.comboBoxCopy.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
                resources.ApplyResources(this.comboBoxCopy, "comboBoxCopy");
                this.comboBoxCopy.Name = "comboBoxCopy";
                // 
                // dtExpireDate
                // 
                resources.ApplyResources(this.dtExpireDate, "dtExpireDate");
                this.dtExpireDate.Format = System.Windows.Forms.DateTimePickerFormat.Custom;
                this.dtExpireDate.Name = "dtExpireDate";
                // 
                // comboApproval
                // 
                this.comboApproval.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
                resources.ApplyResources(this.comboApproval, "comboApproval");
                this.comboApproval.Name = "comboApproval";
                // 
                // textPrice
                // 
                resources.ApplyResources(this.textPrice, "textPrice");
                this.textPrice.Name = "textPrice";
                this.textPrice.ReadOnly = true;
                // 
                // lblLineItem
                // 
                resources.ApplyResources(this.lblLineItem, "lblLineItem");
                this.lblLineItem.Name = "lblLineItem";
                // 
                // lblQuoteNumber
                // 
                resources.ApplyResources(this.lblQuoteNumber, "lblQuoteNumber");
                this.lblQuoteNumber.Name = "lblQuoteNumber";
                // 
                // label7
                // 
                resources.ApplyResources(this.label7, "label7");
                this.label7.Name = "label7";
                // 
                // checkNeverExpire
                // 
                resources.ApplyResources(this.checkNeverExpire, "checkNeverExpire");
                this.checkNeverExpire.Name = "checkNeverExpire";
                // 
                // label6
                // 
                resources.ApplyResources(this.label6, "label6");
                this.label6.Name = "label6";
                // 
                // label5
                // 
                resources.ApplyResources(this.label5, "label5");
                this.label5.Name = "label5";
                // 
                // lblApproval
                // 
                resources.ApplyResources(this.lblApproval, "lblApproval");
                this.lblApproval.Name = "lblApproval";
                // 
                // label3
                // 
                resources.ApplyResources(this.label3, "label3");
                this.label3.Name = "label3";
                // 
                // label2
                // 
                resources.ApplyResources(this.label2, "label2");
                this.label2.Name = "label2";
                // 
                // label1
                // 
                resources.ApplyResources(this.label1, "label1");
                this.label1.Name = "label1";
                // 
                // textDocument
                // 
                resources.ApplyResources(this.textDocument, "textDocument");
                this.textDocument.Name = "textDocument";
                this.textDocument.ReadOnly = true;
                // 
                // label10
                // 
                resources.ApplyResources(this.label10, "label10");
                this.label10.Name = "label10";
                // 
                // panel1
                // 
                this.panel1.BackColor = System.Drawing.SystemColors.Control;
                this.panel1.Controls.Add(this.label11);
                this.panel1.Controls.Add(this.textOrderFailed);
                this.panel1.Controls.Add(this.textDocument);
                this.panel1.Controls.Add(this.comboBoxCopy);
                this.panel1.Controls.Add(this.dtExpireDate);
                this.panel1.Controls.Add(this.comboApproval);
                this.panel1.Controls.Add(this.textPrice);
                this.panel1.Controls.Add(this.lblLineItem);
                this.panel1.Controls.Add(this.lblQuoteNumber);
                this.panel1.Controls.Add(this.label7);
                this.panel1.Controls.Add(this.label10);
                this.panel1.Controls.Add(this.checkNeverExpire);
                this.panel1.Controls.Add(this.label6);
                this.panel1.Controls.Add(this.label5);
                this.panel1.Controls.Add(this.comboStatus);
                this.panel1.Controls.Add(this.label3);
                this.panel1.Controls.Add(this.label2);
                this.panel1.Controls.Add(this.label1);
                this.panel1.Controls.Add(this.lblApproval);
                this.panel1.Controls.Add(this.textDescription);
                this.panel1.Controls.Add(this.label9);
                this.panel1.Controls.Add(this.textDealerPrice);
                this.panel1.Controls.Add(this.label8);
                resources.ApplyResources(this.panel1, "panel1");
                this.panel1.Name = "panel1";
                // 
                // label11
                // 
                resources.ApplyResources(this.label11, "label11");
                this.label11.Name = "label11";
                // 
                // textOrderFailed
                // 
                resources.ApplyResources(this.textOrderFailed, "textOrderFailed");
                this.textOrderFailed.Name = "textOrderFailed";
                this.textOrderFailed.ReadOnly = true;
                // 
                // panel2
                // 
                this.panel2.BackColor = System.Drawing.SystemColors.Control;
                resources.ApplyResources(this.panel2, "panel2");
                this.panel2.Name = "panel2";
                // 
                // panel3
                // 
                resources.ApplyResources(this.panel3, "panel3");
                this.panel3.BackColor = System.Drawing.SystemColors.Control;
                this.panel3.Controls.Add(this.drawControl1);
                this.panel3.Controls.Add(this.splitter1);
                this.panel3.Controls.Add(this.panel1);
                this.panel3.Controls.Add(this.panel2);
                this.panel3.Name = "panel3";
                // 
                // splitter1
                // 
                resources.ApplyResources(this.splitter1, "splitter1");
                this.splitter1.Name = "splitter1";
                this.splitter1.TabStop = false;
                // 
                // btnOK
                // 
                resources.ApplyResources(this.btnOK, "btnOK");
                this.btnOK.Name = "btnOK";
                this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
                // 
                // butEdit
                // 
                resources.ApplyResources(this.butEdit, "butEdit");
                this.butEdit.Name = "butEdit";
                this.butEdit.Click += new System.EventHandler(this.butEdit_Click);
                // 
                // butCancel
                // 
                resources.ApplyResources(this.butCancel, "butCancel");
                this.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
                this.butCancel.Name = "butCancel";
                // 
                // FormSpecialOrderReadOnly
                // 
                this.AcceptButton = this.btnOK;
                resources.ApplyResources(this, "$this");
                this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
                this.Controls.Add(this.butCancel);
                this.Controls.Add(this.butEdit);
                this.Controls.Add(this.btnOK);
                this.Controls.Add(this.panel3);
                this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
                this.Name = "FormSpecialOrderReadOnly";
                this.Load += new System.EventHandler(this.FormSpecialOrderReadOnly_Load);
                this.panel1.ResumeLayout(false);
                this.panel1.PerformLayout();
                this.panel3.ResumeLayout(false);
                this.ResumeLayout(false);

            }
            #endregion
    }
}
