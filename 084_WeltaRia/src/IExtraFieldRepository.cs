/*
 * Contract for extra string fields keyed by field type, a Guid id, an int id and a field name. It
 * offers single-field get, set, add and remove, listing of all fields for one key, and bulk
 * seeding from QuestionExtraField items.
 */
using System;
using System.Collections.Generic;

namespace WeltaRia
{
    public interface IExtraFieldRepository
    {
        string GetValue(QuestionExtraFieldType fieldType, Guid guidId, int intId, string name);
        bool SetValue(QuestionExtraFieldType fieldType, Guid guidId, int intId, string name, string value);
        bool RemoveField(QuestionExtraFieldType fieldType, Guid guidId, int intId, string name);
        bool AddField(QuestionExtraFieldType fieldType, Guid guidId, int intId, string name, string value);
        /// <summary>
        /// Unlike SetValue and AddField, this reports no success flag.
        /// </summary>
        void SetValueOrAddField(QuestionExtraFieldType fieldType, Guid guidId, int intId, string name, string value);
        IEnumerable<KeyValuePair<string, string>> GetFields(QuestionExtraFieldType fieldType, Guid guidId, int intId);
        void InitializeRepository(IEnumerable<QuestionExtraField> extraFields);
    }
}
