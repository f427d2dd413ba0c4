using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using ZALDETIA.TELDATORDesigner.Controls.GenericDEC;

namespace ZALDETIA.TELDATORDesigner.Controls.GenericDEC
{
   /// <summary>
   /// Simple entry field control that allows arbitrary user supplied elements to be added
   /// to a drop down list for selection.
   /// </summary>
   public class EntryFieldControl : UserControl
   {
      #region Events
      /// <summary>
      /// Raised when the DropDownStyle attribute has been changed.
      /// </summary>
      public event EventHandler DropDownStyleChanged;

      /// <summary>
      /// Raised when the DisplayMember string has been changed.
      /// </summary>
      public event EventHandler DisplayMemberChanged;

      /// <summary>
      /// Raised when the ValueMember string has been changed.
      /// </summary>
      public event EventHandler ValueMemberChanged;

      /// <summary>
      /// Raised when text has been typed into the combo box 
      /// </summary>
      public event EventHandler TextChanged;

      /// <summary>
      /// Raised when the value in the combo box has been validated.
      /// </summary>
      public event EventHandler ValueValidated;

      /// <summary>
      /// Raised when the entry field id has been changed.
      /// </summary>
      public event EventHandler IdChanged;
      #endregion

      /// <summary>
      /// Kept in step with the group's EntryFields list by the ParentEntryFieldGroup setter.
      /// </summary>
      private EntryFieldGroupControl oParentEntryFieldGroup;

      /// <summary>
      /// Required designer variable.
      /// </summary>
      private System.ComponentModel.IContainer components = null;
      private System.Windows.Forms.Label lblFieldID;
      private System.Windows.Forms.ComboBox cbxValue;

      /// <summary>
      /// Bound as the combo box data source, so adding or removing items updates the drop-down list
      /// directly.
      /// </summary>
      private BindingList<object> oDropDownItems = new BindingList<object>();
      private string sDisplayMemeber = "";
      private string sValueMemeber = "";

      /// <summary>
      /// Default constructor.
      /// </summary>
      public EntryFieldControl()
      {
         InitializeComponent();
         // Binding here means items added later, by either constructor or by callers, appear
         // without any rebinding.
         cbxValue.DataSource = this.DropDownItems;
      }

      /// <summary>
      /// Overloaded constructor.
      /// </summary>
      public EntryFieldControl(
         string NewID,
         string NewTextValue,
         ComboBoxStyle NewDropDownStyle,
         string NewDisplayMember,
         string NewValueMember,
         params object[] DropDownOptions)
         : this()
      {
         // Style is set before the items are added; an explicit null DropDownOptions array makes
         // the foreach throw.
         this.DropDownStyle = NewDropDownStyle;

         foreach (object oItem in DropDownOptions)
         {
            this.DropDownItems.Add(oItem);
         }

         this.DisplayMemeber = NewDisplayMember;
         this.ValueMember = NewValueMember;
         this.ID = NewID;
         // Text is assigned last, after the items and members are in place, so those steps cannot
         // replace it.
         this.Text = NewTextValue;
      }

      /// <summary>
      /// Specifies the select style of the drop down list.
      /// </summary>
      public ComboBoxStyle DropDownStyle
      {
         get
         {
            return this.cbxValue.DropDownStyle;
         }

         // No event is raised here; DropDownStyleChanged comes from the combo box's own event.
         set
         {
            this.cbxValue.DropDownStyle = value;
         }
      }

      /// <summary>
      /// Gets/Sets the ID for the entry field associated with the control.
      /// </summary>
      public string ID
      {
         get
         {
            return this.lblFieldID.Text;
         }

         // The label holds the ID; its TextChanged event is what raises IdChanged.
         set
         {
            this.lblFieldID.Text = value;
         }
      }

      /// <summary>
      /// Overrides the base text implementation to point to the drop down list control.
      /// </summary>
      public override string Text
      {
         get
         {
            return this.cbxValue.Text;
         }

         set
         {
            this.cbxValue.Text = value;
         }
      }

      /// <summary>
      /// Gets/Sets the display member string that is current in use.
      /// </summary>
      public string DisplayMemeber
      {
         get
         {
            return this.sDisplayMemeber;
         }

         // Raises DisplayMemberChanged on every assignment, even when the value is unchanged.
         set
         {
            this.sDisplayMemeber = value;
            this.OnDisplayMemberChanged();
         }
      }

      /// <summary>
      /// Gets/Sets the value member string that is currently in use.
      /// </summary>
      public string ValueMember
      {
         get
         {
            return this.sValueMemeber;
         }

         set
         {
            this.sValueMemeber = value;
            this.OnValueMemberChanged();
         }
      }

      /// <summary>
      /// Gets the binding list containing the items that can populate the drop down list.
      /// </summary>
      public BindingList<object> DropDownItems
      {
         get
         {
            return this.oDropDownItems;
         }
      }

      /// <summary>
      /// Gets/Sets the parent entry field group control if any.
      /// </summary>
      public EntryFieldGroupControl ParentEntryFieldGroup
      {
         get
         {
            return this.oParentEntryFieldGroup;
         }

         // Moves the field between groups: it is removed from the old group's list, which raises
         // that group's removal events, then added to the new one. The Contains check stops a
         // second entry when the group itself set this property while handling the add.
         set
         {
            if (this.oParentEntryFieldGroup != value)
            {
               if (this.oParentEntryFieldGroup != null)
               {
                  this.oParentEntryFieldGroup.EntryFields.Remove(this);
               }

               this.oParentEntryFieldGroup = value;

               if (this.oParentEntryFieldGroup != null && !this.oParentEntryFieldGroup.EntryFields.Contains(this))
               {
                  this.oParentEntryFieldGroup.EntryFields.Add(this);
               }
            }
         }
      }

