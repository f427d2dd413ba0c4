/*
 * Defines an untyped list of system settings that can be looked up by position, by Name through
 * the base class's keyed lookup, or by Guid ID with a linear scan. The list can be deep-cloned and
 * trimmed to the settings whose IDs appear in another list.
 */
using System;
using System.Collections;
using System.Text;
using ZALDETIA.CommonLibrary;

namespace WeltaRia
{
	/// <summary>
	/// Summary description for SystemSettingList.
	/// </summary>
	public class SystemSettingList : ParadigmPlusArrayList, ICloneable
	{
		public SystemSettingList() { }

		public SystemSettingList(int capacity) : base(capacity) { }

		public SystemSettingList(ICollection collection) : base(collection) { }

		public new SystemSetting this[int indexin]
		{
			get
			{
				return ((SystemSetting)base[indexin]);
			}
			set
			{
				base[indexin] = value;
			}
		}

        /// <summary>
        /// The Obsolete attribute's error flag makes any call fail to compile, and the body only
        /// returns an empty string.
        /// </summary>
        [Obsolete("This has been replaced with binary serialization", true)]
        public string GetVSAScript(string ObjectName, string CollectionName, bool AddToCollection, ref int Counter, Translator oTranslator, ref StringBuilder sbFunctions)
		{
			return String.Empty;
		}

		public SystemSetting this[String name]
		{
			get
			{
				return (SystemSetting)GetValueForKey( name );
			}
			set
			{
				SetValueForKey( name, value );
			}
		}

		/// <summary>
		/// Supplies the setting's Name as its key for the base class's keyed lookup behind the
		/// string indexer.
		/// </summary>
		protected override String GetKey(object target)
		{
			return ((SystemSetting)target).Name;
		}

		/// <summary>
		/// Adds each setting's Clone in the same order.
		/// </summary>
		public override object Clone()
		{
			SystemSettingList oSystasList = new SystemSettingList();
			foreach(SystemSetting o in this)
				oSystasList.Add( o.Clone() );
			return oSystasList;
		}

		/// <summary>
		/// Returns the first setting with that ID, or null. There is no setter.
		/// </summary>
		public SystemSetting this[Guid ID]
		{
			get
			{
				foreach ( SystemSetting oSystemSetting in this )
					if ( oSystemSetting.ID == ID )
						return oSystemSetting;
				return null;
			}
		}

		/// <summary>
		/// Matches by ID, not Name, so a setting kept under a new name still survives. Removal
		/// happens after the scan, and the removed settings are returned.
		/// </summary>
		public SystemSettingList RemoveAllExcept(SystemSettingList keep)
		{
			SystemSettingList remove = new SystemSettingList();
			foreach(SystemSetting oSystemSetting in this)
			{
				if( keep[ oSystemSetting.ID ] == null )
				{
					remove.Add(oSystemSetting);
				}
			}
			foreach(SystemSetting o in remove)
				this.Remove( o );
			return remove;
		}

	}
}
