using System.Collections.Generic;

namespace WeltaRia
{
    public class DrawingSectionList : List<DrawingSection>
    {
        public DrawingSectionList()
        {
        }

        public DrawingSectionList(int capacity) : base(capacity)
        {
        }

        public DrawingSectionList(IEnumerable<DrawingSection> sections) : base(sections)
        {
        }

        /// <summary>The section drawn by that DrawMe number; null when there is none.</summary>
        public DrawingSection FindByDrawMeNumber(int drawMeNumber)
        {
            return Find(ds => ds.DrawMeNumber == drawMeNumber);
        }

        /// <summary>The section drawn by DrawMe number 0 (the main drawing); null when there is none.</summary>
        public DrawingSection FindZero()
        {
            return FindByDrawMeNumber(0);
        }

        /// <summary>The line item's primary drawing; null when none is marked.</summary>
        public DrawingSection FindPrimaryOnLine()
        {
            return Find(ds => ds.PrimaryOnLineItem);
        }

        /// <summary>The sections saved to the line item.</summary>
        public DrawingSectionList GetDrawingsToSave()
        {
            return new DrawingSectionList(FindAll(ds => ds.SaveToLineItem));
        }

        /// <summary>The sections shown as drawings (product photos left out).</summary>
        public DrawingSectionList GetDrawingsToShow()
        {
            return new DrawingSectionList(FindAll(ds => !ds.IsProductPhoto));
        }

        /// <summary>The product photos.</summary>
        public DrawingSectionList GetProductPhotos()
        {
            return new DrawingSectionList(FindAll(ds => ds.IsProductPhoto));
        }
    }
}
