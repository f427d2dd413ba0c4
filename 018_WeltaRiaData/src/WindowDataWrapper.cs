using System;
using System.Collections.Generic;
using ZALDETIA.CommonLibrary;
using WeltaRia.WebCommon;
using CustomExtensions;

namespace WeltaRia.Data
{
    /// <summary>
    /// Specialized wrapper for return all lists for the Active Set
    /// </summary>
    public class WindowDataWrapper : WELLERIABinarySerializationWithTag
    {
        /// <summary>
        /// Version for Binary Serializing
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;

        public QuestionGroupList Questions { get; set; }
        public DimensionList Dimensions { get; set; }
        public SystemSettingList SystemSettings { get; set; }
        public DetachedAnswerList DetachedAnswers { get; set; }
        public int WrapID { get; set; }
        public WindowObjectTypes ObjectType {get; set;}
        public WrappingQAGroup WrappingQAGroup { get; set; }

        protected override void GetBinarySerialization(WeltaRia.WebCommon.SerializationWriter writer,
                               bool CalledFromParent, IWTSBinarySerializationTag tag)
        {
            // The incoming tag must be a PKDataSerializationTag or this cast throws. Only its
            // Translator is reused, and each section gets a new tag naming the tables to translate
            // for that list.
            PKDataSerializationTag pkTag = (PKDataSerializationTag)tag;

            //Write the version number
            writer.WriteOptimized(m_iBinarySerializeVersion); //1

            #region Questions
            // A null list is written as a single false flag. An empty list is written as true
            // followed by a zero count, so on load it comes back as an empty list rather than
            // null.
            if (this.Questions != null)
            {
                //Signify that we are serializing with tag data
                writer.Write(true);
                // Question groups here carry hints for window questions, their options and
                // detached answers. The list serializer passes the tag unchanged to every group.
                QuestionGroupListBinarySerializer.GetBinarySerialization(writer, true,
                    this.Questions, new PKDataSerializationTag(pkTag.Translator,
                        new List<TranslationTables> { TranslationTables.WindowQuestion, TranslationTables.WindowQuestionOption, TranslationTables.DetachedAnswer }));
            }
            else
            {
                //Signify that we are serializing WITHOUT tag data
                writer.Write(false);
            }
            #endregion

            #region Dimensions
            if (this.Dimensions != null)
            {
                //Signify that we are serializing with tag data
                writer.Write(true);
                DimensionListBinarySerializer.GetBinarySerialization(writer, true,
                    this.Dimensions, new PKDataSerializationTag(pkTag.Translator,
                        new List<TranslationTables> { TranslationTables.WindowDimensions, TranslationTables.WindowDimensionAnswers }));
            }
            else
            {
                //Signify that we are serializing WITHOUT tag data
                writer.Write(false);
            }
            #endregion

            #region SystemSettings
            if (this.SystemSettings != null)
            {
                //Signify that we are serializing with tag data
                writer.Write(true);
                // System settings get the caller's tag as it is, with no table list of their own.
                SystemSettingListBinarySerializer.GetBinarySerialization(writer, true, this.SystemSettings, (PKDataSerializationTag)tag);
            }
            else
            {
                //Signify that we are serializing WITHOUT tag data
                writer.Write(false);
            }
            #endregion

            #region DetachedAnswers
            if (this.DetachedAnswers != null)
            {
                //Signify that we are serializing with tag data
                writer.Write(true);
                DetachedAnswerListBinarySerializer.GetBinarySerialization(writer, true,
                    this.DetachedAnswers, new PKDataSerializationTag(pkTag.Translator,
                        new List<TranslationTables> { TranslationTables.DetachedAnswer }));
            }
            else
            {
                //Signify that we are serializing WITHOUT tag data
                writer.Write(false);
            }
            #endregion

            #region WrappingQuestionGroup
            if (this.WrappingQAGroup != null)
            {
                //Signify that we are serializing with tag data
                writer.Write(true);
                WrappingQAGroupBinarySerializer.GetBinarySerialization(writer, true, this.WrappingQAGroup, new PKDataSerializationTag(pkTag.Translator, new List<TranslationTables> { TranslationTables.WrappingQAGroups }));
            }
            else
            {
                //Signify that we are serializing WITHOUT tag data
                writer.Write(false);
            }
            #endregion
            // These two trailing values are always written, whatever the sections held, and must
            // stay after the WrappingQAGroup section to match the read order.
            writer.WriteOptimized(this.WrapID);
            // ObjectType goes into the stream as its integer value. Renumbering WindowObjectTypes
            // members would change how stored data is read back.
            writer.WriteOptimized((int)this.ObjectType);
            // With CalledFromParent false this finishes the writer and hands back the bytes.
            // Nested calls pass true so the parent keeps writing to the same stream.
            SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(WeltaRia.WebCommon.SerializationReader reader,
                             bool CalledFromParent, IWTSBinarySerializationTag tag)
        {
            //Get and disregard the CURRENT version.  If this version is ahead, need to update database.
            //This may be an issue if browser is not cleared since we save to SESSION
            reader.ReadOptimizedInt16();

            #region Questions
            // Each optional section starts with a presence flag. A false flag leaves the property
            // at its current value, null on a fresh instance, and nothing more is read for it.
            if (reader.ReadBoolean()) //Questions not null
            {
                // The loaders pass the caller's tag through unchanged instead of building per-list
                // table hints the way the writer does.
                this.Questions = QuestionGroupListBinarySerializer.LoadBinarySerialization(reader, true, (PKDataSerializationTag)tag);
            }
            #endregion

            #region Dimensions
            if (reader.ReadBoolean()) //Dimensions not null
            {
                this.Dimensions = DimensionListBinarySerializer.LoadBinarySerialization(reader, true, (PKDataSerializationTag)tag);
            }
            #endregion

            #region System Settings
            if (reader.ReadBoolean()) //SystemSettings not null
            {
                this.SystemSettings = SystemSettingListBinarySerializer.LoadBinarySerialization(reader, true, (PKDataSerializationTag)tag);
            }
            #endregion

            #region DetachedAnswers
            if (reader.ReadBoolean()) //DetachedAnswers not null
            {
                this.DetachedAnswers = DetachedAnswerListBinarySerializer.LoadBinarySerialization(reader, true, (PKDataSerializationTag)tag);
            }
            #endregion

            #region WrappingQAGroup
            if (reader.ReadBoolean()) //WrappingQuestionGroup is not null
            {
                this.WrappingQAGroup = WrappingQAGroupBinarySerializer.LoadBinarySerialization(reader, true, (PKDataSerializationTag)tag);
            }
            #endregion

            // WrapID and ObjectType are read after all five optional sections, so they can only be
            // reached once every present section has been consumed in full. Moving either write or
            // read alone would misread the stream.
            this.WrapID = reader.ReadOptimizedInt32();
            // The integer is cast back without a range check, so a value with no matching
            // WindowObjectTypes member still loads as that raw number.
            this.ObjectType = (WindowObjectTypes)reader.ReadOptimizedInt32();
            // Only the outermost call closes the reader. Nested calls pass true so the shared
            // stream stays open for the fields that follow.
            if (!CalledFromParent)
                reader.Close();
        }
    }

