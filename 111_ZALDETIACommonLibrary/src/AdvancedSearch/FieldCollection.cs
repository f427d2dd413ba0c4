// FieldCollection: the fields of a quote search (criteria or result columns, in a configured order) that
// BaseAdvancedSearch fills and 072's DoAdvanceSearchBinary2 sends as XML, or its bytes to binary-capable servers; one
// row of a SearchResult.
using System.Collections.Generic;
using System.Text;
using System.Xml.Serialization;

namespace ZALDETIA.CommonLibrary.AdvancedSearch
{
    public class FieldCollection
    {
        private List<int> m_alOrder = new List<int>();

        public FieldCollection() { }

        /// <summary>
        /// order: positions (in the order fields are added) that SortFields() puts first, in that order.
        /// </summary>
        public FieldCollection(List<int> order)
        {
            m_alOrder = order ?? new List<int>();
        }

        /// <summary>
        /// Each field, searched or shown, with the value looked for or found.
        /// </summary>
        public List<Field> FieldsList { get; set; } = new List<Field>();

        /// <summary>
        /// The same list as FieldsList.
        /// </summary>
        [XmlIgnore]
        public List<Field> Fields { get => FieldsList; set => FieldsList = value; }

        public int Count => FieldsList.Count;

        /// <summary>
        /// The row came from the archive search.
        /// </summary>
        public bool IsFromArchive { get; set; }

        public Field this[int index] => FieldsList[index];

        public void Add(Field field)
        {
            FieldsList.Add(field);
        }

        public void AddRange(IEnumerable<Field> fields)
        {
            FieldsList.AddRange(fields);
        }

        /// <summary>
        /// A new search: each field's value is emptied; the fields stay, as the search screens build their criteria from
        /// them again.
        /// </summary>
        public void Clear()
        {
            FieldsList.ForEach(f => f.Value = string.Empty);
        }

        /// <summary>
        /// The field of that name; null if none.
        /// </summary>
        public Field GetField(string fieldName)
        {
            return FieldsList.Find(f => f.FieldName == fieldName);
        }

        /// <summary>
        /// The field with that ID; null if none.
        /// </summary>
        public Field GetField(System.Guid id)
        {
            return FieldsList.Find(f => f.ID == id);
        }

        /// <summary>
        /// Sets the value looked for in the field of that name; a field the collection lacks (a criterion the
        /// screens don't show, such as UpdatingProjectTree) is added as a hidden searchable one. False if it was added.
        /// </summary>
        public bool Set(string fieldName, string value)
        {
            Field field = GetField(fieldName);
            if (field == null)
            {
                Add(new Field(string.Empty, fieldName, string.Empty, value, true, false, false));
                return false;
            }
            field.Value = value;
            return true;
        }

        public void SortFields()
        {
            SortFields(m_alOrder);
        }

        /// <summary>
        /// The fields at the positions order names come first, in that order; the others follow as they were.
        /// </summary>
        public void SortFields(IEnumerable<int> order)
        {
            List<Field> sorted = new List<Field>();
            foreach (int position in order)
                if (position >= 0 && position < FieldsList.Count && !sorted.Contains(FieldsList[position]))
                    sorted.Add(FieldsList[position]);
            foreach (Field field in FieldsList)
                if (!sorted.Contains(field))
                    sorted.Add(field);
            FieldsList = sorted;
        }

        public FieldCollection CloneMe()
        {
            FieldCollection copy = new FieldCollection(new List<int>(m_alOrder));
            foreach (Field field in FieldsList)
                copy.Add(field.CloneMe());
            return copy;
        }

        public string GetSerialization()
        {
            return WeltaRia.WebCommon.XmlPropertySerialization.GetSerialization(this);
        }

        public byte[] GetBinarySerialization()
        {
            return Encoding.UTF8.GetBytes(GetSerialization());
        }
    }
}
