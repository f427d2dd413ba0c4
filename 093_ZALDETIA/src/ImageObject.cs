/*
 * Defines a borderless picture control that can remember an owning Cell, plus a non-generic list
 * of such controls. The control outlines itself with a single border while a mouse button is held
 * on it, and it paints its Image stretched over its whole client area. The list wraps an
 * ArrayList. Its typed members check indices and nulls, while the explicit IList members
 * type-check or cast the objects they receive. Adding through the IList interface also raises
 * InnerStyleChanged.
 */
#region Using Directives

using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.Windows.Forms;
using System.ComponentModel;

#endregion
namespace ZALDETIA
{
	/// <summary>
	/// Summary description for ImageObject.
	/// </summary>
	public class ImageObject : PictureBox
	{
        /// <summary>
        /// Owning cell, held for callers; nothing in this class reads it.
        /// </summary>
        private Cell parentCell;
		public ImageObject()
		{      
            this.Visible = true;
			this.BorderStyle=BorderStyle.None;
		}
        public Cell ParentCell
        {
            get
            {
                return parentCell;
            }
            set
            {
                // Assigns only when the value differs, and no other side effect follows, so
                // setting the same cell again does nothing.
                if (parentCell != value)
                {
                    parentCell = value;
                }
            }
        }
		protected override void OnMouseDown(System.Windows.Forms.MouseEventArgs e)
		{
			base.OnMouseDown (e);
            // The border is shown only while the button is down; OnMouseUp removes it again.
            this.BorderStyle = BorderStyle.FixedSingle;
		}

		protected override void OnMouseUp(System.Windows.Forms.MouseEventArgs e)
		{
            base.OnMouseUp(e);
            this.BorderStyle = BorderStyle.None;
		}

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            if (Image != null)
            {
                // Draws after the base paint and scales the image to fill ClientRectangle whatever
                // its aspect ratio, e.g. a 100x100 image in a 50x25 control is squashed to 50x25.
                e.Graphics.DrawImage(this.Image, this.ClientRectangle);
            }
        }

