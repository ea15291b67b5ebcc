using System;
using System.Collections;
using System.Collections.Specialized;

namespace A
{
    /// <summary>
    /// One section of a skin file: its attribute values by name, in the order they were read.
    /// Names compare without regard to case.
    /// </summary>
    internal sealed class KD : ICloneable
    {
        private readonly OrderedDictionary values = new OrderedDictionary(StringComparer.OrdinalIgnoreCase);

        public int Count => values.Count;

        /// <summary>The value stored under a name; null when the name is absent.</summary>
        public string this[string name]
        {
            get => (string)values[name];
            set => values[name] = value;
        }

        /// <summary>The value at a position.</summary>
        public string this[int index]
        {
            get => (string)values[index];
            set => values[index] = value;
        }

        /// <summary>The name at a position.</summary>
        public string E(int index)
        {
            string[] names = new string[values.Count];
            values.Keys.CopyTo(names, 0);
            return names[index];
        }

        /// <summary>Adds a value; a name already present throws ArgumentException.</summary>
        public void F(string name, string value) => values.Add(name, value);

        /// <summary>Removes a name and its value.</summary>
        public void G(string name) => values.Remove(name);

        public bool H(string name) => values.Contains(name);

        public object Clone()
        {
            KD copy = new KD();
            foreach (DictionaryEntry entry in values)
            {
                copy.values.Add(entry.Key, entry.Value);
            }
            return copy;
        }
    }
}
