/*
 * Holds the state of one configurator session: recorded changes, performance info, input counters,
 * tree mappings, id lists and Guid caches. The overrides of its serialization base class turn this
 * state into one binary stream and back. GetBinarySerialization writes each field in a fixed order
 * and LoadBinarySerialization reads the same order back, so adding, removing or moving a field
 * must change both methods together. Nested dictionaries go through the mapping serializer
 * helpers, each of which writes its own version header, and optional members are marked by a
 * boolean flag or a -1 count.
 */
using System;
using System.Collections.Generic;
using WeltaRia.WebCommon;

namespace WeltaRia.BusinessLogic.SavedState {

    internal class ConfigurationSessionSavedState : WELLERIAWebServicesCommonBinarySerialization {

        #region Serialization

        /// <summary>
        /// Written first; load throws for any stream above this value and, through a separate
        /// literal, for any below 5, so while this is 5 only version-5 streams load.
        /// </summary>
        protected const short _binarySerializeVersion = 5;

        /// <summary>
        /// RecordedChanges and PerformanceInfo are created here because both serialization methods
        /// call into them without a null check; assigning null to either would make those calls
        /// throw.
        /// </summary>
        public RecordedChanges RecordedChanges { get; set; } = new RecordedChanges();

        public WebConfiguratorSessionPerformanceInfo PerformanceInfo { get; set; } = new WebConfiguratorSessionPerformanceInfo();

        /// <summary>
        /// Defaults to DateTime.MinValue until set, and is written and read back as is.
        /// </summary>
        public System.DateTime ConfigurationStartTime { get; set; } = DateTime.MinValue;
        /// <summary>
        /// Saved as an Int32 and cast back with no range check, so renumbering
        /// ConfigurationSessionContexts changes what stored sessions load as.
        /// </summary>
        public ConfigurationSessionContexts MainConfiguratorContext { get; set; }
        public bool HasEnded { get; set; }
        public CommonLibrary.Quotation.LineItemMasterList OutputLineItemMasters { get; set; } = new CommonLibrary.Quotation.LineItemMasterList();
        /// <summary>
        /// The input counters are written with WriteOptimized and read back as Int32 in the same
        /// order.
        /// </summary>
        public int NumAnswerClicks { get; set; }
        public int NumNavClicks { get; set; }
        public int NumAnswerKeyStrokes { get; set; }
        public int NumNavKeyStrokes { get; set; }

        public List<Guid> FullTreeMapping { get; set; }
        public List<Guid> CurrentTreeMapping { get; set; }
        /// <summary>
        /// Each Had flag is written just before its list and does not depend on whether the list is
        /// null; load restores both as written.
        /// </summary>
        public bool HadFullTree { get; set; }
        public bool HadCurrentTree { get; set; }
        /// <summary>
        /// Null and empty differ here: null is stored as count -1, an empty list as count 0.
        /// </summary>
        public List<Guid> MullGroupIds { get; set; }
        public List<Guid> WindowSetIds { get; set; }

        public Dictionary<int, Guid> WindowGroupTipToTipDimensionIDs { get; set; }
        public Dictionary<Guid, Dictionary<int, Guid>> WindowSetStaticPropIDs { get; set; }

        /// <summary>
        /// A null cache is written as -1 and loads back as null, not as an empty dictionary.
        /// </summary>
        public Dictionary<Guid, Dictionary<Guid, Guid>> WindowSetDimensionCache { get; set; }
        public Dictionary<Guid, Dictionary<Guid, Guid>> WrappingQuestionCache { get; set; }
        public Dictionary<Guid, Dictionary<Guid, Guid>> WrappingCategoryCache { get; set; }

        public Dictionary<int, Guid> HorizontalMullExtensibleQuestionsCache { get; set; }
        public Dictionary<int, Guid> VerticalMullExtensibleQuestionsCache { get; set; }

