using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.IO;

using ZALDETIA.CommonLibrary;
using WeltaRia;
using TraceTool;

namespace WeltaRia.Data
{
    internal partial class DataAccessStatic
    {
        /// <summary>
        /// Writes any exceptions loading the PKCache to the error trace, titled with the DLL name
        /// </summary>
        internal static void WritePKCacheError(PKDLLInfoByVersion pkData, Exception error, ParadigmPlusAppConfig configs)
        {
            // pkData and error must be non-null when logging is enabled; a null configs disables
            // logging.
            if (configs != null && configs.LogPKCacheLoadingErrors)
                TTrace.Error.Send(pkData.BaseDLLName, error.Message + Environment.NewLine + error.Source + Environment.NewLine + error.StackTrace);
        }

        /// <summary>
        /// Record in the TraceUtility whether supporting PK info was obtained from the Cache or loaded from FileSystem
        /// </summary>
        internal static void LogPKCacheHitOrMiss(PKDLLTypes dllType, string dllID, bool cacheHit, object cachedObj, ParadigmPlusAppConfig config, bool creatingPKCache, int brandID, List<PKDLLTypes> pkCacheExclusions)
        {
            // Passing -1 as mruNumber leaves the MRU number out of the hit message.
            LogPKCacheHitOrMiss(dllType, dllID, cacheHit, cachedObj, config, creatingPKCache, brandID, pkCacheExclusions, -1);
        }
        internal static void LogPKCacheHitOrMiss(PKDLLTypes dllType, string dllID, bool cacheHit, object cachedObj, ParadigmPlusAppConfig config, bool creatingPKCache, int brandID, List<PKDLLTypes> pkCacheExclusions, int mruNumber)
        {
            // Nothing is logged while the PK cache is being created, whatever the logging options
            // say.
            if (!creatingPKCache)
            {
                // LogPKCacheUsage is a flags value, so hit, miss and add logging are each switched
                // on independently.
                if (cacheHit
                    && (config.LogPKCacheUsage & ParadigmPlusAppConfig.PKCacheLogUsageOptions.LogPKCacheHitMessages) == ParadigmPlusAppConfig.PKCacheLogUsageOptions.LogPKCacheHitMessages)
                {
                    string message;
                    // With a cached object the message names the file of the assembly that defines
                    // its type; otherwise it falls back to the brand, e.g. "Brand12;
                    // ID/Class=abc".
                    if (cachedObj != null)
                        message = Path.GetFileName(cachedObj.GetType().Assembly.Location);
                    else
                        message = "Brand" + brandID;

                    message += "; ID/Class=" + dllID;
                    if (mruNumber != -1)
                        message += "; New MRUNumber=" + mruNumber;

                    TTrace.Debug.Send("PKCacheHit: " + dllType.ToString(), message);
                }
                else if (!cacheHit
                    && (config.LogPKCacheUsage & ParadigmPlusAppConfig.PKCacheLogUsageOptions.LogPKCacheMissMessages) == ParadigmPlusAppConfig.PKCacheLogUsageOptions.LogPKCacheMissMessages
                    && !pkCacheExclusions.Contains(dllType))  // cacheHit == false here
                {
                    string message;
                    if (cachedObj != null)
                        message = Path.GetFileName(cachedObj.GetType().Assembly.Location);
                    else
                        message = "Brand" + brandID;

                    message += "; ID/Class=" + dllID;

                    TTrace.Warning.Send("PKCacheMiss: " + dllType.ToString(), message);
                }
            }
        }

        internal static void LogPKCacheClassAdd(PKDLLTypes dllType, string dllID, object cachedObj, ParadigmPlusAppConfig config, int brandID, int mruNumber)
        {
            if ((config.LogPKCacheUsage & ParadigmPlusAppConfig.PKCacheLogUsageOptions.LogPKCacheClassAdd) == ParadigmPlusAppConfig.PKCacheLogUsageOptions.LogPKCacheClassAdd)
            {
                string message;
                if (cachedObj != null)
                    message = Path.GetFileName(cachedObj.GetType().Assembly.Location);
                else
                    message = "Brand" + brandID;

                message += "; ID/Class=" + dllID;
                // -1 means no MRU number to report.
                if (mruNumber != -1)
                    message += "; MRUNumber=" + mruNumber;

                TTrace.Debug.Send("ClassAddedToCache: " + dllType.ToString(), message);
            }
        }


        internal static void TrimTree(System.Collections.IList tree, HashSet<int> includedTreeIDs)
        {
            // Passing null for skipTreeIDs means no node is skipped.
            TrimTree(tree, includedTreeIDs, null);
        }

        /// <summary>
        /// Recursively check all nodes in tree.Children and remove any leaf node who's ID is NOT in includedTreeIDs
        /// This trimmed is recursive as itterates through all branches of tree
        /// </summary>
        /// <param name="tree">IList of NormalTreeNodes; updated by reference</param>
        /// <param name="includedTreeIDs">HashSet(int) of node IDs to be included; not updated</param>  
        /// <param name="skipTreeIDs">HashSet(int) of node IDs to skip over; not updated (but also, not checked if ID also in includedTreeIDs)</param>  
        internal static void TrimTree(System.Collections.IList tree, HashSet<int> includedTreeIDs, HashSet<int> skipTreeIDs)
        {
            //  Run through tree in reverse so indexing works even while deleting 
            for (int i = tree.Count - 1; i >= 0; i--)
            {
                // Every item must be a NormalTreeNode; any other item throws InvalidCastException.
                NormalTreeNode node = (NormalTreeNode)tree[i];

                // A skipped node is neither trimmed nor removed, and neither are its descendants,
                // whatever their IDs.
                if (skipTreeIDs != null && skipTreeIDs.Contains(node.ID))
                    continue;

                // Children are trimmed before the parent's own check, so a parent whose children
                // were all removed is itself removed in the same pass when its ID is not included.
                if (node.Children != null)
                    TrimTree(node.Children, includedTreeIDs, skipTreeIDs);

                // A node outside includedTreeIDs is kept while any descendant survived the
                // recursive trim, so ancestors of included nodes stay in the tree.
                if (!includedTreeIDs.Contains(node.ID))
                {
                    if (node.Children == null || node.Children.Count == 0)//remove all empty child nodes
                        tree.RemoveAt(i);
                }
            }
        }

        internal static void SetupCommandForExtensibleMullOptions(IDbCommand mySqlCommand, IDbConnection PPlusConnection, int WSID, MullOrientations type)
        {
            // The command text is not set here and must be assigned by the caller, using the @WSID
            // and @Orientation names.
            mySqlCommand.Connection = PPlusConnection;
            mySqlCommand.CommandType = CommandType.Text;
            mySqlCommand.CommandTimeout = 900; //15 minutes, plenty of time. 

            //WorkingSKUID
            IDbDataParameter param = mySqlCommand.CreateParameter();
            param.ParameterName = "@WSID";
            param.DbType = DbType.Int32;
            param.Value = WSID;
            mySqlCommand.Parameters.Add(param);

            //Mull Type
            param = mySqlCommand.CreateParameter();
            param.ParameterName = "@Orientation";
            param.DbType = DbType.Int32;
            // The orientation is sent as its underlying integer value, matching the Int32
            // parameter type.
            param.Value = Convert.ToInt32(type);
            mySqlCommand.Parameters.Add(param);
        }
    }
}
