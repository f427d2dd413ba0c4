using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml;


namespace ZALDETIA.CommonLibrary.Quotation
{
    public class LineItemDrawingList : WELLERIABinarySerializationList<LineItemDrawing>
    {
        /// <summary>
        /// This is the version reported to the binary serialization base. Any change to the binary
        /// layout must be reflected here so older streams can be told apart.
        /// </summary>
        private const int m_iBinarySerializeVersion = 1;

        #region Constructors

        public LineItemDrawingList()
        {
        }

        public LineItemDrawingList(int capacity)
            : base(capacity)
        {
        }

        public LineItemDrawingList(IEnumerable<LineItemDrawing> list)
            : base(list)
        {
        }

        /// <summary>
        /// Deep copy: each drawing is cloned through the LineItemDrawing copy constructor, so
        /// editing the copy never changes the master's drawings. A null master throws before any
        /// copying, because Count is read first.
        /// </summary>
        public LineItemDrawingList(LineItemDrawingList master) : base(master.Count)
        {
            foreach (LineItemDrawing myDrawing in master)
            {
                Add(new LineItemDrawing(myDrawing));
            }
        }

        #endregion

        #region Serialization

        /// <summary>
        /// Load a serialized list.
        /// </summary>
        /// <param name="rootNode">It is the parent node of all LineItemDrawings</param>
        public void LoadSerialization(XmlNode rootNode)
        {
            // Only direct children named LineItemDrawing are read; other child elements are
            // ignored. Loaded drawings are appended, so calling this on a non-empty list keeps the
            // existing entries.
            XmlNodeList nodeList = rootNode.SelectNodes("LineItemDrawing");
            foreach (XmlNode myNode in nodeList)
            {
                LineItemDrawing myLineItemDrawing = new LineItemDrawing();
                myLineItemDrawing.LoadSerialization(myNode);
                Add(myLineItemDrawing);
            }
        }

        /// <summary>
        /// Write a serialized object of the drawing list
        /// </summary>
        /// <param name="myXmlTextWriter">Reference to a text writer object</param>
        /// <param name="ElementName">The name of the outter wrapper for the drawings elements</param>
        /// <param name="forHashing">True if this serialized object is for hashing. False if this is a non-hashing capture for the quote, for database storage.</param>
        /// <param name="IncludeDrawings">If true then drawings will be included in the serialization, otherwise, the drawings are not serialized.</param>
        /// <param name="LIMUDC">Is the unit drawing comparison object, that is used to get additional drawing section IDs, for both the quote operation and the master unit.</param>
        /// <param name="forExport">If true then the export drawing file string id will be serialized.</param>
        public void GetSerialization(XmlWriter myXmlTextWriter, string ElementName, bool forHashing, bool SerializeEmptyFields, bool IncludeDrawings, LineItemMasterUnitDrawingComparison LIMUDC, bool forExport)
        {
            // Sorting list if for hashing so drawings will always be in same order even if
            // they were created by bulk load instead of user sequence.
            List<LineItemDrawing> myList = this;
            if (forHashing)
            {
                // OrderBy and ThenBy are stable sorts, so two drawings with the same section and
                // name keep their list order. Those ties can still make the hash depend on
                // insertion order.
                myList = this.OrderBy(x => x.DrawingSection).ThenBy(x => x.Name).ToList();
            }
            
            // The wrapper element is always written, even when the list is empty. An empty list
            // gives just the empty wrapper.
            myXmlTextWriter.WriteStartElement(ElementName);
            foreach (LineItemDrawing myDrawing in myList)
            {
                // Get the unit drawing comparison object for the specific drawing.
                AdditionalDrawingsUnitDrawingComparison myLIUDC = null;
                // Drawings are matched to their comparison entry by name and section together. A
                // drawing with no match is passed a null comparison.
                if (LIMUDC != null) myLIUDC = LIMUDC.FindAdditionalDrawingUnitDrawingComparison(myDrawing.Name, myDrawing.DrawingSection);

                // Write out this line item drawing.
                myDrawing.GetSerialization(myXmlTextWriter, forHashing, SerializeEmptyFields, IncludeDrawings, myLIUDC, forExport);
            }
            myXmlTextWriter.WriteEndElement();
        }

        /// <summary>
        /// Write a serialized object of the drawing list
        /// </summary>
        /// <param name="myXmlTextWriter">Reference to a text writer object</param>
        /// <param name="ElementName">The name of the outter wrapper for the drawings elements</param>
        /// <param name="forHashing">True if this serialized object is for hashing. False if this is a non-hashing capture for the quote, for database storage.</param>
        /// <param name="IncludeDrawings">If true then drawings will be included in the serialization, otherwise, the drawings are not serialized.</param>
        /// <param name="LIUDC">Is the unit drawing comparison object, that is used to get additional drawing section IDs, for both the quote operation and the unit.</param>
        /// <param name="forExport">If true then the export drawing file string id will be serialized.</param>
        public void GetSerialization(XmlWriter myXmlTextWriter, string ElementName, bool forHashing, bool SerializeEmptyFields, bool IncludeDrawings, LineItemUnitDrawingComparison LIUDC, bool forExport)
        {
            // Sorting list if for hashing so drawings will always be in same order even if
            // they were created by bulk load instead of user sequence.
            List<LineItemDrawing> myList = this;
            if (forHashing)
            {
                // This sort builds a new list, so the stored order of this list is left unchanged.
                // Only the hashing output is reordered.
                myList = this.OrderBy(x => x.DrawingSection).ThenBy(x => x.Name).ToList();
            }

            myXmlTextWriter.WriteStartElement(ElementName);
            foreach (LineItemDrawing myDrawing in myList)
            {
                // Get the unit drawing comparison object for the specific drawing.
                AdditionalDrawingsUnitDrawingComparison myLIUDC = null;
                // A null comparison object is allowed. Each drawing then gets a null per-drawing
                // comparison.
                if (LIUDC != null) myLIUDC = LIUDC.FindAdditionalDrawingUnitDrawingComparison(myDrawing.Name, myDrawing.DrawingSection);

                // Write out this line item drawing.
                myDrawing.GetSerialization(myXmlTextWriter, forHashing, SerializeEmptyFields, IncludeDrawings, myLIUDC, forExport);
            }
            myXmlTextWriter.WriteEndElement();
        }
        
        #endregion

		#region Find Methods

        /// <summary>
        /// Returns the first drawing flagged Primary in list order, or null if none is flagged. If
        /// several are flagged, the later ones are never returned.
        /// </summary>
        public LineItemDrawing FindPrimary()
        {
            foreach (LineItemDrawing myDrawing in this)
            {
                if (myDrawing.Primary) return myDrawing;
            }

            return null;
        }

        /// <summary>
        /// Returns the first drawing whose section matches, or null. Duplicate sections resolve to
        /// the earliest one in the list.
        /// </summary>
        public LineItemDrawing FindByDrawingSection(int DrawSection)
        {
            foreach (LineItemDrawing myDrawing in this)
            {
                if (myDrawing.DrawingSection == DrawSection) return myDrawing;
            }

            return null;
        }
        
		#endregion

		#region WELLERIABinarySerializationList implementation

        protected override short BinarySerializeVersion
        {
            get { return (short)m_iBinarySerializeVersion; }
        }

        protected override Type ChildObjectType
        {
            get { return typeof(LineItemDrawing); }
        }
		#endregion
	}
}
