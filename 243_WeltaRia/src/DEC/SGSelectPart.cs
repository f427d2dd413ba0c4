/*
 * A modal picker dialog. The constructor that takes a list and a Type builds a details ListView
 * with one column layout per kind of item, adds a row per list element and sets the window title.
 * Selecting a row stores its key text, either a part number or a numeric ID, and enables OK. OK or
 * a double-click closes with DialogResult.OK and parses the quantity box; the caller then reads
 * SelectedPartNumber, SelectedQuantity or SelectedPiece, which looks the stored key up again in
 * the same list. Header clicks re-sort through the column sorter, and the two comparer classes
 * order rows by image index, then by text, comparing all-digit strings as numbers.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using ZALDETIA.UserManagement;

namespace WeltaRia.DEC
{
    public class SGSelectPart : System.Windows.Forms.Form
    {
		private System.Windows.Forms.HelpProvider hpHelpProvider;
		
		/// <summary>
		/// Both constructors point the help provider at this compiled help file and topic path, so
		/// pressing F1 on the form opens that topic.
		/// </summary>
		private const string 		HELP_FILE_NAME 	= "CenterPoint.chm";
		private const string 		HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";

        private System.Windows.Forms.ListView listView1;
        private ListViewColumnSorter lvwColumnSorter;
        private System.Windows.Forms.ImageList imageList1;
        private System.ComponentModel.IContainer components;
        private string m_sSelected;				// Selected PartNumber
        private Type m_eType;					// Type of object to choose
		private int m_iQuantity;				// Number of parts returned with GetSelectedQuantity
		private System.Windows.Forms.TextBox tbQuantity;
		private System.Windows.Forms.Label lbQuantity;
		private System.Windows.Forms.Button btnOK;
		private System.Windows.Forms.Button btnCancel;
		/// <summary>
		/// The list passed to the constructor, kept so SelectedPiece can map the stored key back to
		/// the element it came from.
		/// </summary>
		private ArrayList			m_alPieces;

        /// <summary>
        /// Builds only the controls and help: no columns, rows, type or list are set, so m_alPieces
        /// stays null and SelectedPiece has no list to search.
        /// </summary>
        public SGSelectPart()
        {
            InitializeComponent();

			// Setup Help
			hpHelpProvider = new HelpProvider();			
			HelpButton = true;
			hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
			hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
			hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
			hpHelpProvider.SetShowHelp(this, true);
        }

        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose( bool disposing )
        {
            // components owns the image list created in InitializeComponent, so disposing it also
            // releases the images added for each row.
            if( disposing )
            {
                if (components != null) 
                {
                    components.Dispose();
                }
            }
            base.Dispose( disposing );
        }

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SGSelectPart));
			this.listView1 = new System.Windows.Forms.ListView();
			this.imageList1 = new System.Windows.Forms.ImageList(this.components);
			this.btnOK = new System.Windows.Forms.Button();
			this.btnCancel = new System.Windows.Forms.Button();
			this.tbQuantity = new System.Windows.Forms.TextBox();
			this.lbQuantity = new System.Windows.Forms.Label();
			this.SuspendLayout();
			// 
			// listView1
			// 
			this.listView1.AllowColumnReorder = true;
			resources.ApplyResources(this.listView1, "listView1");
			this.listView1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.listView1.FullRowSelect = true;
			this.listView1.HideSelection = false;
			this.listView1.MultiSelect = false;
			this.listView1.Name = "listView1";
			this.listView1.SmallImageList = this.imageList1;
			this.listView1.Sorting = System.Windows.Forms.SortOrder.Ascending;
			this.listView1.UseCompatibleStateImageBehavior = false;
			this.listView1.View = System.Windows.Forms.View.Details;
			this.listView1.ColumnClick += new System.Windows.Forms.ColumnClickEventHandler(this.listView1_ColumnClick);
			this.listView1.SelectedIndexChanged += new System.EventHandler(this.listView1_SelectedIndexChanged);
			this.listView1.DoubleClick += new System.EventHandler(this.listView1_DoubleClick);
			// 
			// imageList1
			// 
			this.imageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth16Bit;
			resources.ApplyResources(this.imageList1, "imageList1");
			this.imageList1.TransparentColor = System.Drawing.Color.Transparent;
			// 
			// btnOK
			// 
			resources.ApplyResources(this.btnOK, "btnOK");
			this.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK;
			this.btnOK.Name = "btnOK";
			this.btnOK.Click += new System.EventHandler(this.buttonOK_Click);
			// 
			// btnCancel
			// 
			resources.ApplyResources(this.btnCancel, "btnCancel");
			this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.btnCancel.Name = "btnCancel";
			this.btnCancel.Click += new System.EventHandler(this.buttonCancel_Click);
			// 
			// tbQuantity
			// 
			resources.ApplyResources(this.tbQuantity, "tbQuantity");
			this.tbQuantity.Name = "tbQuantity";
			// 
			// lbQuantity
			// 
			resources.ApplyResources(this.lbQuantity, "lbQuantity");
			this.lbQuantity.Name = "lbQuantity";
			// 
			// SGSelectPart
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ControlBox = false;
			this.Controls.Add(this.lbQuantity);
			this.Controls.Add(this.tbQuantity);
			this.Controls.Add(this.btnCancel);
			this.Controls.Add(this.btnOK);
			this.Controls.Add(this.listView1);
			this.Name = "SGSelectPart";
			this.ResumeLayout(false);
			this.PerformLayout();

		}

        /// <summary>
        /// Builds the dialog for one kind of item. Each element of alPieces must be castable to the
        /// class named in that kind's loop, for example Backer for Type.Backer; the foreach casts
        /// every element, and one of another class throws InvalidCastException out of the
        /// constructor.
        /// </summary>
        public SGSelectPart(ArrayList alPieces, Type type)
        {
			InitializeComponent();

			// Setup Help
			hpHelpProvider = new HelpProvider();			
			HelpButton = true;
			hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
			hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
			hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
			hpHelpProvider.SetShowHelp(this, true);

            m_eType = type;
			m_alPieces = alPieces;
            m_sSelected = "";
            // OK stays disabled until the selection handler stores a key, so OK cannot be pressed
            // before a row is chosen.
            btnOK.Enabled = false;

            lvwColumnSorter = new ListViewColumnSorter();
            // Installing the sorter here lets listView1.Sort() in the column-click handler order
            // rows by the sorter's current column and direction.
            this.listView1.ListViewItemSorter = this.lvwColumnSorter;

            ArrayList alColumns = new ArrayList();
            ColumnHeader columnheader;

            switch(type)
            {
                case Type.Backer:
                    // Backer rows still get an image index below, but with SmallImageList cleared
                    // no icon is drawn.
                    listView1.SmallImageList = null;
					this.Text = "Choose a Backer";
                    alColumns.Add("Part Number");
                    alColumns.Add("Part Name");
                    alColumns.Add("Type");
                    alColumns.Add("Thickness");
                    alColumns.Add("Description");
                    // Headers are added in the same order as the sub-item strings below, so column
                    // n shows the n-th string of each row.
                    foreach (String s in alColumns)
                    {
                        columnheader = new ColumnHeader();
                        columnheader.Text = s;
                        listView1.Columns.Add(columnheader);
                    }
                    foreach (Backer backer in alPieces)
                    {
                        ListViewItem listViewItem = new ListViewItem(new string[] {
                            backer.PartNumber, 
                            backer.PartName,
                            backer.Type,
                            backer.Thickness.ToString(),
                            backer.Description
                        }, imageList1.Images.Count - 1);
                        listView1.Items.Add(listViewItem);
                    }
                    break;
                case Type.Spacer:
                    listView1.SmallImageList = null;
                    this.Text = "Choose a Spacer";
                    alColumns.Add("Part Number");
                    alColumns.Add("Part Name");
                    alColumns.Add("Type");
                    alColumns.Add("ChannelType");
                    alColumns.Add("Width");
                    alColumns.Add("Thickness");
                    alColumns.Add("Description");
                    foreach (String s in alColumns)
                    {
                        columnheader = new ColumnHeader();
                        columnheader.Text = s;
                        listView1.Columns.Add(columnheader);
                    }
                    foreach (Spacer spacer in alPieces)
                    {
                        ListViewItem listViewItem = new ListViewItem(new string[] {
                            spacer.PartNumber, 
                            spacer.PartName,
                            spacer.Type,
                            spacer.ChannelType, 
                            spacer.WidthInch,
                            spacer.Thickness,
                            spacer.Description
                        });
                        listView1.Items.Add(listViewItem);
                    }
                    break;
				case Type.Box:
					listView1.SmallImageList = null;
					this.Text = "Choose a " + SGHelper.sBoxChannel;
					alColumns.Add("Part Number");
					alColumns.Add("Part Name");
					alColumns.Add("Type");
					alColumns.Add("Width");
					alColumns.Add("Material");
					alColumns.Add("Heartline Offset");
					alColumns.Add("Description");
					foreach (String s in alColumns)
					{
						columnheader = new ColumnHeader();
						columnheader.Text = s;
						listView1.Columns.Add(columnheader);
					}
					foreach (Box box in alPieces)
					{
						ListViewItem listViewItem = new ListViewItem(new string[] {
							box.PartNumber,
							box.PartName,
							box.Type,
							box.WidthInch,
							box.Material,
							box.HeartlineInch, 
							box.Description
						});
						listView1.Items.Add(listViewItem);
					}
					break;
				case Type.Caming:
					listView1.SmallImageList = null;
					this.Text = "Choose a Caming";
					alColumns.Add("Part Number");
					alColumns.Add("Part Name");
					alColumns.Add("Width");
					alColumns.Add("Material");
					alColumns.Add("Heartline Offset");
					alColumns.Add("Description");
					foreach (String s in alColumns)
					{
						columnheader = new ColumnHeader();
						columnheader.Text = s;
						listView1.Columns.Add(columnheader);
					}
					foreach (Caming box in alPieces)
					{
						ListViewItem listViewItem = new ListViewItem(new string[] {
							box.PartNumber,
							box.PartName,
							box.WidthInch,
							box.Material,
							box.HeartlineInch, 
							box.Description
						});
						listView1.Items.Add(listViewItem);
					}
					break;
				case Type.GrooveType:
					listView1.SmallImageList = null;
					this.Text = "Choose a Groove Type";
					alColumns.Add("ID");
					alColumns.Add("Name");
					alColumns.Add("Description");
					foreach (String s in alColumns)
					{
						columnheader = new ColumnHeader();
						columnheader.Text = s;
						listView1.Columns.Add(columnheader);
					}
					// ID is turned into text for column 0, and SelectedPiece later turns that text
					// back into an int with int.Parse to find the element again.
					foreach (AGroove groove in alPieces)
					{
						ListViewItem listViewItem = new ListViewItem(new string[] {
							groove.ID.ToString(), groove.Name, groove.Description});
						listView1.Items.Add(listViewItem);
					}
					break;
				case Type.MetalMaterial:
					listView1.SmallImageList = null;
					this.Text = "Choose a Metal Material";
					alColumns.Add("ID");
					alColumns.Add("Name");
					alColumns.Add("Description");
					foreach (String s in alColumns)
					{
						columnheader = new ColumnHeader();
						columnheader.Text = s;
						listView1.Columns.Add(columnheader);
					}
					foreach (AMetalMaterial mm in alPieces)
					{
						ListViewItem listViewItem = new ListViewItem(new string[] {
							mm.ID.ToString(), mm.Name, mm.Description});
						listView1.Items.Add(listViewItem);
					}
					break;
                case Type.StainedGlass:
					this.Text = "Choose a Glass Type";

					columnheader = new ColumnHeader();
					columnheader.Text = "Part";
					listView1.Columns.Add(columnheader);
					columnheader = new ColumnHeader();
					columnheader.Text = "Description";
					listView1.Columns.Add(columnheader);
					columnheader = new ColumnHeader();
					columnheader.Text = "Color";
					listView1.Columns.Add(columnheader);
					columnheader = new ColumnHeader();
					columnheader.Text = "Texture";
					listView1.Columns.Add(columnheader);
					columnheader = new ColumnHeader();
					columnheader.Text = "Can Bevel";
					listView1.Columns.Add(columnheader);
					columnheader = new ColumnHeader();
					columnheader.Text = "Has Grain";
					listView1.Columns.Add(columnheader);
                    foreach (SGPiece sgpiece in alPieces)
                    {
						// An image is appended only when the piece has one, and the row takes
						// index Count - 1, the last image in the list at that moment: if piece A
						// has an image and the next piece B has none, B's row shows A's image;
						// with an empty image list the index is -1 and no icon shows.
						if (((ASGPiece)sgpiece).Image != null) imageList1.Images.Add(((ASGPiece)sgpiece).Image);
                        ListViewItem listViewItem = new ListViewItem(new string[] {
							((ASGPiece)sgpiece).PartNumber, 
							((ASGPiece)sgpiece).Description, 
							((ASGPiece)sgpiece).Color,
							((ASGPiece)sgpiece).Texture,
							((ASGPiece)sgpiece).CanBevel.ToString(),
							((ASGPiece)sgpiece).HasGrain.ToString(),
						}, imageList1.Images.Count - 1);
                        listView1.Items.Add(listViewItem);
                    }

					break;
				case Type.Cluster:
					this.Text = "Choose a component";
					// Only this kind makes the quantity box and label visible, yet the OK handlers
					// parse tbQuantity for every kind.
					tbQuantity.Visible = true;
					lbQuantity.Visible = true;
					columnheader = new ColumnHeader();
					columnheader.Text = "Name";
					listView1.Columns.Add(columnheader);
					columnheader = new ColumnHeader();
					columnheader.Text = "PartNumber";
					listView1.Columns.Add(columnheader);
					columnheader = new ColumnHeader();
					columnheader.Text = "Has Bevel";
					listView1.Columns.Add(columnheader);
					columnheader = new ColumnHeader();
					columnheader.Text = "Description";
					listView1.Columns.Add(columnheader);
					// Each element is cast to both AClusterPiece and ASGPart below, so it has to
					// be an instance of both.
					foreach (ClusterPiece clusterpiece in alPieces)
					{
						if (((AClusterPiece)clusterpiece).Image != null) imageList1.Images.Add(((AClusterPiece)clusterpiece).Image);
						ListViewItem listViewItem = new ListViewItem(new string[] {
							((ASGPart)clusterpiece).Name, 
							((ASGPart)clusterpiece).PartNumber, 
							((AClusterPiece)clusterpiece).HasBevel.ToString(),
							((ASGPart)clusterpiece).Description,
						}, imageList1.Images.Count - 1);
						listView1.Items.Add(listViewItem);
					}

					break;
				case Type.Configuration:
					this.Text = "Choose a Configuration";
					alColumns.Add("ID");
					alColumns.Add("Family");
					alColumns.Add("Width");
					alColumns.Add("Height");
					alColumns.Add("Dim1");
					alColumns.Add("Dim2");
					alColumns.Add("Description");
					foreach (String s in alColumns)
					{
						columnheader = new ColumnHeader();
						columnheader.Text = s;
						listView1.Columns.Add(columnheader);
					}
					foreach (SGConfiguration sgc in alPieces)
					{
						// Images are indexed the same way as in the glass case, so a configuration
						// without an image reuses the last image added.
						if (sgc.Image != null) imageList1.Images.Add(sgc.Image);
						ListViewItem listViewItem = new ListViewItem(new string[] {
							sgc.ID.ToString(),
							sgc.Family,
							sgc.Width.ToString(),
							sgc.Height.ToString(),
							sgc.Dimension1.ToString(),
							sgc.Dimension2.ToString(),
							sgc.Description}, imageList1.Images.Count - 1);
						listView1.Items.Add(listViewItem);
					}
					break;
            }

			// Size the columns to fit contents (either the item contents or the header text)
            foreach (ColumnHeader column in this.listView1.Columns)
            {
                column.Width = -2;
            }

			// This helps show the sort key column
			listView1.Refresh();
        }

		/// <summary>
		/// The chosen row's key text: the part number, or the ID as text for Configuration,
		/// GrooveType and MetalMaterial; empty until a row is selected.
		/// </summary>
		public string SelectedPartNumber {
			get {
				return m_sSelected;
			}
		}

		/// <summary>
		/// Set only when the dialog closes through OK or a double-click; it stays 0 after Cancel.
		/// </summary>
		public int SelectedQuantity {
			get {
				return m_iQuantity;
			}
		}

		/// <summary>
		/// Finds the list element whose key equals the stored text; the first match wins if keys
		/// repeat, and null comes back when nothing matches. For the three ID kinds the text goes
		/// through int.Parse, so "42" matches the element whose ID is 42, while empty text (no row
		/// selected) throws FormatException; read this only after a row was chosen.
		/// </summary>
		public object SelectedPiece {

			get {
				switch(m_eType)
				{
					case Type.Configuration:
						foreach (SGConfiguration sgc in m_alPieces) {
							if (sgc.ID.Equals(int.Parse(m_sSelected))) return sgc;
						}
						break;
					case Type.GrooveType:
                        foreach (AGroove grooveType in m_alPieces) {
							if (grooveType.ID.Equals(int.Parse(m_sSelected))) return grooveType;
						}
						break;
					case Type.MetalMaterial:
                        foreach (AMetalMaterial metalMaterial in m_alPieces) {
							if (metalMaterial.ID.Equals(int.Parse(m_sSelected))) return metalMaterial;
						}
						break;
					default:
						// Every other kind is matched by exact, case-sensitive PartNumber; this
						// works for Cluster because the selection handler stored column 1, the
						// part number, not column 0, the name.
						foreach (ASGPart part in m_alPieces) {
							if (part.PartNumber.Equals(m_sSelected)) return part;
						}
						break;
				}
			return null;
			}
		}

        /// <summary>
        /// The sorter keeps its column and order between clicks: clicking column 2 twice sorts it
        /// ascending, then descending, and a later click on column 0 starts again at ascending.
        /// </summary>
        private void listView1_ColumnClick(object sender, System.Windows.Forms.ColumnClickEventArgs e)
        {
            // Determine if clicked column is already the column that is being sorted.
            if (e.Column == this.lvwColumnSorter.SortColumn)
            {
                // Reverse the current sort direction for this column.
                if (this.lvwColumnSorter.Order == System.Windows.Forms.SortOrder.Ascending)
                {
                    this.lvwColumnSorter.Order = System.Windows.Forms.SortOrder.Descending;
                }
                else
                {
                    this.lvwColumnSorter.Order = System.Windows.Forms.SortOrder.Ascending;
                }
            }
            else
            {
                // Set the column number that is to be sorted; default to ascending.
                this.lvwColumnSorter.SortColumn = e.Column;
                this.lvwColumnSorter.Order = System.Windows.Forms.SortOrder.Ascending;
            }

            // Perform the sort with these new sort options.
            this.listView1.Sort();
        }

		private void listView1_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			// MultiSelect is off, so this collection holds at most one item, and the last one is
			// taken.
			ListView.SelectedListViewItemCollection col = listView1.SelectedItems;
			try
			{
				// When the selection is cleared the collection is empty and the indexer throws;
				// the catch then leaves m_sSelected and the OK button as they were, so the
				// previous choice stays in effect.
				ListViewItem lvi = col[col.Count - 1];
				switch(m_eType)
				{
					case Type.Configuration:
					case Type.MetalMaterial:
					case Type.GrooveType:
					case Type.StainedGlass:
					case Type.Caming:
					case Type.Backer:
					case Type.Spacer:
					case Type.Box:
						m_sSelected = lvi.SubItems[0].Text;
						btnOK.Enabled = true;
						break;
					case Type.Cluster:
						m_sSelected = lvi.SubItems[1].Text; //Part number is in second place
						btnOK.Enabled = true;
						break;
				}
			}
			catch
			{		// Allow to fail silently
			}
		}

		private void listView1_DoubleClick(object sender, System.EventArgs e)
		{
			DialogResult = DialogResult.OK;
			// Text that does not parse as an int, such as an empty box or "two", becomes 1; any
			// parsed value, including 0 or a negative number, is kept as typed.
			if (!int.TryParse(this.tbQuantity.Text, out m_iQuantity)) m_iQuantity = 1;
			Close();
		}

		private void buttonOK_Click(object sender, System.EventArgs e)
		{
			DialogResult = DialogResult.OK;
			// Same steps as the double-click handler, so both ways of confirming give the same
			// quantity.
			if (!int.TryParse(this.tbQuantity.Text, out m_iQuantity)) m_iQuantity = 1;
			Close();
		}

		private void buttonCancel_Click(object sender, System.EventArgs e)
		{
			// m_sSelected keeps any row clicked before Cancel, so only DialogResult tells a cancel
			// apart from a real choice.
			DialogResult = DialogResult.Cancel;
			Close();
		}

		/// <summary>
		/// Every switch in this class has a branch for each of these nine kinds; a kind added here
		/// would get no columns, no rows and no stored key from the selection handler.
		/// </summary>
		public enum Type { Backer, Spacer, Box, Caming, GrooveType, MetalMaterial, StainedGlass, Cluster, Configuration } // What will we be choosing?

    }
    /// <summary>
    /// Custom comparer combining ListView's ImageIndex and Text properties
    /// </summary>
    public class ImageTextComparer : IComparer
    {
        /// <summary>
        /// Typed as NumberCaseInsensitiveComparer rather than IComparer, so the call in Compare
        /// binds to that class's own Compare with its numeric handling.
        /// </summary>
        private NumberCaseInsensitiveComparer ObjectCompare;

        public ImageTextComparer()
        {
            this.ObjectCompare = new NumberCaseInsensitiveComparer();
        }

        /// <summary>
        /// Orders ListViewItems by ImageIndex first, then by Text, and both arguments must be
        /// ListViewItems or the casts throw. Example: indexes 0 and 2 give -1 without looking at
        /// the text, rows with no image (index -1) come first, and equal indexes with texts "9" and
        /// "10" give a negative result from the numeric compare.
        /// </summary>
        public int Compare(object x, object y)
        {
            int X, Y;

            ListViewItem xLVI = (System.Windows.Forms.ListViewItem) x;
            X = xLVI.ImageIndex;
            ListViewItem yLVI = (System.Windows.Forms.ListViewItem) y;
            Y = yLVI.ImageIndex;

            if (X < Y)
            {
                return -1;
            }
            else if (X == Y)
            {
                return ObjectCompare.Compare(xLVI.Text, yLVI.Text); ;
            }
            else
            {
                return 1;
            }
        }
    }
	/// A Comparer that sorts by strings that are entirely numeric as per their numerical values.
	/// Inherits CaseInsensitiveComparer.
	public class NumberCaseInsensitiveComparer : CaseInsensitiveComparer
	{
		public NumberCaseInsensitiveComparer()
    
		{
		}

		public int Compare(Object x, Object y)
		{
			// When both strings are all digits and fit in a long they compare as integers: "9"
			// comes before "10", where plain text order puts "10" first.
			long lX, lY;
			// IsWholeNumber admits only plain digits, so "-5", "+5" or " 5" compare as text even
			// though long.TryParse would accept them. An empty string passes IsWholeNumber but
			// fails TryParse, and a digit string too long for a long also falls back to text, as
			// does any pair where one side is not a string.
			if (x is string && IsWholeNumber((string)x) && long.TryParse((string)x, out lX) &&
				y is string && IsWholeNumber((string)y) && long.TryParse((string)y, out lY))
				return base.Compare(lX, lY);
			else
				return base.Compare(x, y);
		}

		/// <summary>
		/// True when no character outside 0-9 occurs, which also holds for the empty string.
		/// </summary>
		private bool IsWholeNumber(string strNumber) 
		{
			Regex objNotWholePattern = new Regex("[^0-9]");
			return !objNotWholePattern.IsMatch(strNumber);
		}
	}
}
