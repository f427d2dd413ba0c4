/*
 * Bundles a table name, a field name, old and new values of that field, the values' Type, a source
 * name and a list of Guid-keyed names. It has the same shape as IntKeysValues except for the key
 * list type. All members are settable properties with no validation, and the constructor leaves
 * the strings and values null.
 */
namespace ZALDETIA.SchedulerNET
{
	using System;
	using ZALDETIA.CommonLibrary;
    using ZALDETIA.CommonLibrary.NameValue;
    
    /// <summary>
	/// Summary description for KeysValues.
	/// </summary>
	public class KeysValues
	{
		// members
		string m_sTableName;
		/// <summary>
		/// Starts as an empty NameGUIDList, so Keys can be filled directly without assigning a list
		/// first.
		/// </summary>
		NameGUIDList m_oKeys;
		string m_sFieldName;
		object m_oOldValue;
		object m_oNewValue;
		Type m_oValueType;

		string m_sSourceName;

		#region Construction

		public KeysValues()
		{
			m_sTableName = null;
			m_oKeys = new NameGUIDList();
			m_sFieldName = null;
			m_oOldValue = null;
			m_oNewValue = null;
			// The object type is the default until a caller supplies the actual value type.
			m_oValueType = typeof(object);
			m_sSourceName = null;
		}

		#endregion

		#region Properties

		public string SourceName
		{
			get 
			{
				return m_sSourceName;
			}
			set
			{
				m_sSourceName = value;
			}
		}

		public string TableName
		{
			get 
			{
				return m_sTableName;
			}
			set
			{
				m_sTableName = value;
			}
		}

		public NameGUIDList Keys
		{
			get 
			{
				return m_oKeys;
			}
			set
			{
				m_oKeys = value;
			}
		}

		public string FieldName
		{
			get 
			{
				return m_sFieldName;
			}
			set
			{
				m_sFieldName = value;
			}
		}

		public object OldValue
		{
			get 
			{
				return m_oOldValue;
			}
			set
			{
				m_oOldValue = value;
			}
		}

		public object NewValue
		{
			get 
			{
				return m_oNewValue;
			}
			set
			{
				m_oNewValue = value;
			}
		}

		public Type ValueType
		{
			get 
			{
				return m_oValueType;
			}
			set
			{
				m_oValueType = value;
			}
		}
		#endregion
	}
}