    /// <summary>
    /// Specialized wrapper for return all lists for the Window Set
    /// </summary>
    public class WindowSetDataWrapper : WELLERIABinarySerializationWithTag
    {
        /// <summary>
        /// Version for Binary Serializing
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;

        public QuestionList Questions { get; set; }
        public DimensionList Dimensions { get; set; }
        public SystemSettingList SystemSettings { get; set; }

        protected override void GetBinarySerialization(WeltaRia.WebCommon.SerializationWriter writer,
                               bool CalledFromParent, IWTSBinarySerializationTag tag)
        {
            // Same layout as WindowDataWrapper but with only three sections and no trailing WrapID
            // or ObjectType. The two streams are not interchangeable.
            PKDataSerializationTag pkTag = (PKDataSerializationTag)tag;

            //Write the version number
            writer.WriteOptimized(m_iBinarySerializeVersion); //1

            #region Questions
            if (this.Questions != null)
            {
                //Signify that we are serializing with tag data
                writer.Write(true);
                // The question list here is tagged for the advanced measure and advanced measure
                // option tables.
                QuestionListBinarySerializer.GetBinarySerialization(writer, true,
                    this.Questions, new PKDataSerializationTag(pkTag.Translator,
                        new List<TranslationTables> { TranslationTables.AdvancedMeasure, TranslationTables.AdvancedMeasureOption }));
            }
            else
            {
                //Signify that we are serializing WITHOUT tag data
                writer.Write(false);
            }
            #endregion

            #region Dimensions
            if (this.Dimensions != null)
            {
                //Signify that we are serializing with tag data
                writer.Write(true);
                // Dimensions here use the plain dimension tables, unlike the window dimension
                // tables used by WindowDataWrapper.
                DimensionListBinarySerializer.GetBinarySerialization(writer, true,
                    this.Dimensions, new PKDataSerializationTag(pkTag.Translator,
                        new List<TranslationTables> { TranslationTables.Dimensions, TranslationTables.DimensionAnswers }));
            }
            else
            {
                //Signify that we are serializing WITHOUT tag data
                writer.Write(false);
            }
            #endregion

            #region SystemSettings
            if (this.SystemSettings != null)
            {
                //Signify that we are serializing with tag data
                writer.Write(true);
                SystemSettingListBinarySerializer.GetBinarySerialization(writer, true, this.SystemSettings, (PKDataSerializationTag)tag);
            }
            else
            {
                //Signify that we are serializing WITHOUT tag data
                writer.Write(false);
            }
            #endregion

            // Nothing follows the last section, so the reader must stop after SystemSettings.
            SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(WeltaRia.WebCommon.SerializationReader reader,
                             bool CalledFromParent, IWTSBinarySerializationTag tag)
        {
            //Get and disregard the CURRENT version.  If this version is ahead, need to update database.
            //This may be an issue if browser is not cleared since we save to SESSION
            reader.ReadOptimizedInt16();

            #region Questions
            if (reader.ReadBoolean()) //Questions not null
            {
                this.Questions = QuestionListBinarySerializer.LoadBinarySerialization(reader, true, (PKDataSerializationTag)tag);
            }
            #endregion

            #region Dimensions
            if (reader.ReadBoolean()) //Dimensions not null
            {
                this.Dimensions = DimensionListBinarySerializer.LoadBinarySerialization(reader, true, (PKDataSerializationTag)tag);
            }
            #endregion

            #region System Settings
            if (reader.ReadBoolean()) //SystemSettings not null
            {
                this.SystemSettings = SystemSettingListBinarySerializer.LoadBinarySerialization(reader, true, (PKDataSerializationTag)tag);
            }
            #endregion

            // Closing is left to the outermost caller, as in every wrapper here.
            if (!CalledFromParent)
                reader.Close();
        }
    }

