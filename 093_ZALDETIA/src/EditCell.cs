/*
 * Paints a grid cell either as text on a state-coloured background or, when it hosts a child
 * control of type ImageObject, as that image filling the cell. DrawCell fills the inner area, adds
 * group border lines, strokes the outline and then draws the text, so later layers cover earlier
 * ones. Background and text colours follow one precedence: locked and selected, then locked, then
 * selected, then normal. Mouse events from a hosted image are forwarded into the cell's own
 * events.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
namespace ZALDETIA
{
	/// <summary>
	/// Summary description for EditCell.
	/// </summary>
	public class EditCell : Cell
	{
		public EditCell() 
		{

		}

		public EditCell(CellFormat format) : base(format)
		{
			// The base constructor already stored this same reference, so the setter sees no
			// change and raises no CellPropertiesChanged.
			this.CellFormat = format;
		}

		#region	Overrides
		protected override void OnPaint(PaintEventArgs e)
		{
			Graphics g = e.Graphics;

			// With any child control present, DrawCell is skipped: no background, border or text
			// is painted, and if the first child is not an ImageObject this method draws nothing.
			if( this.Controls.Count > 0 ) 
			{
				if( this.Controls[0].GetType().Name  == "ImageObject" ) 
				{
					ImageObject image = (ImageObject) this.Controls[0];
                    image.Dock = DockStyle.Fill;
					// Handlers are attached only while the image is still hidden, and the image is
					// then made visible, so later paints do not attach them again.
					if( !image.Visible) 
					{
						image.Click += new EventHandler(this.OnImageClicked);
						image.MouseDown += new MouseEventHandler(this.OnImageMouseDown);
						image.MouseUp += new MouseEventHandler(this.OnImageMouseUp);
						image.MouseMove += new MouseEventHandler(this.OnImageMouseMove);
					}
					image.Visible = true;
				}
			}
			else 
			{
				this.DrawCell(g);
			}
		}

		private void DrawCell(Graphics g) 
		{
			int offset = 1;

			Rectangle rectOuter = this.ClientRectangle;
			// The outline is moved one pixel left of the client area, while the fill is inset one
			// pixel on every side; for a 60 by 20 cell the outline rectangle sits at (-1,0) sized
			// 60 by 20 and the fill at (1,1) sized 58 by 18.
			rectOuter.Location = new Point(this.ClientRectangle.X-1, this.ClientRectangle.Y);

			Rectangle rectInner = new Rectangle(this.ClientRectangle.Left + offset, this.ClientRectangle.Top + offset, 
				this.ClientRectangle.Width - offset * 2, this.ClientRectangle.Height - offset * 2);

			SolidBrush bkBrush = new SolidBrush(this.CellFormat.BackColor);
			if( this.Locked && this.Selected ) 
			{
				bkBrush.Color = this.CellFormat.LockAndSelectedColor;
			}
			else if( this.Locked ) 
			{
				bkBrush.Color = this.CellFormat.LockCellBackColor;
			}
			else if( this.Selected) 
			{
				bkBrush.Color = this.CellFormat.SelectionBackColor;
			}

			g.FillRectangle(bkBrush, rectInner);
			// Group lines go on after the fill and before the outline, so the outline is drawn
			// over them.
			DrawGroupBorder(g);
			
			Pen borderPen = new Pen(this.CellFormat.BorderColor,offset);
			if(this.MouseOver) 
			{
				borderPen.Width = 4;
				borderPen.Color = Color.Red;
			}
			g.DrawRectangle(borderPen, rectOuter);

			// Text is laid out in the outline rectangle, not in the inset fill.
			RectangleF textRect = new RectangleF(rectOuter.Left, rectOuter.Top, rectOuter.Width, rectOuter.Height);
			
			this.DrawText(g, this.Text, this.Font, textRect, this.CellFormat.TextAlignment);
			borderPen.Dispose();
			bkBrush.Dispose();
		}

		private void DrawGroupBorder(Graphics g) 
		{
			// The 6-pixel pen is centred on each edge line, so part of every group line falls
			// outside the client area and only the inner part shows.
			Pen borderPen = new Pen(this.CellFormat.GroupColor,6);
			if( this.LeftBorder ) 
			{
				g.DrawLine(borderPen, this.ClientRectangle.Left-1, this.ClientRectangle.Top, 
					this.ClientRectangle.Left-1, this.ClientRectangle.Bottom);
			}
			if( this.RightBorder) 
			{
				g.DrawLine(borderPen,this.ClientRectangle.Right-1, this.ClientRectangle.Top, 
					this.ClientRectangle.Right - 1, this.ClientRectangle.Bottom);
			}
			if( this.TopBorder) 
			{
				g.DrawLine(borderPen, this.ClientRectangle.Left, this.ClientRectangle.Top, 
					this.ClientRectangle.Right, this.ClientRectangle.Top);
			}
			if( this.BottomBorder) 
			{
				g.DrawLine(borderPen, this.ClientRectangle.Left, this.ClientRectangle.Bottom, 
					this.ClientRectangle.Right, this.ClientRectangle.Bottom);
			}

			borderPen.Dispose();
		}

		private void DrawText(Graphics g, string text, Font font, RectangleF rect, ContentAlignment align)
		{
			StringFormat stringFormat = new StringFormat();
			
			SolidBrush brush = new SolidBrush(this.CellFormat.ForeColor);
			//If the cell is locked and selected
			if( this.Locked && this.Selected ) 
			{
				brush.Color = this.CellFormat.LockAndSelectedForeColor;
			}
			else if( this.Locked ) 
			{
				brush.Color = this.CellFormat.LockCellForeColor;
			}
			else if( this.Selected ) 
			{
				brush.Color = this.CellFormat.SelectionForeColor;
			}
			// Near means left or top and Far means right or bottom; unlisted values keep
			// StringFormat's defaults.
			switch(align) 
			{
				case ContentAlignment.BottomCenter:
					stringFormat.Alignment = StringAlignment.Center;
					stringFormat.LineAlignment = StringAlignment.Far;
					break;
				case ContentAlignment.BottomLeft:
					stringFormat.Alignment = StringAlignment.Near;
					stringFormat.LineAlignment = StringAlignment.Far;
					break;
				case ContentAlignment.BottomRight:
					stringFormat.Alignment = StringAlignment.Far;
					stringFormat.LineAlignment = StringAlignment.Far;
					break;
				case ContentAlignment.MiddleCenter:
					stringFormat.Alignment = StringAlignment.Center;
					stringFormat.LineAlignment = StringAlignment.Center;
					break;
				case ContentAlignment.MiddleLeft:
					stringFormat.Alignment = StringAlignment.Near;
					stringFormat.LineAlignment = StringAlignment.Center;
					break;
				case ContentAlignment.MiddleRight:
					stringFormat.Alignment = StringAlignment.Far;
					stringFormat.LineAlignment = StringAlignment.Center;
					break;
				case ContentAlignment.TopCenter:
					stringFormat.Alignment = StringAlignment.Center;
					stringFormat.LineAlignment = StringAlignment.Near;
					break;
				case ContentAlignment.TopLeft:
					stringFormat.Alignment = StringAlignment.Near;
					stringFormat.LineAlignment = StringAlignment.Near;
					break;
				case ContentAlignment.TopRight:
					stringFormat.Alignment = StringAlignment.Far;
					stringFormat.LineAlignment = StringAlignment.Near;
					break;
			}
			g.DrawString(text, font, brush, rect, stringFormat);
			brush.Dispose();
		}

		/// <summary>
		/// Unlike a click on the cell itself, this raises CellClick without setting Selected.
		/// </summary>
		private void OnImageClicked(object sender, EventArgs e) 
		{
			this.OnCellClick(e);
		}

		private void OnImageMouseDown(object sender, MouseEventArgs e) 
		{
			this.OnCellMouseDown(e);
		}

		private void OnImageMouseUp(object sender, MouseEventArgs e) 
		{
			this.OnCellMouseUp(e);
		}

		private void OnImageMouseMove(object sender, MouseEventArgs e) 
		{
			this.OnCellMouseMove(e);
		}
		#endregion
	}
}
