using System.Collections.Generic;
using System.Data;
using System.Linq;

namespace WeltaRia.Data
{
    internal static class DbCommandExtensions
    {
        /// <summary>
        /// Replaces {name} in the command text with one parameter per value (@name0, @name1, ...)
        /// and adds those parameters; no values give NULL, so an IN list matches nothing.
        /// </summary>
        internal static void AddArrayParameters<T>(this IDbCommand command, string name, IEnumerable<T> values)
        {
            List<string> names = new List<string>();
            foreach (T value in values)
            {
                IDbDataParameter parameter = command.CreateParameter();
                parameter.ParameterName = "@" + name + names.Count;
                parameter.Value = value;
                command.Parameters.Add(parameter);
                names.Add(parameter.ParameterName);
            }
            command.CommandText = command.CommandText.Replace("{" + name + "}", names.Count > 0 ? string.Join(", ", names) : "NULL");
        }
    }
}