    /// <summary>
    /// Specialized wrapper for returning both the pattern and the questions in the GrilleApp Pattern Editor
    /// </summary>
    public class GrillePatternDataWrapper : WELLERIABinarySerializationWithTag
    {
        /// <summary>
        /// Version for Binary Serializing
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;

        public QuestionList Questions { get; set; }

        protected override void GetBinarySerialization(WeltaRia.WebCommon.SerializationWriter writer,
                               bool CalledFromParent, IWTSBinarySerializationTag tag)
        {
            PKDataSerializationTag pkTag = (PKDataSerializationTag)tag;

            //Write the version number
            writer.WriteOptimized(m_iBinarySerializeVersion); //1

            #region Questions
            if (this.Questions != null)
            {
                //Signify that we are serializing with tag data
                writer.Write(true);
                // The stream has the same shape as GrilleAppDataWrapper. Only the table hints
                // differ, here measure and measure option.
                QuestionListBinarySerializer.GetBinarySerialization(writer, true,
                    this.Questions, new PKDataSerializationTag(pkTag.Translator,
                        new List<TranslationTables> { TranslationTables.Measure, TranslationTables.MeasureOption }));
            }
            else
            {
                //Signify that we are serializing WITHOUT tag data
                writer.Write(false);
            }
            #endregion

            SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(WeltaRia.WebCommon.SerializationReader reader,
                             bool CalledFromParent, IWTSBinarySerializationTag tag)
        {
            //Get and disregard the CURRENT version.  If this version is ahead, need to update database.
            //This may be an issue if browser is not cleared since we save to SESSION
            reader.ReadOptimizedInt16();

            #region Questions
            if (reader.ReadBoolean()) //Questions not null
            {
                this.Questions = QuestionListBinarySerializer.LoadBinarySerialization(reader, true, (PKDataSerializationTag)tag);
            }
            #endregion

            if (!CalledFromParent)
                reader.Close();
        }
    }

