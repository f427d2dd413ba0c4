// Stand-in for the ADOX COM library (Windows-only, not served): the called members, as an in-memory catalog of
// tables, columns, keys and indexes; nothing is written to an Access file.
using System.Collections.Generic;

namespace ADOX
{
    public enum DataTypeEnum { adEmpty = 0, adSmallInt = 2, adInteger = 3, adSingle = 4, adDouble = 5, adCurrency = 6, adDate = 7, adError = 10, adBoolean = 11, adDecimal = 14, adTinyInt = 16, adGUID = 72, adVarBinary = 204, adLongVarBinary = 205, adVarWChar = 202, adLongVarWChar = 203 }
    public enum ColumnAttributesEnum { adColFixed = 1, adColNullable = 2 }
    public enum KeyTypeEnum { adKeyPrimary = 1, adKeyForeign = 2, adKeyUnique = 3 }

    public interface INamed { string Name { get; set; } }

    /// <summary>A collection of named items, reached by position or by name.</summary>
    public class NamedCollection<T> where T : INamed
    {
        protected readonly List<T> m_lItems = new List<T>();
        public int Count => m_lItems.Count;
        public T this[int index] => m_lItems[index];
        public T this[string name] => m_lItems.Find(i => i.Name == name) ?? throw new KeyNotFoundException("Item cannot be found in the collection: " + name);
        public void Append(T item) => m_lItems.Add(item);
        public void Delete(string name) => m_lItems.Remove(this[name]);
        /// <summary>
        /// Does nothing in this stub; in ADOX, Refresh re-reads the collection from the provider.
        /// </summary>
        public void Refresh() { }
    }

    public class Columns : NamedCollection<Column>
    {
        public void Append(object item, DataTypeEnum type, int definedSize)
        {
            Column column = item as Column ?? new ColumnClass { Name = (string)item };
            column.Type = type;
            column.DefinedSize = definedSize;
            Append(column);
        }
    }

    public class Column : INamed
    {
        public string Name { get; set; }
        public DataTypeEnum Type { get; set; }
        public int DefinedSize { get; set; }
        public ColumnAttributesEnum Attributes { get; set; }
        public Catalog ParentCatalog { get; set; }
    }
    public class ColumnClass : Column { }

    public class Key : INamed
    {
        public string Name { get; set; }
        public KeyTypeEnum Type { get; set; }
        public Columns Columns { get; } = new Columns();
    }
    public class KeyClass : Key { }

    public class Keys : NamedCollection<Key>
    {
        /// <summary>
        /// This stub ignores relatedTable and relatedColumn, which ADOX keeps on a foreign key as
        /// RelatedTable and its column's RelatedColumn.
        /// </summary>
        public void Append(object item, KeyTypeEnum type, object column, string relatedTable, string relatedColumn)
        {
            Key key = item as Key ?? new KeyClass { Name = (string)item };
            key.Type = type;
            if (column is string sColumn && sColumn.Length > 0) key.Columns.Append(new ColumnClass { Name = sColumn });
            Append(key);
        }
    }

    public class Index : INamed { public string Name { get; set; } }
    public class Indexes : NamedCollection<Index> { }

    public class Table : INamed
    {
        public string Name { get; set; }
        public Catalog ParentCatalog { get; set; }
        public Columns Columns { get; } = new Columns();
        public Keys Keys { get; } = new Keys();
        public Indexes Indexes { get; } = new Indexes();
    }
    public class TableClass : Table { }

    public class Tables : NamedCollection<Table>
    {
        public void Append(object item) => Append((Table)item);
    }

    public class Catalog
    {
        /// <summary>
        /// Only stored here; in ADOX, setting it opens the catalog on that connection.
        /// </summary>
        public object ActiveConnection { get; set; }
        public Tables Tables { get; } = new Tables();
    }
    public class CatalogClass : Catalog { }
}