		private void InitializeComponent()
		{
            ((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
            this.SuspendLayout();
            // 
            // ImageObject
            // 
            ((System.ComponentModel.ISupportInitialize)(this)).EndInit();
            this.ResumeLayout(false);

		}
	}

	/// <summary>
	/// Summary description for ImageObjectCollection.
	/// </summary>
	public class ImageObjectCollection : System.Collections.IList
	{
		/// <summary>
		/// Backing store that every member delegates to, so order is insertion order and duplicate
		/// entries are allowed.
		/// </summary>
		private System.Collections.ArrayList items;

		/// <summary>
		/// Raised with EventArgs.Empty rather than the incoming arguments; only the interface Add
		/// path triggers it.
		/// </summary>
		public event System.EventHandler InnerStyleChanged;

		public ImageObjectCollection()
		{
			items = new System.Collections.ArrayList();
		}

		public ImageObject this[int index]
		{
			get
			{
				// Valid indices are 0 to Count-1, so an empty collection rejects every index.
				if (index < 0 || index >= items.Count)
					throw new System.ArgumentOutOfRangeException("Invalid Argumnet {0}: {1}", "index", index.ToString());

				return (ImageObject) items[index];
					
			}
		}

		#region IList Implement

		object System.Collections.IList.this[int index]
		{
			get
			{
				return this[index];
			}
			set
			{
				// The cast throws InvalidCastException for anything that is not an ImageObject;
				// the setter leaves the range check to ArrayList.
				items[index] = (ImageObject) value;
			}
		}

		public int Add(ImageObject item)
		{
			return items.Add(item);
		}

		public System.Collections.IEnumerator GetEnumerator()
		{
			return items.GetEnumerator();
		}

		public void RemoveAt(int index)
		{
			if (index < 0 || index >= items.Count)
				throw new System.ArgumentOutOfRangeException("Invalid Argumnet {0}: {1}", "index", index.ToString());

			items.RemoveAt(index);
		}

		public void Remove(object item)
		{
			// Finds the first equal entry; an item that is absent is ignored rather than reported.
			int index = items.IndexOf(item,0);
			if (index!=-1)
			{
				RemoveAt(index);
			}
		}

		public void Insert(int index, object item)
		{
			if (item==null)
				throw new System.ArgumentNullException(string.Format("Invalid Argument {0}: {1}", "value", "null"));
			// The index must name an existing slot, so Count is rejected and Insert cannot append;
			// Add covers that case.
			if (index < 0 || index >= items.Count)
				throw new System.ArgumentOutOfRangeException("Invalid Argumnet {0}: {1}", "index", index.ToString());

			items.Insert(index,item);
		}

		public int IndexOf(object item)
		{
			if (item==null)
				throw new System.ArgumentNullException(string.Format("Invalid Argument {0}: {1}", "value", "null"));

			// Null throws instead of returning -1, so Contains(null) throws too.
			return items.IndexOf(item,0);
		}

		public void Clear()
		{
			items.Clear();
		}

		public bool Contains(object item)
		{
			return (IndexOf(item) !=-1);
		}

		void System.Collections.ICollection.CopyTo(System.Array dest, int index)
		{
			int cnt = this.items.Count;
			// Writes element by element into dest[index+i]; dest must have room for Count items
			// starting at index.
			for (int i=0;i<cnt;i++)
				dest.SetValue(this.items[i],i+index);
		}
		
		[System.ComponentModel.Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public int Count
		{
			get
			{
				return items.Count;
			}
		}

		#endregion IList Implement

		#region ICollection Implement
		public void CopyTo(Array array, int index)
		{
			items.CopyTo(array,index);
		}

		[System.ComponentModel.Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public bool IsSynchronized
		{
			get
			{
				return false;
			}
		}

		[System.ComponentModel.Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public object SyncRoot
		{
			get
			{
				return this;
			}
		}

		bool System.Collections.IList. IsFixedSize
		{
			get
			{
				return false;
			}
		}

		bool System.Collections.IList. IsReadOnly
		{
			get
			{
				return false;
			}
		}

		int System.Collections.IList.Add(object item)
		{
			if (item==null)
				throw new ArgumentNullException("item");
			if (!(item is ImageObject))
				throw new ArgumentException("item must be a ImageObject");

			// Delegates to the typed Add and then notifies InnerStyleChanged listeners; calling
			// the typed Add directly raises nothing.
			int i =	this.Add((ImageObject)item);

			this.OnStyleChanged(System.EventArgs.Empty);
			return i;
		}

		void System.Collections.IList.Clear()
		{
			this.Clear();
		}

		bool System.Collections.IList.Contains(object item)
		{
			// A non-ImageObject becomes null through the 'as' cast and reaches IndexOf as null,
			// which throws ArgumentNullException.
			return this.Contains(item as ImageObject);
		}

		int System.Collections.IList.IndexOf(object item)
		{
			if (item==null)
				throw new ArgumentNullException("item");
			if (!(item is ImageObject))
				throw new ArgumentException("item must be a ImageObject");

			return this.IndexOf((ImageObject)item);
		}

		void System.Collections.IList.Insert(int index, object item)
		{
			if (item==null)
				throw new ArgumentNullException("item");
			if (!(item is ImageObject))
				throw new ArgumentException("item must be a ImageObject");

			this.Insert(index,(ImageObject)item);			
		}

		void System.Collections.IList.Remove(object item)
		{
			if (item==null)
				throw new ArgumentNullException("item");
			if (!(item is ImageObject))
				throw new ArgumentException("item must be a ImageObject");

			this.Remove((ImageObject)item);			
		}

		void System.Collections.IList.RemoveAt(int index)
		{
			this.RemoveAt(index);
		}

		#endregion ICollection Implement

		#region Style Collectionn Event
		private void BindStyle(int index)
		{
			this[index].StyleChanged += new System.EventHandler(StyleChanged);
		}

		private void StyleChanged(object sender, System.EventArgs e)
		{
			OnStyleChanged(e);
		}

		private void OnStyleChanged(EventArgs e)
		{
			if (this.InnerStyleChanged != null)
			{
				// Passes the collection itself as sender and always Empty arguments, dropping e.
				this.InnerStyleChanged(this,System.EventArgs.Empty);
			}
		}
		#endregion Style Collectionn Event

		public override string ToString()
		{
			// Returns the type name, e.g. "ImageObjectCollection", with no count or contents.
			return this.GetType().Name;
		}
	}
}