    /// <summary>
    /// Specialized wrapper for returning both the pattern and the questions and answers in the GrilleApp Pattern Editor
    /// </summary>
    public class GrilleAppDataWrapper : WELLERIABinarySerializationWithTag
    {
        /// <summary>
        /// Version for Binary Serializing
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;

        public QuestionList Questions { get; set; }

        protected override void GetBinarySerialization(WeltaRia.WebCommon.SerializationWriter writer,
                               bool CalledFromParent, IWTSBinarySerializationTag tag)
        {
            PKDataSerializationTag pkTag = (PKDataSerializationTag)tag;

            //Write the version number
            writer.WriteOptimized(m_iBinarySerializeVersion); //1

            #region Questions
            if (this.Questions != null)
            {
                //Signify that we are serializing with tag data
                writer.Write(true);
                // The table hints here are opportunity area and answer, and they are the only
                // thing that differs from GrillePatternDataWrapper.
                QuestionListBinarySerializer.GetBinarySerialization(writer, true,
                    this.Questions, new PKDataSerializationTag(pkTag.Translator,
                        new List<TranslationTables> { TranslationTables.OpptyArea, TranslationTables.Answers }));
            }
            else
            {
                //Signify that we are serializing WITHOUT tag data
                writer.Write(false);
            }
            #endregion

            SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(WeltaRia.WebCommon.SerializationReader reader,
                             bool CalledFromParent, IWTSBinarySerializationTag tag)
        {
            //Get and disregard the CURRENT version.  If this version is ahead, need to update database.
            //This may be an issue if browser is not cleared since we save to SESSION
            reader.ReadOptimizedInt16();

            #region Questions
            if (reader.ReadBoolean()) //Questions not null
            {
                this.Questions = QuestionListBinarySerializer.LoadBinarySerialization(reader, true, (PKDataSerializationTag)tag);
            }
            #endregion

            if (!CalledFromParent)
                reader.Close();
        }
    }

    /// <summary>
    /// Specialized wrapper for returning both the question groups in the QuestionGroup Editor
    /// </summary>
    public class WrappingDataWrapper : WELLERIABinarySerializationWithTag
    {
        /// <summary>
        /// Version for Binary Serializing
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;

        public QuestionGroupList Questions { get; set; }

        protected override void GetBinarySerialization(WeltaRia.WebCommon.SerializationWriter writer,
                               bool CalledFromParent, IWTSBinarySerializationTag tag)
        {
            PKDataSerializationTag pkTag = (PKDataSerializationTag)tag;

            //Write the version number
            writer.WriteOptimized(m_iBinarySerializeVersion); //1

            #region Questions
            if (this.Questions != null)
            {
                //Signify that we are serializing with tag data
                writer.Write(true);
                // Question groups here are tagged for question, question option and wrapping
                // question group tables.
                QuestionGroupListBinarySerializer.GetBinarySerialization(writer, true,
                    this.Questions, new PKDataSerializationTag(pkTag.Translator,
                        new List<TranslationTables> { TranslationTables.Questions, TranslationTables.QuestionOption, TranslationTables.WrappingQuestionGroups }));
            }
            else
            {
                //Signify that we are serializing WITHOUT tag data
                writer.Write(false);
            }
            #endregion

            SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(WeltaRia.WebCommon.SerializationReader reader,
                             bool CalledFromParent, IWTSBinarySerializationTag tag)
        {
            //Get and disregard the CURRENT version.  If this version is ahead, need to update database.
            //This may be an issue if browser is not cleared since we save to SESSION
            reader.ReadOptimizedInt16();

            #region Questions
            if (reader.ReadBoolean()) //Questions not null
            {
                this.Questions = QuestionGroupListBinarySerializer.LoadBinarySerialization(reader, true, (PKDataSerializationTag)tag);
            }
            #endregion

            if (!CalledFromParent)
                reader.Close();
        }
    }

    /// <summary>
    /// Specialized wrapper for returning the dimensions of dimension groups
    /// </summary>
    public class WindowGroupDataWrapper : WELLERIABinarySerializationWithTag
    {
        /// <summary>
        /// Version for Binary Serializing
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;

