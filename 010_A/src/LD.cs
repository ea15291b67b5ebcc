using System;
using System.Collections;
using System.Collections.Specialized;

namespace A
{
    /// <summary>
    /// The images of a skin file: encoded image data by image name, in the order they were read.
    /// Names compare without regard to case.
    /// </summary>
    internal sealed class LD : ICloneable
    {
        private readonly OrderedDictionary images = new OrderedDictionary(StringComparer.OrdinalIgnoreCase);

        public int Count => images.Count;

        public string this[string name]
        {
            get => (string)images[name];
            set => images[name] = value;
        }

        public string this[int index] => (string)images[index];

        /// <summary>The image names, in the same order as the numeric indexer.</summary>
        public ICollection K => images.Keys;

        /// <summary>Adds an image; a name already present throws ArgumentException.</summary>
        public void F(string name, string data) => images.Add(name, data);

        /// <summary>Removes an image.</summary>
        public void G(string name) => images.Remove(name);

        /// <summary>
        /// Renames an image, keeping its data. The renamed entry moves to the end; a missing old
        /// name or an empty new name does nothing.
        /// </summary>
        public void H(string oldName, string newName)
        {
            if (!images.Contains(oldName) || string.IsNullOrEmpty(newName))
            {
                return;
            }
            object data = images[oldName];
            images.Remove(oldName);
            images[newName] = data;
        }

        public bool I(string name) => images.Contains(name);

        public void J() => images.Clear();

        public object Clone()
        {
            LD copy = new LD();
            foreach (DictionaryEntry entry in images)
            {
                copy.images.Add(entry.Key, entry.Value);
            }
            return copy;
        }
    }
}
