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

        /// <summary>Two values are equal when they are of one class and have one ID (the PK libraries compare them with =).</summary>
        public static bool operator ==(AEnumeration a, AEnumeration b)
        {
            return ReferenceEquals(a, b) || (!ReferenceEquals(a, null) && a.Equals(b));
        }

        public static bool operator !=(AEnumeration a, AEnumeration b)
        {
            return !(a == b);
        }

        public override bool Equals(object obj)
        {
            AEnumeration other = obj as AEnumeration;
            return other != null && other.GetType() == GetType() && other.Id == Id;
        }

        public override int GetHashCode()
        {
            return Id;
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