        public DimensionList Dimensions { get; set; }

        protected override void GetBinarySerialization(WeltaRia.WebCommon.SerializationWriter writer,
                               bool CalledFromParent, IWTSBinarySerializationTag tag)
        {
            PKDataSerializationTag pkTag = (PKDataSerializationTag)tag;

            //Write the version number
            writer.WriteOptimized(m_iBinarySerializeVersion); //1

            #region Dimensions
            if (this.Dimensions != null)
            {
                //Signify that we are serializing with tag data
                writer.Write(true);
                // Dimensions here are tagged for the dimension group tables.
                DimensionListBinarySerializer.GetBinarySerialization(writer, true,
                    this.Dimensions, new PKDataSerializationTag(pkTag.Translator,
                        new List<TranslationTables> { TranslationTables.WindowDimensionGroups, TranslationTables.DimensionGroupDimension}));
            }
            else
            {
                //Signify that we are serializing WITHOUT tag data
                writer.Write(false);
            }
            #endregion

            SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(WeltaRia.WebCommon.SerializationReader reader,
                             bool CalledFromParent, IWTSBinarySerializationTag tag)
        {
            //Get and disregard the CURRENT version.  If this version is ahead, need to update database.
            //This may be an issue if browser is not cleared since we save to SESSION
            reader.ReadOptimizedInt16();

            #region Dimensions
            if (reader.ReadBoolean()) //Dimensions not null
            {
                this.Dimensions = DimensionListBinarySerializer.LoadBinarySerialization(reader, true, (PKDataSerializationTag)tag);
            }
            #endregion

            if (!CalledFromParent)
                reader.Close();
        }
    }

    /// <summary>
    /// Every list serializer writes the same shape: a version, then an item count, then each item
    /// written by its item serializer with CalledFromParent true.
    /// </summary>
    internal static class SystemSettingListBinarySerializer
    {
        /// <summary>
        /// Version for Binary Serializing
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;
        public static byte[] GetBinarySerialization(WeltaRia.WebCommon.SerializationWriter writer, bool CalledFromParent, SystemSettingList input, PKDataSerializationTag pkTag)
        {
            //Write the version number
            writer.WriteOptimized(m_iBinarySerializeVersion); //1

            //Write the count of items in the list
            writer.WriteOptimized(input.Count);

            foreach (SystemSetting item in input)
            {
                SystemSettingBinarySerializer.GetBinarySerialization(writer, true, item, pkTag);
            }

            // Returns the bytes only when this is the outermost call. Nested calls leave the
            // writer open for the caller.
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        public static SystemSettingList LoadBinarySerialization(WeltaRia.WebCommon.SerializationReader reader, bool CalledFromParent, PKDataSerializationTag pkTag)
        {
            // The list is created before anything is read, so a count of zero returns an empty
            // list, not null.
            SystemSettingList output = new SystemSettingList();

            //Get and disregard the CURRENT version.  If this version is ahead, need to update database.
            //This may be an issue if browser is not cleared since we save to SESSION
            reader.ReadOptimizedInt16();

            // No upper bound is checked here. The loop runs as many times as the stored count
            // says.
            int count = reader.ReadOptimizedInt32();

            for (int i = 0; i < count; i++)
            {
                // Items are added in stream order, which matches the order they were enumerated
                // when written.
                output.Add(SystemSettingBinarySerializer.LoadBinarySerialization(reader, true, pkTag));
            }
            if (!CalledFromParent)
                reader.Close();

            return output;
        }
    }

    internal static class DimensionListBinarySerializer
    {
        /// <summary>
        /// Version for Binary Serializing
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;
        public static byte[] GetBinarySerialization(WeltaRia.WebCommon.SerializationWriter writer, bool CalledFromParent, DimensionList input, PKDataSerializationTag pkTag)
        {
            //Write the version number
            writer.WriteOptimized(m_iBinarySerializeVersion); //1

            //Write the count of items in the list
            writer.WriteOptimized(input.Count);

            foreach (Dimension item in input)
            {
                // Each dimension shares the list's tag and the open writer.
                DimensionBinarySerializer.GetBinarySerialization(writer, true, item, pkTag);
            }

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        public static DimensionList LoadBinarySerialization(WeltaRia.WebCommon.SerializationReader reader, bool CalledFromParent, PKDataSerializationTag pkTag)
        {
            // Starts with an empty list, so a count of zero returns an empty DimensionList.
            DimensionList output = new DimensionList();

            //Get and disregard the CURRENT version.  If this version is ahead, need to update database.
            //This may be an issue if browser is not cleared since we save to SESSION
            reader.ReadOptimizedInt16();

            int count = reader.ReadOptimizedInt32();

            for (int i = 0; i < count; i++)
            {
                output.Add(DimensionBinarySerializer.LoadBinarySerialization(reader, true, pkTag));
            }
            if (!CalledFromParent)
                reader.Close();

            return output;
        }
    }

