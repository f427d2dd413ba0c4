/*
 * Shows a modal dialog for choosing a rotation angle, either as a free value in a numeric up-down
 * or as one entry of a fixed list in a drop-down. Setting ValidRotationAngles picks which control
 * is shown and records the mode, so it has to be set before RotationAngle is read or written, or
 * the wrong control is used. The OK and Cancel buttons set DialogResult and close the form.
 */
using System;
using System.Collections;
using System.Windows.Forms;

namespace DorroTo.RenderControl
{
	public class FormRotationAngle : System.Windows.Forms.Form
	{
		private System.Windows.Forms.HelpProvider hpHelpProvider;
	
		private const string HELP_FILE_NAME = "CenterPoint.chm";
		private const string HELP_FILE_TOPIC = "CenterPoint/Window_and_Door_Configurator/Select_Rotation_Angle_Form.htm";

		enum ChooseRotationAngleMode
		{
			NumericUpDown,
			ComboBox
		}

		/// <summary>
		/// Decides which control RotationAngle writes to and reads from; the constructor starts it
		/// in NumericUpDown mode.
		/// </summary>
		ChooseRotationAngleMode m_eMode;

		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.Button buttonOK;
		private System.Windows.Forms.Button buttonCancel;
		private System.Windows.Forms.NumericUpDown numericAngle;
		private System.Windows.Forms.ComboBox comboBoxAngles;
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;

		public FormRotationAngle()
		{
			InitializeComponent();

			hpHelpProvider = new HelpProvider();

			this.HelpButton = true;

			hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
			hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
			hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
			hpHelpProvider.SetShowHelp(this, true);

			m_eMode = ChooseRotationAngleMode.NumericUpDown;
		}

		public float RotationAngle
		{
			set
			{
				switch(m_eMode)
				{
					case ChooseRotationAngleMode.NumericUpDown:
						// NumericUpDown throws if the value is outside its Minimum and Maximum.
						numericAngle.Value = (decimal)value;
						break;
					case ChooseRotationAngleMode.ComboBox:
						for(int i = 0; i < comboBoxAngles.Items.Count; i++)
						{
							// Uses exact float equality; if no entry matches, the current
							// selection is left as it is.
							if((float)comboBoxAngles.Items[i] == value)
							{
								comboBoxAngles.SelectedIndex = i;
								break;
							}
						}

						break;
				}
			}

			get
			{
				float fRotation = 0;
				switch(m_eMode)
				{
					case ChooseRotationAngleMode.NumericUpDown:
						fRotation = (float)numericAngle.Value;
						break;
					case ChooseRotationAngleMode.ComboBox:
						// Entries are always added as boxed floats, so unboxing works, and
						// ValidRotationAngles selects index 0, so an item is selected.
						fRotation = (float)comboBoxAngles.SelectedItem;
						break;
				}
				return fRotation;
			}
		}

		/// <summary>
		/// Set the valid rotation angles.
		/// This method must be called prior to calling ShowDialog()
		/// If the ArrayList has 0 items the Rotation Angle property will be a 
		/// NumericUpDown control, else it will be a ComboBox control with the
		/// valid rotation angles.
		/// </summary>
		public ArrayList ValidRotationAngles
		{
			set
			{
				if(value.Count > 0)
				{
					m_eMode = ChooseRotationAngleMode.ComboBox;
					numericAngle.Visible = false;

					comboBoxAngles.Visible = true;
					comboBoxAngles.BeginUpdate();
					comboBoxAngles.Items.Clear();
					// Zero is always offered first, so a list that already contains 0 shows it
					// twice.
					comboBoxAngles.Items.Add((float)0);
					// Each element is unboxed to float, so anything else in the list throws
					// InvalidCastException.
					foreach(float f in value)
					{
						comboBoxAngles.Items.Add(f);
					}
					comboBoxAngles.EndUpdate();
					comboBoxAngles.SelectedIndex = 0;

				}
				else
				{
					m_eMode = ChooseRotationAngleMode.NumericUpDown;
					numericAngle.Visible = true;

					comboBoxAngles.Visible = false;
				}
			}
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if (components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#region designer code

		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormRotationAngle));
			this.numericAngle = new System.Windows.Forms.NumericUpDown();
			this.label1 = new System.Windows.Forms.Label();
			this.buttonOK = new System.Windows.Forms.Button();
			this.buttonCancel = new System.Windows.Forms.Button();
			this.comboBoxAngles = new System.Windows.Forms.ComboBox();
			((System.ComponentModel.ISupportInitialize)(this.numericAngle)).BeginInit();
			this.SuspendLayout();
			resources.ApplyResources(this.numericAngle, "numericAngle");
			this.numericAngle.DecimalPlaces = 2;
			this.numericAngle.Maximum = new decimal(new int[] {
			361,
			0,
			0,
			0});
			this.numericAngle.Minimum = new decimal(new int[] {
			1,
			0,
			0,
			-2147483648});
			this.numericAngle.Name = "numericAngle";
			this.numericAngle.ValueChanged += new System.EventHandler(this.numericAngle_ValueChanged);
			// 
			// label1
			// 
			resources.ApplyResources(this.label1, "label1");
			this.label1.Name = "label1";
			// 
			// buttonOK
			// 
			resources.ApplyResources(this.buttonOK, "buttonOK");
			this.buttonOK.Name = "buttonOK";
			this.buttonOK.Click += new System.EventHandler(this.buttonOK_Click);
			// 
			// buttonCancel
			// 
			resources.ApplyResources(this.buttonCancel, "buttonCancel");
			this.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.buttonCancel.Name = "buttonCancel";
			this.buttonCancel.Click += new System.EventHandler(this.buttonCancel_Click);
			// 
			// comboBoxAngles
			// 
			resources.ApplyResources(this.comboBoxAngles, "comboBoxAngles");
			this.comboBoxAngles.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboBoxAngles.Name = "comboBoxAngles";
			// 
			// FormRotationAngle
			// 
			this.AcceptButton = this.buttonOK;
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.CancelButton = this.buttonCancel;
			this.Controls.Add(this.comboBoxAngles);
			this.Controls.Add(this.buttonCancel);
			this.Controls.Add(this.buttonOK);
			this.Controls.Add(this.label1);
			this.Controls.Add(this.numericAngle);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "FormRotationAngle";
			this.ShowInTaskbar = false;
			((System.ComponentModel.ISupportInitialize)(this.numericAngle)).EndInit();
			this.ResumeLayout(false);

		}
		#endregion

		private void buttonOK_Click(object sender, EventArgs e)
		{
			this.DialogResult = DialogResult.OK;
			this.Close();
		}

		private void buttonCancel_Click(object sender, EventArgs e)
		{
			this.DialogResult = DialogResult.Cancel;
			this.Close();
		}

		private void numericAngle_ValueChanged(object sender, EventArgs e)
		{
			// Wraps the angle, so stepping 359 up to 360 gives 0 and stepping 0 down gives 359;
			// the Maximum of 361 is what lets the value reach 360.
			if(numericAngle.Value >= (decimal)360.0)
			{
				numericAngle.Value = (decimal)0.0;
			}
			else if(numericAngle.Value < (decimal)0.0)
			{
				numericAngle.Value = (decimal)359.0;
			}
		}
	}
}
