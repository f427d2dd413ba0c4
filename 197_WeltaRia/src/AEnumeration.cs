using System;
using System.Reflection;

namespace WeltaRia
{
    /// <summary>
    /// Base of the model's enumeration classes (EntryDoorGroupSizeType, LookRatioValidationError): each value is a
    /// public static readonly field of the derived class, with an ID and a name.
    /// </summary>
    public abstract class AEnumeration
    {
        protected AEnumeration(int id, string name)
        {
            Id = id;
            Name = name;
        }

        public int Id { get; private set; }

        public string Name { get; private set; }

        public override string ToString()
        {
            return Name;
        }

        /// <summary>Gives each value of T that has no name yet the name of the static field that holds it.</summary>
        protected static void SetNamesToMatchFieldNames<T>() where T : AEnumeration
        {
            foreach (FieldInfo field in typeof(T).GetFields(BindingFlags.Public | BindingFlags.Static))
            {
                T value = field.GetValue(null) as T;
                if (value != null && value.Name == null)
                {
                    value.Name = field.Name;
                }
            }
        }

        /// <summary>The value of T with that ID; null when T has none.</summary>
        public static T TryGetFromId<T>(int id) where T : AEnumeration
        {
            foreach (FieldInfo field in typeof(T).GetFields(BindingFlags.Public | BindingFlags.Static))
            {
                T value = field.GetValue(null) as T;
                if (value != null && value.Id == id)
                {
                    return value;
                }
            }
            return null;
        }
    }
}
