// Field: one search criterion or result column of a quote search (BaseAdvancedSearch,
// BaseAdvancedLineItemSearch build them; the search screens show them; FieldCollection carries them to the server).
using System;
using System.Xml.Serialization;

namespace ZALDETIA.CommonLibrary.AdvancedSearch
{
    public class Field
    {
        public Field() { }

        /// <summary>
        /// A result value: the column's name and the text found.
        /// </summary>
        public Field(string fieldName, string value)
        {
            FieldName = fieldName;
            Value = value;
        }

        public Field(string displayText, string fieldName, string tableName, string value, bool searchable, bool visible, bool allowArchiveSearch)
        {
            DisplayText = displayText;
            FieldName = fieldName;
            Table = tableName;
            Value = value;
            Searchable = searchable;
            Visible = visible;
            AllowArchiveSearch = allowArchiveSearch;
        }

        public Field(string displayText, string fieldName, string tableName, string value, bool searchable, bool visible,
            FieldType fieldType, string alias, ResultFieldType resultType, bool allowArchiveSearch)
            : this(displayText, fieldName, tableName, value, searchable, visible, allowArchiveSearch)
        {
            FieldType = fieldType;
            Alias = alias;
            ResultType = resultType;
        }

        public Field(string displayText, string fieldName, string tableName, string value, bool searchable, bool visible,
            FieldType fieldType, string alias, ResultFieldType resultType, string format, bool allowArchiveSearch)
            : this(displayText, fieldName, tableName, value, searchable, visible, fieldType, alias, resultType, allowArchiveSearch)
        {
            Format = format;
        }

        public Guid ID { get; set; }
        public string DisplayText { get; set; } = string.Empty;
        /// <summary>The display format of the field's cells in a results grid (e.g. "d" for dates); empty for none.</summary>
        public string ResultCellStyle { get; set; } = string.Empty;
        public string FieldName { get; set; } = string.Empty;
        public string Table { get; set; } = string.Empty;
        public string Value { get; set; } = string.Empty;
        public bool Searchable { get; set; }
        public bool Visible { get; set; }
        public bool AllowArchiveSearch { get; set; }
        public FieldType FieldType { get; set; }
        /// <summary>
        /// The name the column takes in the result ("AS alias"); empty for its own name.
        /// </summary>
        public string Alias { get; set; } = string.Empty;
        public ResultFieldType ResultType { get; set; }
        /// <summary>
        /// The display format of the value (a date's "d").
        /// </summary>
        public string Format { get; set; } = string.Empty;
        public bool IsDate { get; set; }
        /// <summary>
        /// A date shown without its time.
        /// </summary>
        public bool DatePartOnly { get; set; }
        public QuoteSearchFilterTabs FilterTab { get; set; }
        [XmlIgnore]
        public Type EnumType { get; set; }
        [XmlIgnore]
        public object Tag { get; set; }

        public Field CloneMe()
        {
            return (Field)MemberwiseClone();
        }
    }
}
