using System;
using System.ComponentModel;
using System.Drawing;
using System.Data;
using System.Windows.Forms;

using ZALDETIA.TELDATORDesigner.Controls.GenericDEC;

namespace ZALDETIA.TELDATORDesigner.Controls.GenericDEC
{
   /// <summary>
   /// A group box with a variable number of EntryFieldControls and EntryFieldGroupControls inside.
   /// </summary>
   public class EntryFieldGroupControl : UserControl
   {
      #region Events
      /// <summary>
      /// Raised when a new EntryFieldControl has been added to this entry field group.
      /// </summary>
      public event EventHandler<EntryFieldAddedEventArgs> EntryFieldAdded;

      /// <summary>
      /// Raised when a new EntryFieldControl has been removed from this entry field group.
      /// </summary>
      public event EventHandler EntryFieldRemoved;

      /// <summary>
      /// A broad event raised when changes to entry field controls occur.
      /// </summary>
      public event EventHandler EntryFieldsChanged;

      /// <summary>
      /// Raised when a new EntryFieldGroupControl has been added to this entry field group.
      /// </summary>
      public event EventHandler<EntryFieldGroupAddedEventArgs> EntryFieldGroupAdded;

      /// <summary>
      /// Raised when a new EntryFieldGroupControl has been removed from this entry field group.
      /// </summary>
      public event EventHandler EntryFieldGroupRemoved;

      /// <summary>
      /// A broad event raised when changes to child entry field group controls occur.
      /// </summary>
      public event EventHandler EntryFieldGroupsChanged;

      /// <summary>
      /// Raised when the Id for the entry field group control has been changed.
      /// </summary>
      public event EventHandler IdChanged;

      /// <summary>
      /// Raised when an entry field in this group has its value validated.
      /// </summary>
      public event EventHandler<EntryFieldValueChangedEventArgs> EntryFieldValidated;

      /// <summary>
      /// Raised when the text of an entry field in this group has been changed.
      /// </summary>
      public event EventHandler<EntryFieldValueChangedEventArgs> EntryFieldTextChanged;
      #endregion

      /// <summary>
      /// Shared back colour for every field added to this group, so fields of one group look alike.
      /// </summary>
      private Color oUniqueColor;

      /// <summary>
      /// Required designer variable.
      /// </summary>
      private System.ComponentModel.IContainer components = null;
      private System.Windows.Forms.GroupBox grpCurrent;
      private System.Windows.Forms.Panel pnlControls;

      /// <summary>
      /// The entry fields contained in this group box.
      /// </summary>
      public BindingList<EntryFieldControl> oEntryFields
         = new BindingList<EntryFieldControl>();

      /// <summary>
      /// The entry field groups contained in this group box.
      /// </summary>
      public BindingList<EntryFieldGroupControl> oEntryFieldGroups
         = new BindingList<EntryFieldGroupControl>();

      /// <summary>
      /// Default constructor.
      /// </summary>
      public EntryFieldGroupControl()
      {
         InitializeComponent();
         // All add, remove and reset handling is driven by these list events; callers change the
         // lists rather than the panel.
         oEntryFields.ListChanged += new ListChangedEventHandler(oEntryFields_ListChanged);
         this.oEntryFieldGroups.ListChanged += new ListChangedEventHandler(oEntryFieldGroups_ListChanged);

         Random NewRand = new Random();
         // Alpha 100 with each channel drawn from 100 to 149, since Next's upper bound is
         // exclusive; e.g. ARGB(100, 120, 135, 101) is a dull translucent shade.
         this.oUniqueColor =
            Color.FromArgb(100, NewRand.Next(100, 150), NewRand.Next(100, 150), NewRand.Next(100, 150));
      }

      /// <summary>
      /// Gets the BindingList containing all of the entry fields being contained in this group box.
      /// </summary>
      public BindingList<EntryFieldControl> EntryFields
      {
         get
         {
            return this.oEntryFields;
         }
      }

      /// <summary>
      /// Gets the BindingList containing all of the other entry filed groups being contained
      /// inside this group box.
      /// </summary>
      public BindingList<EntryFieldGroupControl> EntryFieldGroups
      {
         get
         {
            return this.oEntryFieldGroups;
         }
      }

      /// <summary>
      /// Gets/Sets the ID for the entry field group.
      /// </summary>
      public string ID
      {
         get
         {
            return grpCurrent.Text;
         }

         set
         {
            grpCurrent.Text = value;
         }
      }

