// Stand-in for the maker's ABTestLib (not in the checkout, not served by NuGet): called members only. A test is stored as
// XML: <ABTest Code="" ActionCode="" Percent="50"><Condition Domain="" Property="" Value=""/>...</ABTest>. It applies when
// the broker answers every condition with its value; a user it applies to is then drawn into the active group with the
// given percent.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Linq;
using ApplicationQuery.Broker;

namespace ABTestLib
{
    public enum ABTestGroup
    {
        /// <summary>The broker could not answer a condition: no result.</summary>
        Unknown,
        Active,
        /// <summary>The control group: the test applies, the user was not drawn.</summary>
        Inactive,
        /// <summary>A condition is not met.</summary>
        NotApplicable
    }

    public class ABTest
    {
        public string Code { get; private set; }
        public string ActionCode { get; private set; }
        public double Percent { get; private set; }
        private List<KeyValuePair<SingleValueQuery, string>> m_oConditions = new List<KeyValuePair<SingleValueQuery, string>>();

        public static ABTest LoadSerialization(string xml)
        {
            XElement root = XElement.Parse(xml);
            ABTest test = new ABTest
            {
                Code = (string)root.Attribute("Code") ?? string.Empty,
                ActionCode = (string)root.Attribute("ActionCode") ?? string.Empty,
                Percent = (double?)root.Attribute("Percent") ?? 50
            };
            foreach (XElement c in root.Elements("Condition"))
                test.m_oConditions.Add(new KeyValuePair<SingleValueQuery, string>(
                    new SingleValueQuery((string)c.Attribute("Domain"), (string)c.Attribute("Property")), (string)c.Attribute("Value")));
            return test;
        }

        public ABTestGroup Evaluate(IQueryBroker broker)
        {
            foreach (var condition in m_oConditions)
            {
                QueryFieldValue value = broker.RequestData(condition.Key, null);
                if (value == null || !value.HasResult)
                    return ABTestGroup.Unknown;
                if (!string.Equals(value.ToString(), condition.Value, StringComparison.OrdinalIgnoreCase))
                    return ABTestGroup.NotApplicable;
            }
            int drawn = CategoricalSampler.Sample(new[] { Percent, 100 - Percent }).First();
            return drawn == 0 ? ABTestGroup.Active : ABTestGroup.Inactive;
        }
    }

    public static class CategoricalSampler
    {
        [ThreadStatic] private static Random s_oRandom;

        /// <summary>Endless draws of indexes of the weights, each drawn in proportion to its weight.</summary>
        public static IEnumerable<int> Sample(double[] weights)
        {
            if (s_oRandom == null)
                s_oRandom = new Random(Guid.NewGuid().GetHashCode());
            double total = weights.Sum();
            while (true)
            {
                double r = s_oRandom.NextDouble() * total;
                int i = 0;
                for (; i < weights.Length - 1; i++)
                {
                    if (r < weights[i])
                        break;
                    r -= weights[i];
                }
                yield return i;
            }
        }
    }
}
