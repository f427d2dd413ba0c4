namespace WeltaRiaEditor.ProductGroups
{
    partial class frmCombinationProductGroupLinks
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmCombinationProductGroupLinks));
            this.tvwPKObjects = new System.Windows.Forms.TreeView();
            this.lblPKObjects = new System.Windows.Forms.Label();
            this.btnAddFromTree = new System.Windows.Forms.Button();
            this.btnRemoveFromQueue = new System.Windows.Forms.Button();
            this.lvwSelectedItems = new System.Windows.Forms.ListView();
            this.lblSelectedItems = new System.Windows.Forms.Label();
            this.lblProductGroups = new System.Windows.Forms.Label();
            this.lvwProductGroups = new System.Windows.Forms.ListView();
            this.lblLinkedItems = new System.Windows.Forms.Label();
            this.btnCreateLinks = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnAccept = new System.Windows.Forms.Button();
            this.btnRemoveFromLinkedObjects = new System.Windows.Forms.Button();
            this.tvwLinkedItems = new System.Windows.Forms.TreeView();
            this.SuspendLayout();
            // 
            // tvwPKObjects
            // 
            this.tvwPKObjects.Location = new System.Drawing.Point(2, 21);
            this.tvwPKObjects.Name = "tvwPKObjects";
            this.tvwPKObjects.Size = new System.Drawing.Size(409, 305);
            this.tvwPKObjects.TabIndex = 1;
            this.tvwPKObjects.AfterExpand += new System.Windows.Forms.TreeViewEventHandler(this.tvwPKObjects_AfterExpand);
            // 
            // lblPKObjects
            // 
            this.lblPKObjects.AutoSize = true;
            this.lblPKObjects.Location = new System.Drawing.Point(2, 5);
            this.lblPKObjects.Name = "lblPKObjects";
            this.lblPKObjects.Size = new System.Drawing.Size(63, 13);
            this.lblPKObjects.TabIndex = 0;
            this.lblPKObjects.Text = "PK Objects:";
            // 
            // btnAddFromTree
            // 
            this.btnAddFromTree.Location = new System.Drawing.Point(417, 54);
            this.btnAddFromTree.Name = "btnAddFromTree";
            this.btnAddFromTree.Size = new System.Drawing.Size(22, 23);
            this.btnAddFromTree.TabIndex = 2;
            this.btnAddFromTree.Text = ">";
            this.btnAddFromTree.UseVisualStyleBackColor = true;
            this.btnAddFromTree.Click += new System.EventHandler(this.btnAddFromTree_Click);
            // 
            // btnRemoveFromQueue
            // 
            this.btnRemoveFromQueue.Location = new System.Drawing.Point(417, 83);
            this.btnRemoveFromQueue.Name = "btnRemoveFromQueue";
            this.btnRemoveFromQueue.Size = new System.Drawing.Size(22, 23);
            this.btnRemoveFromQueue.TabIndex = 3;
            this.btnRemoveFromQueue.Text = "<";
            this.btnRemoveFromQueue.UseVisualStyleBackColor = true;
            this.btnRemoveFromQueue.Click += new System.EventHandler(this.btnRemoveFromQueue_Click);
            // 
            // lvwSelectedItems
            // 
            this.lvwSelectedItems.CheckBoxes = true;
            this.lvwSelectedItems.Location = new System.Drawing.Point(445, 21);
            this.lvwSelectedItems.Name = "lvwSelectedItems";
            this.lvwSelectedItems.Size = new System.Drawing.Size(409, 143);
            this.lvwSelectedItems.TabIndex = 5;
            this.lvwSelectedItems.UseCompatibleStateImageBehavior = false;
            this.lvwSelectedItems.View = System.Windows.Forms.View.List;
            // 
            // lblSelectedItems
            // 
            this.lblSelectedItems.AutoSize = true;
            this.lblSelectedItems.Location = new System.Drawing.Point(445, 5);
            this.lblSelectedItems.Name = "lblSelectedItems";
            this.lblSelectedItems.Size = new System.Drawing.Size(79, 13);
            this.lblSelectedItems.TabIndex = 4;
            this.lblSelectedItems.Text = "Selected items:";
            // 
            // lblProductGroups
            // 
            this.lblProductGroups.AutoSize = true;
            this.lblProductGroups.Location = new System.Drawing.Point(445, 167);
            this.lblProductGroups.Name = "lblProductGroups";
            this.lblProductGroups.Size = new System.Drawing.Size(82, 13);
            this.lblProductGroups.TabIndex = 6;
            this.lblProductGroups.Text = "Product groups:";
            // 
            // lvwProductGroups
            // 
            this.lvwProductGroups.CheckBoxes = true;
            this.lvwProductGroups.Location = new System.Drawing.Point(445, 183);
            this.lvwProductGroups.Name = "lvwProductGroups";
            this.lvwProductGroups.Size = new System.Drawing.Size(409, 143);
            this.lvwProductGroups.TabIndex = 7;
            this.lvwProductGroups.UseCompatibleStateImageBehavior = false;
            this.lvwProductGroups.View = System.Windows.Forms.View.List;
            // 
            // lblLinkedItems
            // 
            this.lblLinkedItems.AutoSize = true;
            this.lblLinkedItems.Location = new System.Drawing.Point(2, 343);
            this.lblLinkedItems.Name = "lblLinkedItems";
            this.lblLinkedItems.Size = new System.Drawing.Size(69, 13);
            this.lblLinkedItems.TabIndex = 9;
            this.lblLinkedItems.Text = "Linked items:";
            // 
            // btnCreateLinks
            // 
            this.btnCreateLinks.Location = new System.Drawing.Point(779, 332);
            this.btnCreateLinks.Name = "btnCreateLinks";
            this.btnCreateLinks.Size = new System.Drawing.Size(75, 23);
            this.btnCreateLinks.TabIndex = 8;
            this.btnCreateLinks.Text = "Create &Links";
            this.btnCreateLinks.UseVisualStyleBackColor = true;
            this.btnCreateLinks.Click += new System.EventHandler(this.btnCreateLinks_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.Location = new System.Drawing.Point(778, 632);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 23);
            this.btnCancel.TabIndex = 13;
            this.btnCancel.Text = "&Cancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // btnAccept
            // 
            this.btnAccept.Location = new System.Drawing.Point(697, 632);
            this.btnAccept.Name = "btnAccept";
            this.btnAccept.Size = new System.Drawing.Size(75, 23);
            this.btnAccept.TabIndex = 12;
            this.btnAccept.Text = "&Accept";
            this.btnAccept.UseVisualStyleBackColor = true;
            this.btnAccept.Click += new System.EventHandler(this.btnAccept_Click);
            // 
            // btnRemoveFromLinkedObjects
            // 
            this.btnRemoveFromLinkedObjects.Location = new System.Drawing.Point(2, 632);
            this.btnRemoveFromLinkedObjects.Name = "btnRemoveFromLinkedObjects";
            this.btnRemoveFromLinkedObjects.Size = new System.Drawing.Size(75, 23);
            this.btnRemoveFromLinkedObjects.TabIndex = 11;
            this.btnRemoveFromLinkedObjects.Text = "&Remove";
            this.btnRemoveFromLinkedObjects.UseVisualStyleBackColor = true;
            this.btnRemoveFromLinkedObjects.Click += new System.EventHandler(this.btnRemoveFromLinkedObjects_Click);
            // 
            // tvwLinkedItems
            // 
            this.tvwLinkedItems.Location = new System.Drawing.Point(2, 359);
            this.tvwLinkedItems.Name = "tvwLinkedItems";
            this.tvwLinkedItems.Size = new System.Drawing.Size(852, 267);
            this.tvwLinkedItems.TabIndex = 14;
            this.tvwLinkedItems.AfterExpand += new System.Windows.Forms.TreeViewEventHandler(this.tvwLinkedItems_AfterExpand);
            // 
            // frmCombinationProductGroupLinks
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(858, 667);
            this.Controls.Add(this.tvwLinkedItems);
            this.Controls.Add(this.btnRemoveFromLinkedObjects);
            this.Controls.Add(this.btnAccept);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnCreateLinks);
            this.Controls.Add(this.lblLinkedItems);
            this.Controls.Add(this.lblProductGroups);
            this.Controls.Add(this.lvwProductGroups);
            this.Controls.Add(this.lblSelectedItems);
            this.Controls.Add(this.lvwSelectedItems);
            this.Controls.Add(this.btnRemoveFromQueue);
            this.Controls.Add(this.btnAddFromTree);
            this.Controls.Add(this.lblPKObjects);
            this.Controls.Add(this.tvwPKObjects);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmCombinationProductGroupLinks";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Product Group Combination Links";
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.TreeView tvwPKObjects;
        private System.Windows.Forms.Label lblPKObjects;
        private System.Windows.Forms.Button btnAddFromTree;
        private System.Windows.Forms.Button btnRemoveFromQueue;
        private System.Windows.Forms.ListView lvwSelectedItems;
        private System.Windows.Forms.Label lblSelectedItems;
        private System.Windows.Forms.Label lblProductGroups;
        private System.Windows.Forms.ListView lvwProductGroups;
        private System.Windows.Forms.Label lblLinkedItems;
        private System.Windows.Forms.Button btnCreateLinks;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Button btnAccept;
        private System.Windows.Forms.Button btnRemoveFromLinkedObjects;
        private System.Windows.Forms.TreeView tvwLinkedItems;
    }
}
