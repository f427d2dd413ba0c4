// Stand-in for the MindFusion calendar's event arguments and handlers (a whole product): what the callers read and set.
using System;
using System.Drawing;
using System.Windows.Forms;
using MindFusion.Scheduling;

namespace MindFusion.Scheduling.WinForms
{
    public delegate void TooltipEventHandler(object sender, TooltipEventArgs e);
    public delegate void ItemTooltipEventHandler(object sender, ItemTooltipEventArgs e);
    public delegate void ResourceDateEventHandler(object sender, ResourceDateEventArgs e);
    public delegate void ItemMouseEventHandler(object sender, ItemMouseEventArgs e);
    public delegate void ItemConfirmEventHandler(object sender, ItemConfirmEventArgs e);
    public delegate void ItemModifiedEventHandler(object sender, ItemModifiedEventArgs e);
    public delegate void CustomDraw(object sender, CustomDrawArgs e);

    /// <summary>The date under the mouse and the text shown for it.</summary>
    public class TooltipEventArgs : EventArgs
    {
        public TooltipEventArgs(DateTime time, string tooltip) { Time = time; Tooltip = tooltip; }
        public DateTime Time { get; }
        public string Tooltip { get; set; }
    }

    public class ItemEventArgs : EventArgs
    {
        public ItemEventArgs(Item item) { Item = item; }
        public Item Item { get; }
    }

    public class ItemTooltipEventArgs : ItemEventArgs
    {
        public ItemTooltipEventArgs(Item item, string tooltip) : base(item) { Tooltip = tooltip; }
        public string Tooltip { get; set; }
    }

    public class ItemConfirmEventArgs : ItemEventArgs
    {
        public ItemConfirmEventArgs(Item item) : base(item) { }
        public bool Confirm { get; set; } = true;
    }

    /// <summary>An item moved or resized: its times before the change.</summary>
    public class ItemModifiedEventArgs : ItemEventArgs
    {
        public ItemModifiedEventArgs(Item item, DateTime oldStartTime, DateTime oldEndTime) : base(item)
        {
            OldStartTime = oldStartTime;
            OldEndTime = oldEndTime;
        }
        public DateTime OldStartTime { get; }
        public DateTime OldEndTime { get; }
    }

    public class ItemMouseEventArgs : ItemEventArgs
    {
        public ItemMouseEventArgs(Item item, MouseButtons button, int clicks) : base(item) { Button = button; Clicks = clicks; }
        public MouseButtons Button { get; }
        public int Clicks { get; }
    }

    /// <summary>A click on a date cell: the cell's date, its bounds and the button.</summary>
    public class ResourceDateEventArgs : EventArgs
    {
        public ResourceDateEventArgs(DateTime date, Rectangle bounds, MouseButtons button, int clicks)
        {
            Date = date;
            Bounds = bounds;
            Button = button;
            Clicks = clicks;
        }
        public DateTime Date { get; }
        public Rectangle Bounds { get; }
        public MouseButtons Button { get; }
        public int Clicks { get; }
    }

    /// <summary>A cell to draw over: its day, the time span it covers, its contact's column and bounds.</summary>
    public class CustomDrawArgs : EventArgs
    {
        public CustomDrawArgs(Graphics graphics, CustomDrawElements element, DateTime date, TimeSpan startTime, TimeSpan endTime, Contact resource, Rectangle bounds)
        {
            Graphics = graphics;
            Element = element;
            Date = date;
            StartTime = startTime;
            EndTime = endTime;
            Resource = resource;
            Bounds = bounds;
        }
        public Graphics Graphics { get; }
        public CustomDrawElements Element { get; }
        public DateTime Date { get; }
        public TimeSpan StartTime { get; }
        public TimeSpan EndTime { get; }
        public Contact Resource { get; }
        public Rectangle Bounds { get; }
    }
}
