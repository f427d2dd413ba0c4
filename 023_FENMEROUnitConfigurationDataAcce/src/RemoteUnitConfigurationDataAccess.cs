/*
 * Loads a line item master's unit configuration through a DataAccess built from a SQL connection
 * string and blob provider settings. The result is returned either as zipped native bytes or as a
 * string. Data that came from a hash code is decoded by UnitConfigurationHelper, which may receive
 * a line item ID tree read from a parent-to-child mapping. Data that did not come from a hash code
 * is used as it is. After loading, whichever form is missing is filled in by zipping or unzipping
 * the other. UnitConfigurationResult carries one of the two forms from the data layer.
 */
using System;
using System.Runtime.Remoting.Messaging;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;

namespace FENMERO.UnitConfigurationDataAccess
{
    public class RemoteUnitConfigurationDataAccess : IUnitConfigurationDataAccess
    {
        /// <summary>
        /// The provider value is cast numerically to BlobConfiguration.ProviderTypes, so the two
        /// enums must keep matching values.
        /// </summary>
        public RemoteUnitConfigurationDataAccess(RemoteUnitConfigurationDataAccessConfiguration configuration)
        {
            _configuration = configuration;
            _dataAccess =
                new DataAccess(new Configuration(new Configuration.SqlConfiguration(_configuration.ConnectionString),
                                                 new Configuration.BlobConfiguration(
                                                     (Configuration.BlobConfiguration.ProviderTypes)configuration.UnitConfigurationProvider,
                                                     configuration.UnitConfigurationLocation,
                                                     configuration.UnitConfigurationToken,
                                                     configuration.UnitConfigurationKey)));
        }

        private readonly RemoteUnitConfigurationDataAccessConfiguration _configuration;
        private readonly DataAccess _dataAccess;

        public string DatabaseLocation => _configuration.ConnectionString;

        public bool EnablePOFunctionality => _configuration.EnablePOFunctionality;

        /// <summary>
        /// This overload never loads canceled lines, because it passes false for
        /// LoadForCanceledLines.
        /// </summary>
        public byte[] UnitConfigurationNative(clsLineItemMaster LineItemMaster, bool FixUnitConfigIfAppropriate,
                                              out bool NeedFixUnitConfig)
        {
            return (byte[]) ObtainUnitConfiguration(LineItemMaster, true, FixUnitConfigIfAppropriate,
                                                    out NeedFixUnitConfig, false);
        }


        public byte[] UnitConfigurationNative(clsLineItemMaster LineItemMaster, bool FixUnitConfigIfAppropriate,
                                              out bool NeedFixUnitConfig, bool LoadForCanceledLines)
        {
            return (byte[]) ObtainUnitConfiguration(LineItemMaster, true, FixUnitConfigIfAppropriate,
                                                    out NeedFixUnitConfig, LoadForCanceledLines);
        }

        /// <summary>
        /// This overload always asks for the fix to be applied and discards the need-fix result.
        /// </summary>
        public string UnitConfiguration(clsLineItemMaster LineItemMaster)
        {
            bool NotUsed;
            return (string) ObtainUnitConfiguration(LineItemMaster, false, true, out NotUsed, false);
        }