    /// <summary>
    /// This class follows the same versioned, count-prefixed layout as the other list serializers.
    /// </summary>
    internal static class AnswerListBinarySerializer
    {
        /// <summary>
        /// Version for Binary Serializing
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;
        public static byte[] GetBinarySerialization(WeltaRia.WebCommon.SerializationWriter writer, bool CalledFromParent, AnswerList input, PKDataSerializationTag pkTag)
        {
            //Write the version number
            writer.WriteOptimized(m_iBinarySerializeVersion); //1

            //Write the count of items in the list
            writer.WriteOptimized(input.Count);

            foreach (Answer item in input)
            {
                AnswerBinarySerializer.GetBinarySerialization(writer, true, item, pkTag);
            }

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        public static AnswerList LoadBinarySerialization(WeltaRia.WebCommon.SerializationReader reader, bool CalledFromParent, PKDataSerializationTag pkTag)
        {
            // Starts with an empty list, so a count of zero returns an empty AnswerList.
            AnswerList output = new AnswerList();

            //Get and disregard the CURRENT version.  If this version is ahead, need to update database.
            //This may be an issue if browser is not cleared since we save to SESSION
            reader.ReadOptimizedInt16();

            int count = reader.ReadOptimizedInt32();

            for (int i = 0; i < count; i++)
            {
                output.Add(AnswerBinarySerializer.LoadBinarySerialization(reader, true, pkTag));
            }
            if (!CalledFromParent)
                reader.Close();

            return output;
        }
    }

    internal static class QuestionListBinarySerializer
    {
        /// <summary>
        /// Version for Binary Serializing
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;
        /// <summary>
        /// A null list is never passed in here, because the wrappers write their presence flag and
        /// skip the call when the list is null.
        /// </summary>
        public static byte[] GetBinarySerialization(WeltaRia.WebCommon.SerializationWriter writer, bool CalledFromParent, QuestionList input, PKDataSerializationTag pkTag)
        {
            //Write the version number
            writer.WriteOptimized(m_iBinarySerializeVersion); //1

            //Write the count of items in the list
            writer.WriteOptimized(input.Count);

            foreach (Question item in input)
            {
                QuestionBinarySerializer.GetBinarySerialization(writer, true, item, pkTag);
            }

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        public static QuestionList LoadBinarySerialization(WeltaRia.WebCommon.SerializationReader reader, bool CalledFromParent, PKDataSerializationTag pkTag)
        {
            // Starts with an empty list, so a count of zero returns an empty QuestionList.
            QuestionList output = new QuestionList();

            //Get and disregard the CURRENT version.  If this version is ahead, need to update database.
            //This may be an issue if browser is not cleared since we save to SESSION
            reader.ReadOptimizedInt16();

            int count = reader.ReadOptimizedInt32();

            for (int i = 0; i < count; i++)
            {
                output.Add(QuestionBinarySerializer.LoadBinarySerialization(reader, true, pkTag));
            }
            if (!CalledFromParent)
                reader.Close();

            return output;
        }
    }

