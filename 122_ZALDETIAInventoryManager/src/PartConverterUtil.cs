/*
 * Static helpers that turn an id, a code or a user's search into an InventoryItem through the
 * data-access object; each returns null when the input is missing, not a string, or nothing is
 * found.
 */
namespace ZALDETIA.InventoryManager
{
	using System;
	using System.Data.SqlClient;
	using System.Windows.Forms;
	using System.Collections.Generic;

	using ZALDETIA.Errorhandler;
	using ZALDETIA.ApplicationObject;
	using ZALDETIA.InventoryManager.CommonLibrary;

	/// <summary>
	/// Helper class for PartConverter
	/// </summary>
	public class PartConverterUtil
	{
        /// <summary>
        /// The id must arrive as a string; any other object type yields null.
        /// </summary>
        public static InventoryItem GetItem(ZALDETIA.SchedulerNET.BaseDataAccess DataAccess, Object CodeID)
        {
            if (DataAccess == null || CodeID == null)
            {
                return null;
            }
            InventoryItem oItem = null;
            if (CodeID is string)
            {
                oItem = DataAccess.GetInventoryItem(Convert.ToString(CodeID));
            }
            return oItem;
        }

		public static InventoryItem GetItemByCode(ZALDETIA.SchedulerNET.BaseDataAccess DataAccess, Object Code)
		{
			if (DataAccess == null || Code == null)
            {
				return null;
			}
			InventoryItem oItem = null;
			if (Code is string)
            {
				oItem = DataAccess.GetInventoryItemByCode(Convert.ToString(Code));
			}
			return oItem;
		}

		/// <summary>
		/// Opens the search dialog modally over the given form; only the first selected id is used,
		/// and a non-OK close or an empty selection returns null.
		/// </summary>
		public static InventoryItem SearchItem(Form sender, ApplicationObject AppObject, 
			clsApplicationObject ClsAppObject, ZALDETIA.SchedulerNET.BaseDataAccess DataAccess)
		{
			InventoryItem oItem = null;
			FormSearch formSearch = new FormSearch(DataAccess,
				CallMenuTypes.NONE);
			formSearch.ShowDialog(sender);
			if (formSearch.DialogResult == DialogResult.OK)
			{
                // Ids are turned into strings because GetItem only looks up string ids.
                List<string> ItemIDs = formSearch.SelectedItemMasterIDs.ConvertAll(id => id.ToString());
                if (ItemIDs.Count > 0)
                {
                    oItem = GetItem(DataAccess, ItemIDs[0]);
                }
			}
			return oItem;
		}
	}
}
