/*
 * Extends ComboBox with events raised after the base handling of text input, key up, selection
 * change and drop-down close. It adds one event raised before preview key down that can suppress
 * the base handling, and one raised when an item becomes highlighted while the list is open.
 * AddComboBoxItem also tracks the widest item in DropDownWidth.
 */
using System;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows;

using System.ComponentModel;

using System.Windows.Automation.Peers;
using System.Windows.Automation.Provider;
using System.Windows.Controls.Primitives;
using System.Windows.Media.TextFormatting;

namespace WeltaRia.UI
{
	public class QuickCodeComboBox : ComboBox
	{
		/// <summary>
		/// -1 means unset; the first added item replaces it with the box's Width, and after that it
		/// only grows.
		/// </summary>
		public double DropDownWidth = -1;

		public QuickCodeComboBox(): base()
		{  

		}

		public void AddComboBoxItem(ComboBoxItem NewItem)
		{   
			this.Items.Add(NewItem);

			NewItem.Measure(new Size(Double.PositiveInfinity, Double.PositiveInfinity));
			if (this.DropDownWidth == -1)
				this.DropDownWidth = this.Width;
			if (NewItem.DesiredSize.Width > this.DropDownWidth)
			{
				this.DropDownWidth = NewItem.DesiredSize.Width;
			}
			// Every item added here is watched for highlight changes; call
			// RemoveComboBoxItemValuesChangedHandlers before clearing Items, since it only walks
			// the items still present.
			DependencyPropertyDescriptor.FromProperty(ComboBoxItem.IsHighlightedProperty, typeof(ComboBoxItem)).AddValueChanged(NewItem, OnItemHighlighted);
		}

		public void RemoveComboBoxItemValuesChangedHandlers()
		{
			foreach (ComboBoxItem item in this.Items)
			{
				DependencyPropertyDescriptor.FromProperty(ComboBoxItem.IsHighlightedProperty, typeof(ComboBoxItem)).RemoveValueChanged(item, OnItemHighlighted);
			}
		}

		protected override void OnTextInput(TextCompositionEventArgs e)
		{
			base.OnTextInput(e);
			if (AfterTextInput != null)
			{
				AfterTextInput(this, e);
			}
		}

		protected override void OnKeyUp(KeyEventArgs e)
		{
			base.OnKeyUp(e);
			if (AfterKeyUp != null)
			{
				AfterKeyUp(this, e);
			}
		}

		protected override void OnSelectionChanged(SelectionChangedEventArgs e)
		{
			base.OnSelectionChanged(e);
			if (AfterSelectionChanged != null)
			{
				AfterSelectionChanged(this, e);
			}
		}

		protected override void OnPreviewKeyDown(KeyEventArgs e)
		{
			if(BeforePreviewKeyDown != null)
			{
				BeforePreviewKeyDown(this, e);
			}
			// A handler that sets Handled stops the base ComboBox from processing the key.
			if (!e.Handled)
			{
				base.OnPreviewKeyDown(e);
			}
		}

		protected override void OnDropDownClosed(EventArgs e)
		{
			base.OnDropDownClosed(e);
			if (AfterDropDownClosed != null)
			{
				AfterDropDownClosed(this, e);
			}
		}

		private void OnItemHighlighted(object sender, EventArgs e)
		{
			// Fires only for an item that has just become highlighted while the list is open,
			// passing the item itself as sender.
			if (this.IsDropDownOpen && HighlightedItemChanged != null && ((ComboBoxItem)sender).IsHighlighted)
			{
				HighlightedItemChanged(sender, e);
			}
		}

		public event KeyEventHandler BeforePreviewKeyDown;
		public event TextCompositionEventHandler AfterTextInput;
		public event KeyEventHandler AfterKeyUp;
		public event SelectionChangedEventHandler AfterSelectionChanged;
		public event EventHandler AfterDropDownClosed;
		public event EventHandler HighlightedItemChanged;
	}
}
