using System.Collections.Generic;

namespace WeltaRia
{
    /// <summary>
    /// This class is used to extract the lists of ItemMaster seperately
    /// using the Groups where the ItemMaster belongs
    /// </summary>
    public class ItemGroupExtract
    {
        /// <summary>
        /// Used to get or set unique identifier.
        /// </summary>
        /// <value>the unique identifier of the group</value>
        public int GroupID { get; set; }

        /// <summary>
        /// Used to get or set name.
        /// </summary>
        /// <value>the name of the group for the item list</value>
        public string Name { get; set; }

        /// <summary>
        /// Used to get and set ItemMasterListArray
        /// </summary>
        /// <value>item master list array of Item Master List for a group</value>
        public ItemMasterExtractList ItemMasterExtracts { get; set; }

        /// <summary>
        /// Default constructor for the extract list, sets the group id and the passed in name
        /// </summary>
        public ItemGroupExtract() : this(-1, string.Empty)
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="ItemGroupExtract"/> class.
        /// </summary>
        /// <param name="iGroupID">The group unique identifier.</param>
        /// <param name="sName">Name of the s.</param>
        public ItemGroupExtract(int iGroupID, string sName)
        {
            // Neither constructor sets ItemMasterExtracts, so it stays null until assigned.
            this.GroupID = iGroupID;
            this.Name = sName;
        }

        /// <summary>
        /// Clone method for the item.
        /// </summary>
        /// <returns>
        /// The clone.
        /// </returns>
        public ItemGroupExtract Clone()
        {
            // ItemMasterExtracts is copied by reference. The clone and the original share one
            // list, so changes through either show in both.
            return new ItemGroupExtract
            {
                GroupID = this.GroupID,
                Name = this.Name,
                ItemMasterExtracts = this.ItemMasterExtracts
            };
        }

        /// <summary>
        /// Returns a <see cref="T:System.String" /> that represents this instance.
        /// </summary>
        /// <returns>
        /// A <see cref="T:System.String" /> that represents this instance.
        /// </returns>
        public override string ToString()
        {
            // This returns null if Name was set to null; the parameterless constructor starts it
            // empty.
            return this.Name;
        }
    }

    /// <summary>
    /// This class is an array list of the item group extracts
    /// </summary>
    public class ItemGroupExtractList : List<ItemGroupExtract>
    {
        /// <summary>
        /// Clone method for the item.
        /// </summary>
        /// <returns>
        /// The clone.
        /// </returns>
        public ItemGroupExtractList Clone()
        {
            // Each extract is cloned, but as in ItemGroupExtract.Clone, their ItemMasterExtracts
            // lists stay shared with the originals.
            ItemGroupExtractList newList = new ItemGroupExtractList();
            foreach (ItemGroupExtract ige in this)
            {
                newList.Add(ige.Clone());
            }

            return newList;
        }
    }
}