      private void RebuildControls()
      {
         // The panel is hidden while it is emptied and refilled so the part-built layout is not
         // shown.
         this.pnlControls.Visible = false;
         this.pnlControls.Controls.Clear();

         // Dock Top lays out from the end of the Controls collection, so adding in reverse puts
         // list index 0 at the top. Groups go in first and therefore sit below all entry fields.
         for (int nCurrentGroup = this.EntryFieldGroups.Count - 1; nCurrentGroup >= 0; nCurrentGroup--)
         {
            this.pnlControls.Controls.Add(this.EntryFieldGroups[nCurrentGroup]);
         }

         for (int nCurrentEntry = this.EntryFields.Count - 1; nCurrentEntry >= 0; nCurrentEntry--)
         {
            this.pnlControls.Controls.Add(this.EntryFields[nCurrentEntry]);
         }

         this.pnlControls.Visible = true;
      }

      #region Event Handlers
      /// <summary>
      /// Invoke any registered event handlers for when a new EntryFieldControl has been added to this group.
      /// </summary>
      protected virtual void OnEntryFieldAdded(EntryFieldControl NewEntryField)
      {
         NewEntryField.Dock = DockStyle.Top;
         // Taken before the rebuild, so it counts the controls already in the panel, child groups
         // included; with two controls present the new field gets 2.
         NewEntryField.TabIndex = this.pnlControls.Controls.Count;
         NewEntryField.ValueValidated += new EventHandler(NewEntryField_ValueValidated);
         NewEntryField.TextChanged += new EventHandler(NewEntryField_TextChanged);
         // Ties the field back to this group; the setter sees it is already in EntryFields and
         // does not add it again.
         NewEntryField.ParentEntryFieldGroup = this;
         NewEntryField.BackColor = oUniqueColor;

         if (this.EntryFieldAdded != null)
         {
            this.EntryFieldAdded(this, new EntryFieldAddedEventArgs(NewEntryField));
         }

         this.OnEntryFieldsChanged();
      }

      /// <summary>
      /// Invoke any registered event handlers for when a new EntryFieldControl has been removed to this group.
      /// </summary>
      protected virtual void OnEntryFieldRemoved()
      {
         if (this.EntryFieldRemoved != null)
         {
            this.EntryFieldRemoved(this, new EventArgs());
         }

         this.OnEntryFieldsChanged();
      }

      /// <summary>
      /// Invoke any registered event handlers for any change to the set of child entry field controls.
      /// </summary>
      protected virtual void OnEntryFieldsChanged()
      {
         // Every add, remove or reset rebuilds the whole panel before handlers run.
         this.RebuildControls();

         if (this.EntryFieldsChanged != null)
         {
            this.EntryFieldsChanged(this, new EventArgs());
         }
      }

      /// <summary>
      /// Invoke any registered event handlers for when a new EntryFieldGroupControl has been added to this group.
      /// </summary>
      protected virtual void OnEntryFieldGroupAdded(EntryFieldGroupControl NewEntryFieldGroup)
      {
         // Child groups are only docked; their own events are not forwarded by this group.
         NewEntryFieldGroup.Dock = DockStyle.Top;

         if (this.EntryFieldGroupAdded != null)
         {
            this.EntryFieldGroupAdded(this, new EntryFieldGroupAddedEventArgs(NewEntryFieldGroup));
         }

         this.OnEntryFieldGroupsChanged();
      }

      /// <summary>
      /// Invoke any registered event handlers for when an EntryFieldGroupControl has been removed to this group.
      /// </summary>
      protected virtual void OnEntryFieldGroupRemoved()
      {
         if (this.EntryFieldGroupRemoved != null)
         {
            this.EntryFieldGroupRemoved(this, new EventArgs());
         }

         this.OnEntryFieldGroupsChanged();
      }

      /// <summary>
      /// Invoke any registered event handlers for any change to the set of child entry field group controls.
      /// </summary>
      protected virtual void OnEntryFieldGroupsChanged()
      {
         this.RebuildControls();

         if (this.EntryFieldGroupsChanged != null)
         {
            this.EntryFieldGroupsChanged(this, new EventArgs());
         }
      }

      /// <summary>
      /// Invoke any registered event handlers for when the id attribute has been changed.
      /// </summary>
      protected virtual void OnIdChanged()
      {
         if (this.IdChanged != null)
         {
            this.IdChanged(this, new EventArgs());
         }
      }

      /// <summary>
      /// Invoke any registered event handlers for when an entry field has its value validated.
      /// </summary>
      protected virtual void OnEntryFieldValidated(EntryFieldControl UpdatedControl)
      {
         if (this.EntryFieldValidated != null)
         {
            this.EntryFieldValidated(this, new EntryFieldValueChangedEventArgs(UpdatedControl));
         }
      }

      /// <summary>
      /// Invoke any registered event handlers for when an entry field has its text changed.
      /// </summary>
      protected virtual void OnEntryFieldTextChanged(EntryFieldControl UpdatedControl)
      {
         if (this.EntryFieldTextChanged != null)
         {
            this.EntryFieldTextChanged(this, new EntryFieldValueChangedEventArgs(UpdatedControl));
         }
      }
      #endregion