      /// <summary>
      /// Gets the current value selected in the drop down list.
      /// </summary>
      public object CurrentValue
      {
         get
         {
            // With an item selected the bound value is returned (the item itself while ValueMember
            // is empty); otherwise the typed text, so the result may be a string or an item value.
            if (this.cbxValue.SelectedIndex >= 0)
            {
               return this.cbxValue.SelectedValue;
            }
            else
            {
               return this.cbxValue.Text;
            }
         }
      }

      #region Event Handlers
      /// <summary>
      /// Invoke any registered event handlers for changes in the drop down style property.
      /// </summary>
      protected virtual void OnDropDownStyleChanged()
      {
         if (this.DropDownStyleChanged != null)
         {
            this.DropDownStyleChanged(this, new EventArgs());
         }
      }

      /// <summary>
      /// Invoke any registered event handlers for changes in the display member property.
      /// </summary>
      protected virtual void OnDisplayMemberChanged()
      {
         // The combo box is updated before handlers run, so they see the new display.
         this.cbxValue.DisplayMember = this.DisplayMemeber;

         if (this.DisplayMemberChanged != null)
         {
            this.DisplayMemberChanged(this, new EventArgs());
         }
      }

      /// <summary>
      /// Invoke any registered event handlers for changes in the value member property.
      /// </summary>
      protected virtual void OnValueMemberChanged()
      {
         cbxValue.ValueMember = this.ValueMember;

         if (this.ValueMemberChanged != null)
         {
            this.ValueMemberChanged(this, new EventArgs());
         }
      }

      /// <summary>
      /// Invoke any registered event handlers for changes in the TextValue field.
      /// </summary>
      protected virtual void OnTextChanged()
      {
         if (this.TextChanged != null)
         {
            this.TextChanged(this, new EventArgs());
         }
      }

      /// <summary>
      /// Invoke any registered event handlers for when a value has been validated
      /// </summary>
      protected virtual void OnValueValidated()
      {
         if (this.ValueValidated != null)
         {
            this.ValueValidated(this, new EventArgs());
         }
      }

      /// <summary>
      /// Invoke any registered event handlers for when the entry field id is changed.
      /// </summary>
      protected virtual void OnIdChanged()
      {
         if (this.IdChanged != null)
         {
            this.IdChanged(this, new EventArgs());
         }
      }
      #endregion

      #region UI Event Handlers
      private void cbxValue_DropDownStyleChanged(object sender, EventArgs e)
      {
         this.OnDropDownStyleChanged();
      }

      private void cbxValue_TextChanged(object sender, EventArgs e)
      {
         this.OnTextChanged();
      }

      private void lblFieldID_TextChanged(object sender, EventArgs e)
      {
         this.OnIdChanged();
      }

      private void cbxValue_Validated(object sender, EventArgs e)
      {
         this.OnValueValidated();
      }

      private void EntryFieldControl_Enter(object sender, EventArgs e)
      {
         // Entering the user control passes focus straight to the combo box so typing goes to the
         // value.
         cbxValue.Focus();
      }

      private void cbxValue_KeyDown(object sender, KeyEventArgs e)
      {
         // Return raises ValueValidated without leaving the box; leaving afterwards raises it
         // again through Validated, so handlers may see it twice for one value.
         if (e.KeyCode == Keys.Return)
         {
            this.OnValueValidated();
         }
      }
      #endregion

      /// <summary>
      /// Clean up any resources being used.
      /// </summary>
      protected override void Dispose(bool disposing)
      {
         if (disposing && this.components != null)
         {
            this.components.Dispose();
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
         this.lblFieldID = new System.Windows.Forms.Label();
         this.cbxValue = new System.Windows.Forms.ComboBox();
         this.SuspendLayout();
         //
         // lblFieldID
         //
         this.lblFieldID.AutoSize = true;
         this.lblFieldID.Dock = System.Windows.Forms.DockStyle.Top;
         this.lblFieldID.Location = new System.Drawing.Point(2, 2);
         this.lblFieldID.Name = "lblFieldID";
         this.lblFieldID.Size = new System.Drawing.Size(71, 13);
         this.lblFieldID.TabIndex = 0;
         this.lblFieldID.Text = "Not Specified";
         this.lblFieldID.TextChanged += new System.EventHandler(this.lblFieldID_TextChanged);
         //
         // cbxValue
         //
         this.cbxValue.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems;
         this.cbxValue.Dock = System.Windows.Forms.DockStyle.Top;
         this.cbxValue.DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple;
         this.cbxValue.FormattingEnabled = true;
         this.cbxValue.Location = new System.Drawing.Point(2, 15);
         this.cbxValue.Name = "cbxValue";
         this.cbxValue.Size = new System.Drawing.Size(289, 21);
         this.cbxValue.TabIndex = 1;
         this.cbxValue.DropDownStyleChanged += new System.EventHandler(this.cbxValue_DropDownStyleChanged);
         this.cbxValue.Validated += new System.EventHandler(this.cbxValue_Validated);
         this.cbxValue.KeyDown += new System.Windows.Forms.KeyEventHandler(this.cbxValue_KeyDown);
         this.cbxValue.TextChanged += new System.EventHandler(this.cbxValue_TextChanged);
         //
         // EntryFieldControl
         //
         this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
         this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
         this.AutoSize = true;
         this.Controls.Add(this.cbxValue);
         this.Controls.Add(this.lblFieldID);
         this.Name = "EntryFieldControl";
         this.Padding = new System.Windows.Forms.Padding(2);
         this.Size = new System.Drawing.Size(293, 75);
         this.Enter += new System.EventHandler(this.EntryFieldControl_Enter);
         this.ResumeLayout(false);
         this.PerformLayout();
      }

      #endregion
   }
}