        /// <summary>
        /// Returns a byte[] when AsZipped is true and a string otherwise, so each public caller
        /// casts to the type matching the flag it passed.
        /// </summary>
        private object ObtainUnitConfiguration(clsLineItemMaster LineItemMaster, bool AsZipped, bool FixUnitConfigIfAppropriate,
                                               out bool NeedFixUnitConfig, bool LoadForCanceledLines)
        {
            NeedFixUnitConfig = false;

            string unitConfiguration;
            byte[] unitConfigNative;
            var unitConfigResult = _dataAccess.ObtainUnitConfiguration(LineItemMaster.LineItemMasterID);

            // Hash-sourced bytes are decoded against the line item master by the helper. Other
            // results are taken directly from the result object.
            if (unitConfigResult.FromHashCode)
            {
                var unitConfigurationNative = unitConfigResult.UnitConfigurationNative;
                LineItemIDList LIDList = null;

                // The ID tree is queried only when the master has no line items loaded and a fix
                // is wanted. Otherwise null is passed to the helper.
                if (LineItemMaster.LineItems.Count == 0 && FixUnitConfigIfAppropriate)
                {
                    LIDList = AcquireLineItemIDListForLineItemMaster(LineItemMaster);
                }

                UnitConfigurationHelper.LoadUnitConfigurationFromBinaryData(
                    unitConfigurationNative,
                    LineItemMaster,
                    LIDList,
                    AsZipped ? DesiredUnitConfigurationFormat.Native : DesiredUnitConfigurationFormat.XML,
                    FixUnitConfigIfAppropriate,
                    out unitConfiguration,
                    out unitConfigNative,
                    EnablePOFunctionality, 
                    LoadForCanceledLines
                    );

                // For example, with no fix requested and a ten-byte native result, this is true.
                // Whenever a fix was requested, it is false.
                NeedFixUnitConfig = !FixUnitConfigIfAppropriate
                                    && (unitConfigNative != null && unitConfigNative.Length > 0
                                        || !string.IsNullOrEmpty(unitConfiguration));
            }
            else
            {
                unitConfiguration = unitConfigResult.UnitConfiguration;
                unitConfigNative = unitConfigResult.UnitConfigurationNative;
            }

            // If both forms are empty, nothing is converted, and the caller gets null or an empty
            // value.
            if (AsZipped)
            {
                if ((unitConfigNative == null || unitConfigNative.Length == 0) && !string.IsNullOrEmpty(unitConfiguration))
                {
                    unitConfigNative = Zip.ZipData(unitConfiguration);
                }
            }
            else
            {
                if (string.IsNullOrEmpty(unitConfiguration) && unitConfigNative != null && unitConfigNative.Length > 0)
                {
                    unitConfiguration = Zip.UnZipData(unitConfigNative);
                }
            }

            if (AsZipped)
            {
                return unitConfigNative;
            }
            return unitConfiguration;
        }

        /// <summary>
        /// Entries in the mapping keyed by the master's ID are the top-level line items. Each
        /// becomes a LineItemID whose descendants are attached recursively. An empty mapping, or
        /// one without the master's ID, yields an empty list.
        /// </summary>
        private LineItemIDList AcquireLineItemIDListForLineItemMaster(clsLineItemMaster LineItemMaster)
        {
            var lidList = new LineItemIDList();
            var parentToChildMapping = _dataAccess.AcquireLineItemIDsForLineItemMaster(LineItemMaster.LineItemMasterID);
            if (parentToChildMapping.Keys.Count == 0)
            {
                return lidList;
            }

            if (parentToChildMapping.ContainsKey(LineItemMaster.LineItemMasterID))
            {
                foreach (var parentLineItemID in parentToChildMapping[LineItemMaster.LineItemMasterID])
                {
                    var LID = new LineItemID();
                    LID.ParentLineItemID = parentLineItemID;
                    AddChildren(LID, parentToChildMapping);
                    lidList.Add(LID);
                }
            }

            return lidList;
        }

        private void AddChildren(LineItemID oLID,
                                 System.Collections.Generic.Dictionary<System.Guid, System.Collections.Generic.List<System.Guid>> ParentToChildMapping)
        {
            // An ID with no entry in the mapping is a leaf and gets no children.
            if (!ParentToChildMapping.ContainsKey(oLID.ParentLineItemID))
            {
                return;
            }
            foreach (var childLineItemID in ParentToChildMapping[oLID.ParentLineItemID])
            {
                var childLID = new LineItemID();
                childLID.ParentLineItemID = childLineItemID;
                AddChildren(childLID, ParentToChildMapping);
                // Each child is attached only after its own subtree has been built, so the tree's
                // depth follows the mapping's depth.
                oLID.ChildIDs.Add(childLID);
            }
        }
    }

    /// <summary>
    /// Holds one of two forms of the configuration. The byte constructor can mark hash origin,
    /// while the string constructor always clears that mark.
    /// </summary>
    public class UnitConfigurationResult
    {
        /// <summary>
        /// Leaves both forms null and FromHashCode false, so HasData is false.
        /// </summary>
        public UnitConfigurationResult()
        {
        }

        public UnitConfigurationResult(byte[] result, bool fromHashCode)
        {
            UnitConfigurationNative = result;
            UnitConfiguration = null;
            FromHashCode = fromHashCode;
        }

        public UnitConfigurationResult(string result)
        {
            UnitConfiguration = result;
            UnitConfigurationNative = null;
            FromHashCode = false;
        }

        /// <summary>
        /// True when either the string or the byte form holds at least one element.
        /// </summary>
        public bool HasData =>
            !string.IsNullOrEmpty(UnitConfiguration) ||
            UnitConfigurationNative != null && UnitConfigurationNative.Length > 0;

        public byte[] UnitConfigurationNative { get; }
        public string UnitConfiguration { get; }
        public bool FromHashCode { get; }
    }
}
