using System;
using System.Collections;
using System.Collections.Specialized;

namespace A
{
    /// <summary>
    /// The sections of a skin file (KD) by name, in the order they were read. Names compare
    /// without regard to case.
    /// </summary>
    internal sealed class JD : ICloneable
    {
        private readonly OrderedDictionary sections = new OrderedDictionary(StringComparer.OrdinalIgnoreCase);

        public int Count => sections.Count;

        public KD this[string name] => (KD)sections[name];

        public KD this[int index] => (KD)sections[index];

        /// <summary>The section names, in the same order as the numeric indexer.</summary>
        public ICollection J => sections.Keys;

        /// <summary>The name at a position.</summary>
        public string D(int index)
        {
            string[] names = new string[sections.Count];
            sections.Keys.CopyTo(names, 0);
            return names[index];
        }

        /// <summary>Adds a section; a name already present throws ArgumentException.</summary>
        public void F(string name, KD section) => sections.Add(name, section);

        public bool G(string name) => sections.Contains(name);

        public void I() => sections.Clear();

        /// <summary>Deep copy: each section is cloned too.</summary>
        public object Clone()
        {
            JD copy = new JD();
            foreach (DictionaryEntry entry in sections)
            {
                copy.sections.Add(entry.Key, ((KD)entry.Value).Clone());
            }
            return copy;
        }
    }
}
