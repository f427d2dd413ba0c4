/*
 * Keeps extra fields in a two-level map: a composite key picks a group, and the field name picks
 * the field within it. Callers can read, set, add, remove, or set-or-add a single field, or list
 * every field in a group. InitializeRepository clears the map and rebuilds it from a flat sequence
 * by sorting it so each key's fields arrive together.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace WeltaRia
{
    /// <summary>
    /// Encapsulates access to a collection of extra fields that relate to a dimension's properties.
    /// </summary>
    /// <remarks>
    /// This class provides access to the extra fields via methods that add, remove, and retrieve fields.
    /// Additionally, it provides helpful methods that attempt to set value and, if a field with a given name
    /// doesn't exist, adds it using the supplied value.
    /// </remarks>
    internal class ExtraFieldRepository : IExtraFieldRepository
    {
        /// <summary>
        /// The outer map is keyed by level, Guid and integer id, and each inner map is keyed by
        /// field name.
        /// </summary>
        readonly Dictionary<ExtraFieldKey, Dictionary<string, QuestionExtraField>> _repository;

        public ExtraFieldRepository()
        {
            _repository = new Dictionary<ExtraFieldKey, Dictionary<string, QuestionExtraField>>();
        }

        public ExtraFieldRepository(IEnumerable<QuestionExtraField> questionExtraFields)
            : this()
        {
            InitializeRepository(questionExtraFields);
        }

        public string GetValue(QuestionExtraFieldType fieldType, Guid guidId, int intId, string name)
        {
            if (name == null) throw new ArgumentNullException("name");

            var key = new ExtraFieldKey(fieldType, guidId, intId);
            Dictionary<string, QuestionExtraField> keyFields;
            QuestionExtraField extraField;
            
            // Returns null both when the group is missing and when the name is missing from it.
            if (_repository.TryGetValue(key, out keyFields) && keyFields.TryGetValue(name, out extraField))
                return extraField.CurrentValue;

            return null;
        }

        public bool SetValue(QuestionExtraFieldType fieldType, Guid guidId, int intId, string name, string value)
        {
            if (name == null) throw new ArgumentNullException("name");
            if (value == null) throw new ArgumentNullException("value");

            var key = new ExtraFieldKey(fieldType, guidId, intId);
            Dictionary<string, QuestionExtraField> keyFields;
            QuestionExtraField extraField;

            // Only updates a field that already exists. The stored field object is changed in
            // place, and false is returned without adding anything.
            if (_repository.TryGetValue(key, out keyFields) && keyFields.TryGetValue(name, out extraField))
            {
                extraField.CurrentValue = value;
                return true;
            }

            return false;
        }

        public bool RemoveField(QuestionExtraFieldType fieldType, Guid guidId, int intId, string name)
        {
            if (name == null) throw new ArgumentNullException("name");

            var key = new ExtraFieldKey(fieldType, guidId, intId);
            Dictionary<string, QuestionExtraField> keyFields;

            // Removing the last name leaves an empty inner map in place, so GetFields then returns
            // an empty list for that key.
            return _repository.TryGetValue(key, out keyFields) && keyFields.Remove(name);
        }

        public bool AddField(QuestionExtraFieldType fieldType, Guid guidId, int intId, string name, string value)
        {
            if (name == null) throw new ArgumentNullException("name");
            if (value == null) throw new ArgumentNullException("value");

            var key = new ExtraFieldKey(fieldType, guidId, intId);
            Dictionary<string, QuestionExtraField> keyFields;

            // The group is created before the duplicate check, so a new key gets its group even
            // though it has no fields yet.
            if (!_repository.TryGetValue(key, out keyFields))
            {
                keyFields = new Dictionary<string, QuestionExtraField>();
                _repository[key] = keyFields;
            }

            // An existing name keeps its old value and the call reports false. Use SetValue or
            // SetValueOrAddField to overwrite it.
            if (keyFields.ContainsKey(name)) return false;

            keyFields[name] = new QuestionExtraField(guidId, intId, fieldType, name, value);
            return true;
        }

        public void SetValueOrAddField(QuestionExtraFieldType fieldType, Guid guidId, int intId, string name, string value)
        {
            // SetValue throws on a null name or value before AddField is reached, so both calls
            // share the same null rules.
            if (!SetValue(fieldType, guidId, intId, name, value))
                AddField(fieldType, guidId, intId, name, value);
        }

        public IEnumerable<KeyValuePair<string, string>> GetFields(QuestionExtraFieldType fieldType, Guid guidId, int intId)
        {
            var key = new ExtraFieldKey(fieldType, guidId, intId);
            Dictionary<string, QuestionExtraField> keyFields;

            if (_repository.TryGetValue(key, out keyFields))
                return keyFields.Values.Select(x => x.ToKvP()).ToList();

            return new List<KeyValuePair<string, string>>();
        }

        public void InitializeRepository(IEnumerable<QuestionExtraField> extraFields)
        {
            // Clearing first means a null or empty input leaves the repository empty instead of
            // keeping old groups.
            _repository.Clear();
            if (extraFields == null || !extraFields.Any()) return;

            var previousKey = ExtraFieldKey.Empty;
            Dictionary<string, QuestionExtraField> keyFields = null;

            // Sorting by all three key parts puts fields with the same key next to each other. The
            // helper then only has to compare each field with the previous one to know when to
            // start a new group.
            foreach (var extraField in extraFields
                .OrderBy(x => x.QuestionExtraFieldType)
                .ThenBy(x => x.QuestionID)
                .ThenBy(x => x.QuestionIntID))
            {
                AddField(ref previousKey, ref keyFields, extraField);
            }
        }

        private void AddField(ref ExtraFieldKey previousKey, ref Dictionary<string, QuestionExtraField> keyFields, QuestionExtraField field)
        {
            var newKey = new ExtraFieldKey(field);

            // A change of key starts a fresh inner map. Because of the sort, each key's run is
            // contiguous, so each group is created only once.
            if (!newKey.Equals(previousKey))
            {
                previousKey = newKey;
                keyFields = new Dictionary<string, QuestionExtraField>();
                _repository[newKey] = keyFields;
            }

            // Within one group, a later field with the same name replaces the earlier one, unlike
            // the public AddField, which rejects duplicates.
            keyFields[field.FieldName] = field;
        }
    }
}