      #region UI Event Handlers
      private void oEntryFields_ListChanged(object sender, ListChangedEventArgs e)
      {
         switch (e.ListChangedType)
         {
            case ListChangedType.ItemAdded:
               // Only ItemAdded carries the control, read back by NewIndex; a removed item is
               // already gone, so removal events carry none.
               this.OnEntryFieldAdded(this.oEntryFields[e.NewIndex]);
               break;

            case ListChangedType.ItemDeleted:
               this.OnEntryFieldRemoved();
               break;

            // Reset, raised for example by Clear, rebuilds the panel without any per-field add
            // handling.
            case ListChangedType.Reset:
               this.OnEntryFieldsChanged();
               break;

            // Other change types, such as ItemChanged, leave the panel as it is.
            default:
               break;
         }
      }

      private void oEntryFieldGroups_ListChanged(object sender, ListChangedEventArgs e)
      {
         switch (e.ListChangedType)
         {
            case ListChangedType.ItemAdded:
               this.OnEntryFieldGroupAdded(this.oEntryFieldGroups[e.NewIndex]);
               break;

            case ListChangedType.ItemDeleted:
               this.OnEntryFieldGroupRemoved();
               break;

            case ListChangedType.Reset:
               this.OnEntryFieldGroupsChanged();
               break;

            default:
               break;
         }
      }

      /// <summary>
      /// grpCurrent's caption holds the ID, so changing ID raises IdChanged through this handler.
      /// </summary>
      private void grpCurrent_TextChanged(object sender, EventArgs e)
      {
         this.OnIdChanged();
      }

      private void NewEntryField_ValueValidated(object sender, EventArgs e)
      {
         // sender is the EntryFieldControl whose event was subscribed in OnEntryFieldAdded.
         this.OnEntryFieldValidated(sender as EntryFieldControl);
      }

      private void NewEntryField_TextChanged(object sender, EventArgs e)
      {
         this.OnEntryFieldTextChanged(sender as EntryFieldControl);
      }

      private void EntryFieldGroupControl_Enter(object sender, EventArgs e)
      {
         // Only when this group is the last control in its parent, which with Dock Top is the
         // topmost; focus then goes to the panel's last control, the first entry field or, with no
         // fields, the first child group.
         if (this.Parent != null && this.Parent.Controls[this.Parent.Controls.Count - 1] == this)
         {
            // An empty panel leaves focus where it is.
            if(this.pnlControls.Controls.Count > 0)
            {
               this.pnlControls.Controls[this.pnlControls.Controls.Count - 1].Select();
               this.pnlControls.Controls[this.pnlControls.Controls.Count - 1].Focus();
            }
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
         this.grpCurrent = new System.Windows.Forms.GroupBox();
         this.pnlControls = new System.Windows.Forms.Panel();
         this.grpCurrent.SuspendLayout();
         this.SuspendLayout();
         //
         // grpCurrent
         //
         this.grpCurrent.AutoSize = true;
         this.grpCurrent.Controls.Add(this.pnlControls);
         this.grpCurrent.Dock = System.Windows.Forms.DockStyle.Fill;
         this.grpCurrent.Location = new System.Drawing.Point(0, 0);
         this.grpCurrent.Name = "grpCurrent";
         this.grpCurrent.Size = new System.Drawing.Size(263, 116);
         this.grpCurrent.TabIndex = 0;
         this.grpCurrent.TabStop = false;
         this.grpCurrent.Text = "Not Specified";
         this.grpCurrent.TextChanged += new System.EventHandler(this.grpCurrent_TextChanged);
         //
         // pnlControls
         //
         this.pnlControls.AutoScroll = true;
         this.pnlControls.AutoSize = true;
         this.pnlControls.Dock = System.Windows.Forms.DockStyle.Fill;
         this.pnlControls.Location = new System.Drawing.Point(3, 16);
         this.pnlControls.Name = "pnlControls";
         this.pnlControls.Size = new System.Drawing.Size(257, 97);
         this.pnlControls.TabIndex = 0;
         //
         // EntryFieldGroupControl
         //
         this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
         this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
         this.AutoSize = true;
         this.Controls.Add(this.grpCurrent);
         this.MinimumSize = new System.Drawing.Size(0, 20);
         this.Name = "EntryFieldGroupControl";
         this.Size = new System.Drawing.Size(263, 116);
         this.Enter += new System.EventHandler(this.EntryFieldGroupControl_Enter);
         this.grpCurrent.ResumeLayout(false);
         this.grpCurrent.PerformLayout();
         this.ResumeLayout(false);
         this.PerformLayout();
      }

      #endregion
   }
}
