/*
 * Bundles a table name, a field name, old and new values of that field, the values' Type, a source
 * name and a list of integer-keyed names. All of these are settable properties over private
 * fields, with no checks and no logic linking them. The constructor leaves the strings and values
 * null, creates an empty keys list and sets ValueType to object.
 */
namespace ZALDETIA.SchedulerNET
{
	using System;
	using ZALDETIA.CommonLibrary;
    
    /// <summary>
	/// Summary description for IntKeysValues.
	/// </summary>
	public class IntKeysValues
	{
		// members
		string m_sTableName;
		/// <summary>
		/// Created empty by the constructor, so Keys is non-null on a new instance; the setter
		/// accepts any replacement, null included.
		/// </summary>
		NameIntList m_oKeys;
		string m_sFieldName;
		object m_oOldValue;
		object m_oNewValue;
		Type m_oValueType;

		string m_sSourceName;

		#region Construction

		public IntKeysValues()
		{
			m_sTableName = null;
			m_oKeys = new NameIntList();
			m_sFieldName = null;
			m_oOldValue = null;
			m_oNewValue = null;
			// Defaults to typeof(object), so ValueType is not null until a caller assigns null.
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

		public NameIntList Keys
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
