using System;
using System.Collections;
using ZALDETIA.CommonLibrary;

namespace WeltaRia
{
    /// <summary>
    /// Typed list of Dimension objects (a window's, windowset's or group's dimensions), kept like QuestionList.
    /// </summary>
    public class DimensionList : ParadigmPlusArrayList
    {
        public DimensionList() : base() { }
        public DimensionList(int capacity) : base(capacity) { }
        public DimensionList(ICollection collection) : base(collection) { }

        /// <summary>Deep copy of each dimension (a window set's clone takes its own, 003's Windowset.Clone).</summary>
        public override object Clone()
        {
            DimensionList dimensions = new DimensionList();
            foreach (Dimension dimension in this)
                dimensions.Add((Dimension)dimension.Clone());
            return dimensions;
        }

        public new Dimension this[int index]
        {
            get { return (Dimension)base[index]; }
            set { base[index] = value; }
        }

        public Dimension this[Guid ID]
        {
            get
            {
                foreach (Dimension dimension in this)
                    if (dimension.DimensionID == ID)
                        return dimension;
                return null;
            }
        }

        /// <summary>The first dimension of that backend name, or null.</summary>
        public Dimension this[string backendName]
        {
            get
            {
                foreach (Dimension dimension in this)
                    if (dimension.BackendName == backendName)
                        return dimension;
                return null;
            }
        }

        // The PK libraries' names for reading and setting a dimension by its backend name.
        public Dimension ItemByName(string backendName) { return this[backendName]; }

        public bool DimensionExists(string backendName) { return this[backendName] != null; }

        /// <summary>Whether the dimension of that backend name exists and is shown.</summary>
        public bool DimensionVisible(string backendName) { Dimension dimension = this[backendName]; return dimension != null && dimension.Visible; }

        /// <summary>The value of the dimension of that backend name; 0 when there is none.</summary>
        public float GetDimensionValue(string backendName)
        {
            Dimension dimension = this[backendName];
            return dimension == null ? 0 : dimension.Value;
        }

        /// <summary>The value of the dimension of that backend name; defaultValue when there is none.</summary>
        public float GetDimensionValue(string backendName, float defaultValue)
        {
            Dimension dimension = this[backendName];
            return dimension == null ? defaultValue : dimension.Value;
        }

        /// <summary>Sets the dimension of that backend name as answered by the user; false when there is none.</summary>
        public bool SetDimensionValue(string backendName, float value)
        {
            Dimension dimension = this[backendName];
            if (dimension == null) return false;
            dimension.SetValueAndAnsweredBy(value, AnsweredBy.User);
            return true;
        }

        /// <summary>Sets the dimension of that backend name as answered by answeredBy (the PK libraries' form); false when there is none.</summary>
        public bool SetDimensionValue(string backendName, float value, AnsweredBy answeredBy)
        {
            Dimension dimension = this[backendName];
            if (dimension == null) return false;
            dimension.SetValueAndAnsweredBy(value, answeredBy);
            return true;
        }

        /// <summary>The first dimension of that measurement type, or null.</summary>
        /// <summary>The visible dimensions, in list order.</summary>
        public DimensionList VisibleDimensions
        {
            get
            {
                DimensionList visible = new DimensionList();
                foreach (Dimension dimension in this)
                    if (dimension.Visible) visible.Add(dimension);
                return visible;
            }
        }

        public Dimension FindByType(MeasurementTypes measurementType)
        {
            foreach (Dimension dimension in this)
                if (dimension.MeasurementKind == measurementType)
                    return dimension;
            return null;
        }

        public StopTypeEnum GetStopType()
        {
            StopTypeEnum eStopType = StopTypeEnum.None;
            foreach (Dimension dimension in this)
                eStopType = CommonFunctions.GetStricterStopType(eStopType, dimension.StopType);
            return eStopType;
        }

        /// <summary>Inserts before the first dimension of a greater Order (as QuestionGroupList does); one already held under the same ID is skipped.</summary>
        public void InsertInOrder(Dimension obj)
        {
            if (this[obj.DimensionID] != null)
                return;
            for (int i = 0; i < Count; i++)
            {
                if (this[i].Order > obj.Order)
                {
                    Insert(i, obj);
                    return;
                }
            }
            Add(obj);
        }

        /// <summary>Adds their dimensions not held here; one held under the same ID gets their answers merged in.</summary>
        public void Merge(DimensionList them)
        {
            if (them == null)
                return;
            foreach (Dimension theirs in them)
            {
                Dimension mine = this[theirs.DimensionID];
                if (mine == null)
                    Add(theirs);
                else
                    mine.Answers.Merge(theirs.Answers);
            }
        }

        /// <summary>Removes the dimensions that keep does not hold and returns them; the others keep only keep's answers.</summary>
        public DimensionList RemoveAllExcept(DimensionList keep)
        {
            DimensionList remove = new DimensionList();
            foreach (Dimension dimension in this)
            {
                Dimension same = keep[dimension.DimensionID];
                if (same == null)
                    remove.Add(dimension);
                else
                    dimension.Answers.RemoveAllExcept(same.Answers);
            }
            foreach (Dimension dimension in remove)
                Remove(dimension);
            return remove;
        }

        /// <summary>Clears each current answer that its dimension's answers no longer hold.</summary>
        public void ClearInvalidAnswers()
        {
            foreach (Dimension dimension in this)
                if (dimension.CurrentAnswer != null && dimension.Answers[dimension.CurrentAnswer.BackendName] == null)
                    dimension.ClearAnswer();
        }
    }
}
