// Stand-in for the MindFusion scheduler's items (a whole product): appointments, contacts and their styles as
// plain data, written from the callers in this suite; no calendar view.
using System;
using System.Collections.Generic;
using System.Drawing;
using Brush = MindFusion.Drawing.Brush;

namespace MindFusion.Scheduling
{
    public class Style
    {
        public Color TextColor { get; set; }
        public Color HeaderTextColor { get; set; }
        public Color BorderTopColor { get; set; }
        public Color BorderLeftColor { get; set; }
        public Color BorderBottomColor { get; set; }
        public Color BorderRightColor { get; set; }
        public Color FillColor { get; set; }
        public Color LineColor { get; set; }
        public Brush Brush { get; set; }
        public Image Image { get; set; }
        public Font HeaderFont { get; set; }
    }

    public class CustomBrushes
    {
        public Brush PrimaryBrush { get; set; }
        public Brush SecondaryBrush { get; set; }
    }

    public class Contact
    {
        public string Id { get; set; }
        public string Name { get; set; }
        public string FirstName { get; set; }
        public string LastName { get; set; }
        public string Email { get; set; }
        public CustomBrushes CustomBrushes { get; } = new CustomBrushes();
    }

    public class ContactList : List<Contact>
    {
    }

    /// <summary>A scheduled item: its times, texts, contacts and look; what the calendar view shows.</summary>
    public class Item
    {
        public string Id { get; set; }
        public string HeaderText { get; set; }
        public string DescriptionText { get; set; }
        public DateTime StartTime { get; set; }
        public DateTime EndTime { get; set; }
        public ContactList Contacts { get; } = new ContactList();
        public Style Style { get; set; }
        public object Tag { get; set; }
        public bool Visible { get; set; } = true;
    }

    public class Appointment : Item
    {
        public string Subject { get { return HeaderText; } set { HeaderText = value; } }
        public string Details { get { return DescriptionText; } set { DescriptionText = value; } }
        public string Location { get; set; }
    }

    public class ItemList : List<Item>
    {
    }

    /// <summary>The items and contacts that one or more calendar views show.</summary>
    public class Schedule
    {
        public ItemList Items { get; } = new ItemList();
        public ContactList Contacts { get; } = new ContactList();
    }
}

namespace MindFusion.Scheduling.WinForms
{
    /// <summary>The look of the days from From to To in the calendar.</summary>
    public class DateStyle
    {
        public DateTime From { get; set; }
        public DateTime To { get; set; }
        public MindFusion.Scheduling.Style Style { get; } = new MindFusion.Scheduling.Style();
    }
}
