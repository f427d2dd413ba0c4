using System;
using System.Collections.Generic;

namespace WeltaRia
{
    /// <summary>
    /// A helper class for allowing multiple Extra Fields per question to go back to the Backend
    /// </summary>
    public class QuestionExtraField
    {
        /// <summary>
        /// The value the field was created with
        /// </summary>
        public string OriginalValue { get; private set; }

        /// <summary>
        /// If the Question ID is used in the property dialogs, use this constructor since it has an Extra Field build
        /// around a GUID question ID
        /// </summary>
        public QuestionExtraField(Guid guidId, int intId, QuestionExtraFieldType fieldType, string name, string value)
        {
            // Name and value must not be null, since ToKvP uses FieldName as a key and
            // OriginalValue keeps the starting value.
            if (name == null)
            {
                throw new ArgumentNullException(nameof(name));
            }

            if (value == null)
            {
                throw new ArgumentNullException(nameof(value));
            }

            QuestionID = guidId;
            QuestionIntID = intId;

            FieldName = name;
            this.QuestionExtraFieldType = fieldType;
            // OriginalValue is fixed here, and only CurrentValue can be changed afterwards.
            CurrentValue = OriginalValue = value;
        }

        /// <summary>
        /// Overloaded constructor that will allow to ease in the default values process since it
        /// takes in another extrafield
        /// </summary>
        public QuestionExtraField(QuestionExtraField extraField)
        {
            // Copy constructor. Strings are immutable and Guid is a value type, so copying the
            // fields is enough for a deep copy.
            if (extraField == null)
            {
                throw new ArgumentNullException(nameof(extraField));
            }

            this.QuestionID = extraField.QuestionID;
            this.QuestionIntID = extraField.QuestionIntID;

            this.FieldName = extraField.FieldName;
            this.QuestionExtraFieldType = extraField.QuestionExtraFieldType;
            this.CurrentValue = extraField.CurrentValue;
            // Keeps the source's OriginalValue rather than its CurrentValue, so the clone can
            // still tell whether it has been edited.
            this.OriginalValue = extraField.OriginalValue;
        }

        /// <summary>
        /// This will need to be used when the Question ID is used in the property dialogs instead of an int
        /// </summary>
        public QuestionExtraFieldType QuestionExtraFieldType { get; private set; }

        public Guid QuestionID { get; private set; }

        public int QuestionIntID { get; private set; }

        public string FieldName { get; private set; }

        /// <summary>
        /// Represents the current value of the property/attribute.
        /// </summary>
        public string CurrentValue { get; set; }

        /// <summary>
        /// Returns FieldName with the current value, not the original one.
        /// </summary>
        public KeyValuePair<string, string> ToKvP()
        {
            return new KeyValuePair<string, string>(this.FieldName, CurrentValue);
        }

        /// <summary>
        /// performs a deep copy of the extrafield
        /// </summary>
        public QuestionExtraField Clone()
        {
            return new QuestionExtraField(this);
        }
    }
}