    internal static class DetachedAnswerListBinarySerializer
    {
        /// <summary>
        /// Version for Binary Serializing
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;
        /// <summary>
        /// The tag passed in holds only the detached answer table, and each item uses it unchanged.
        /// </summary>
        public static byte[] GetBinarySerialization(WeltaRia.WebCommon.SerializationWriter writer, bool CalledFromParent, DetachedAnswerList input, PKDataSerializationTag pkTag)
        {
            //Write the version number
            writer.WriteOptimized(m_iBinarySerializeVersion); //1

            //Write the count of items in the list
            writer.WriteOptimized(input.Count);

            foreach (DetachedAnswer item in input)
            {
                DetachedAnswerBinarySerializer.GetBinarySerialization(writer, true, item, pkTag);
            }

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        public static DetachedAnswerList LoadBinarySerialization(WeltaRia.WebCommon.SerializationReader reader, bool CalledFromParent, PKDataSerializationTag pkTag)
        {
            // Starts with an empty list, so a count of zero returns an empty DetachedAnswerList.
            DetachedAnswerList output = new DetachedAnswerList();

            //Get and disregard the CURRENT version.  If this version is ahead, need to update database.
            //This may be an issue if browser is not cleared since we save to SESSION
            reader.ReadOptimizedInt16();

            int count = reader.ReadOptimizedInt32();

            for (int i = 0; i < count; i++)
            {
                output.Add(DetachedAnswerBinarySerializer.LoadBinarySerialization(reader, true, pkTag));
            }
            if (!CalledFromParent)
                reader.Close();

            return output;
        }
    }

    internal static class QuestionGroupListBinarySerializer
    {
        /// <summary>
        /// Version for Binary Serializing
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;
        /// <summary>
        /// Each group is written by QuestionGroupBinarySerializer with the same tag, so every group
        /// sees the same table hints.
        /// </summary>
        public static byte[] GetBinarySerialization(WeltaRia.WebCommon.SerializationWriter writer, bool CalledFromParent, QuestionGroupList group, PKDataSerializationTag pkTag)
        {
            //Write the version number
            writer.WriteOptimized(m_iBinarySerializeVersion); //1

            //Write the count of items in the list
            writer.WriteOptimized(group.Count);

            foreach (QuestionGroup item in group)
            {
                QuestionGroupBinarySerializer.GetBinarySerialization(writer, true, item, pkTag);
            }

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        public static QuestionGroupList LoadBinarySerialization(WeltaRia.WebCommon.SerializationReader reader, bool CalledFromParent, PKDataSerializationTag pkTag)
        {
            // Starts with an empty list, so a count of zero returns an empty QuestionGroupList.
            QuestionGroupList output = new QuestionGroupList();

            //Get and disregard the CURRENT version.  If this version is ahead, need to update database.
            //This may be an issue if browser is not cleared since we save to SESSION
            reader.ReadOptimizedInt16();

            int count = reader.ReadOptimizedInt32();

            for (int i = 0; i < count; i++)
            {
                output.Add(QuestionGroupBinarySerializer.LoadBinarySerialization(reader, true, pkTag));
            }
            if (!CalledFromParent)
                reader.Close();

            return output;
        }    }

    /// <summary>
    /// A setting is written as a version, then ID, Name and Value in that fixed order. The loader
    /// reads them back as a Guid, a string and a single, so the field types and order must stay in
    /// step.
    /// </summary>
    internal static class SystemSettingBinarySerializer
    {
        /// <summary>
        /// Version for Binary Serializing
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;
        public static byte[] GetBinarySerialization(WeltaRia.WebCommon.SerializationWriter writer, bool CalledFromParent, SystemSetting input, PKDataSerializationTag pkTag)                                          
        {
            //Write the version number
            writer.WriteOptimized(m_iBinarySerializeVersion); //1
            // The tag is not used when writing a single setting.
            writer.Write(input.ID);
            writer.Write(input.Name);
            writer.Write(input.Value);

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }


        public static SystemSetting LoadBinarySerialization(WeltaRia.WebCommon.SerializationReader reader, bool CalledFromParent, PKDataSerializationTag pkTag)              
        {
            SystemSetting result = new SystemSetting();

            //Get and disregard the CURRENT version.  If this version is ahead, need to update database.
            //This may be an issue if browser is not cleared since we save to SESSION
            reader.ReadOptimizedInt16();

            // Must be read in the same order the fields were written: ID, then Name, then Value.
            result.ID = reader.ReadGuid();
            // Setting names are interned, so repeated names across loads share one string
            // instance.
            result.Name = reader.ReadString().SafeIntern();
            // Value is read as a single-precision float, so the written Value must be written with
            // that same width.
            result.Value = reader.ReadSingle();

            // Only a standalone call closes the reader. Inside a list load, the list's caller owns
            // it.
            if (!CalledFromParent)
                reader.Close();

            return result;
        }
    }
}