        /// <summary>
        /// Written as a presence flag followed by the string from GetSerialization; when the flag
        /// is false, load leaves this property untouched.
        /// </summary>
        public TouchQuoteParameters TouchQuoteParameters { get; set; }
        public ProductListSelectionParameters InitialProductListSelections { get; set; }
        /// <summary>
        /// Written as a presence flag, with a value following only when one is set.
        /// </summary>
        public int? ConfigurationFavoriteID { get; set; }

        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent) {

            // Kept as Int16 so its width matches ReadOptimizedInt16 on load; the other optimized
            // fields pair with ReadOptimizedInt32.
            Int16 versionCopy = _binarySerializeVersion;


            writer.WriteOptimized(versionCopy);
            // Converted to Int32 to pair with ReadOptimizedInt32 in load.
            writer.WriteOptimized(Convert.ToInt32(MainConfiguratorContext));
            GuidIntGuidMappingSerializer.WriteSerialization(WindowSetStaticPropIDs, writer);
            IntGuidDictonaryMappingSerializer.WriteSerialization(WindowGroupTipToTipDimensionIDs, writer);

            GuidGuidGuidMappingSerializer.WriteSerialization(WindowSetDimensionCache, writer);
            GuidGuidGuidMappingSerializer.WriteSerialization(WrappingQuestionCache, writer);
            GuidGuidGuidMappingSerializer.WriteSerialization(WrappingCategoryCache, writer);
            IntGuidDictonaryMappingSerializer.WriteSerialization(HorizontalMullExtensibleQuestionsCache, writer);
            IntGuidDictonaryMappingSerializer.WriteSerialization(VerticalMullExtensibleQuestionsCache, writer);


            writer.Write(HasEnded);
            writer.Write(ConfigurationStartTime);

            // RecordedChanges writes itself into the same writer, so its bytes sit between the
            // start time and the counters.
            RecordedChanges.GetBinarySerialization(writer);

            writer.WriteOptimized(NumAnswerClicks);
            writer.WriteOptimized(NumNavClicks);
            writer.WriteOptimized(NumAnswerKeyStrokes);
            writer.WriteOptimized(NumNavKeyStrokes);
            writer.Write(HadFullTree);
            GuidListSerializer.WriteSerialization(FullTreeMapping, writer);
            writer.Write(HadCurrentTree);
            GuidListSerializer.WriteSerialization(CurrentTreeMapping, writer);

            if (TouchQuoteParameters != null) {
                writer.Write(true);
                writer.Write(TouchQuoteParameters.GetSerialization());
            } else {
                writer.Write(false);
            }

            ((CommonLibrary.WELLERIABinarySerializationArrayList)OutputLineItemMasters).GetBinarySerialization(writer);

            // Count, then each Guid. For example, two ids write 2 followed by both Guids, while
            // null writes only -1 and load then leaves the list unassigned.
            if (MullGroupIds != null) {
                writer.WriteOptimized(MullGroupIds.Count);
                foreach (Guid item in MullGroupIds) {
                    writer.Write(item);
                }
            } else {
                writer.WriteOptimized(-1);
            }

            if (WindowSetIds != null) {
                writer.WriteOptimized(WindowSetIds.Count);
                foreach (Guid item in WindowSetIds) {
                    writer.Write(item);
                }
            } else {
                writer.WriteOptimized(-1);
            }

            if (InitialProductListSelections != null) {
                writer.Write(true);
                InitialProductListSelections.GetBinarySerialization(writer);
            } else {
                writer.Write(false);
            }

            // Always written, unlike the flagged members around it.
            PerformanceInfo.GetBinarySerialization(writer);

            if (ConfigurationFavoriteID!=null) {
                writer.Write(true);
                writer.WriteOptimized((int)ConfigurationFavoriteID);
            } else {
                writer.Write(false);
            }

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        /// <summary>
        /// Reads fields back in exactly the order GetBinarySerialization wrote them; any difference
        /// in order shifts every later read.
        /// </summary>
        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent) {

            // Both checks throw ApplicationException, so a version-4 or version-6 stream fails
            // before any field is read.
            Int16 ver = reader.ReadOptimizedInt16();
            if (ver > _binarySerializeVersion) {
                throw new System.ApplicationException(SerializationReader.GetVersionMismatchMessage());
            }
            if (ver < 5) {
                throw new System.ApplicationException(SerializationReader.GetVersionMismatchMessage());
            }

            MainConfiguratorContext = (ConfigurationSessionContexts)(reader.ReadOptimizedInt32());
            WindowSetStaticPropIDs = GuidIntGuidMappingSerializer.LoadSerialization(reader);
            WindowGroupTipToTipDimensionIDs = IntGuidDictonaryMappingSerializer.LoadSerialization(reader);

            WindowSetDimensionCache = GuidGuidGuidMappingSerializer.LoadSerialization(reader);
            WrappingQuestionCache = GuidGuidGuidMappingSerializer.LoadSerialization(reader);
            WrappingCategoryCache = GuidGuidGuidMappingSerializer.LoadSerialization(reader);

            HorizontalMullExtensibleQuestionsCache = IntGuidDictonaryMappingSerializer.LoadSerialization(reader);
            VerticalMullExtensibleQuestionsCache = IntGuidDictonaryMappingSerializer.LoadSerialization(reader);

            HasEnded = reader.ReadBoolean();
            ConfigurationStartTime = reader.ReadDateTime();
            // Loads into the existing RecordedChanges instance rather than creating a new one.
            RecordedChanges.LoadBinarySerialization(reader);

            NumAnswerClicks = reader.ReadOptimizedInt32();
            NumNavClicks = reader.ReadOptimizedInt32();
            NumAnswerKeyStrokes = reader.ReadOptimizedInt32();
            NumNavKeyStrokes = reader.ReadOptimizedInt32();
            HadFullTree = reader.ReadBoolean();
            FullTreeMapping = GuidListSerializer.LoadSerialization(reader);
            HadCurrentTree = reader.ReadBoolean();
            CurrentTreeMapping = GuidListSerializer.LoadSerialization(reader);

            if (reader.ReadBoolean()) {
                TouchQuoteParameters tqp = new TouchQuoteParameters();
                tqp.LoadSerialization(reader.ReadString());
                TouchQuoteParameters = tqp;
            }

            ((CommonLibrary.WELLERIABinarySerializationArrayList)OutputLineItemMasters).LoadBinarySerialization(reader);

            //get the mul ids
            int listCount = reader.ReadOptimizedInt32();
            // A count of -1 leaves MullGroupIds unassigned, 0 gives a new empty list, and n reads
            // n Guids.
            if (listCount >= 0) {
                MullGroupIds = new List<Guid>();
                for (int i = 0; i < listCount; i++) {
                    MullGroupIds.Add(reader.ReadGuid());
                }
            }

            listCount = reader.ReadOptimizedInt32();
            if (listCount >= 0) {
                WindowSetIds = new List<Guid>();
                for (int i = 0; i < listCount; i++) {
                    WindowSetIds.Add(reader.ReadGuid());
                }
            }

            if (reader.ReadBoolean()) {
                ProductListSelectionParameters plsp = new ProductListSelectionParameters();
                plsp.LoadBinarySerialization(reader);
                InitialProductListSelections = plsp;
            }

            PerformanceInfo.LoadBinarySerialization(reader);
            if(reader.ReadBoolean()){
                ConfigurationFavoriteID=reader.ReadOptimizedInt32();
            }

            // Only a top-level load closes the reader; a nested call leaves it open for the
            // caller.
            if (!CalledFromParent)
                reader.Close();
        }

        #endregion
    }
}
