using System;
using System.Collections;
using System.Text;

using System.Diagnostics.CodeAnalysis;
using Infragistics.Shared;
using Infragistics.Win;
using System.Runtime;

namespace Infragistics.Win.FormattedLinkLabel
{
    /// <summary>
    /// A collection of values that represent visited links.
    /// </summary>
    public class VisitedLinksCollection : ICollection, IVisitedLinksManager
    {
        private Hashtable table;

        /// <summary>
        /// Constructor
        /// </summary>        
        public VisitedLinksCollection()
        {
        }

        private Hashtable Table
        {
            get
            {
                if (this.table == null)
                    this.table = new Hashtable();

                return this.table;
            }
        }

        private object GetKey(string linkRef)
        {
            if (linkRef == null)
                return NullLinkRef.Val;

            return linkRef;
        }

        /// <summary>
        /// If the specified value isn't already in the collection, it is added.
        /// </summary>
        /// <param name="linkRef">The link reference to add.</param>
        public void Add(string linkRef)
        {
            this.Table[this.GetKey(linkRef)] = null;
        }

        /// <summary>
        /// Removes the specified value from the collection.
        /// </summary>
        /// <param name="linkRef">The link reference to remove.</param>
        public void Remove(string linkRef)
        {
            if (this.table != null)
            {
                object key = this.GetKey(linkRef);

                if (this.table.ContainsKey(key))
                    this.table.Remove(key);
            }
        }

        /// <summary>
        /// Removes all values from the collection.
        /// </summary>
        public void Clear()
        {
            if (this.table != null)
                this.table.Clear();

            this.table = null;
        }

        /// <summary>
        /// Returns true if the specified value was found in the collection.
        /// </summary>
        /// <param name="linkRef">The link reference to check.</param>
        /// <returns>True if the value is in the collection, otherwise false.</returns>
        public bool Contains(string linkRef)
        {
            if (this.table != null)
            {
                object key = this.GetKey(linkRef);
                return this.table.ContainsKey(key);
            }

            return false;
        }

        /// <summary>
        /// Returns an IEnumerator for the collection..
        /// </summary>
        /// <returns>An IEnumerator instance.</returns>
        public IEnumerator GetEnumerator()
        {
            return this.Table.GetEnumerator();
        }

        /// <summary>
        /// Returns the number of values in the collection.
        /// </summary>
        /// <value>The value indicated.</value>
        public int Count
        {
            get { return this.Table.Count; }
        }

        // Explicit interace implemetation for ICollection interface

        /// <summary>
        /// This allows storage of the collection of visited links
        /// in an array.
        /// </summary>
        /// <param name="arr">The array to contain the links.</param>
        /// <param name="startIndex">The index offset into the array at which storage is to begin.</param>
        void ICollection.CopyTo(Array arr, int startIndex)
        {
            this.Table.CopyTo(arr, startIndex);
        }

        /// <summary>
        /// Returns true if access to the collection is thread safe.
        /// </summary>
        /// <value>The value indicated.</value>
        bool ICollection.IsSynchronized
        {
            get { return this.Table.IsSynchronized; }
        }

        /// <summary>
        /// Returns an object to use for synchronization in lieu of
        /// the collection itself.
        /// </summary>
        object ICollection.SyncRoot
        {
            get { return this.Table.SyncRoot; }
        }

        void IVisitedLinksManager.AddToVisitedList(string linkRef, string linkText, object context)
        {
            // We just call Add, since the collection only maintains the list of link refs
            this.Add(linkRef);
        }

        bool IVisitedLinksManager.IsLinkVisited(string linkRef, string linkText, object context)
        {
            // We just call Contains, since the collection only maintains the list of link refs
            return this.Contains(linkRef);
        }

        /// <summary>
        /// Loads the collection from a previously saved image in serialized binary format.
        /// </summary>
        /// <param name="stream">The stream containing the image.</param>
        public void LoadFromBinary(System.IO.Stream stream) { this.Load(stream, false); }

        /// <summary>
        /// Loads the collection from a previously saved image in serialized binary format.
        /// </summary>
        /// <param name="filename">The name of the file containing the image.</param>
        public void LoadFromBinary(string filename) { this.Load(filename, false); }

        /// <summary>
        /// Loads the collection from a previously saved image in serialized Xml format.
        /// </summary>
        /// <param name="stream">The stream containing the image.</param>
        public void LoadFromXml(System.IO.Stream stream) { this.Load(stream, true); }

        /// <summary>
        /// Loads the collection from a previously saved image in serialized Xml format.
        /// </summary>
        /// <param name="filename">The name of the file containing the image.</param>
        public void LoadFromXml(string filename) { this.Load(filename, true); }

        /// <summary>
        /// Saves the collection to a stream in a serialized binary format.
        /// </summary>
        /// <param name="stream">The output stream to contain the image.</param>
        public void SaveAsBinary(System.IO.Stream stream) { this.Save(stream, false); }

        /// <summary>
        /// Saves the collection to a file in a serialized binary format.
        /// </summary>
        /// <param name="filename">The name to give the file containing the image.</param>
        public void SaveAsBinary(string filename) { this.Save(filename, false); }

        /// <summary>
        /// Saves the collection to a stream in a serialized Xml format.
        /// </summary>
        /// <param name="stream">The output stream to contain the image.</param>
        public void SaveAsXml(System.IO.Stream stream) { this.Save(stream, true); }

        /// <summary>
        /// Saves the collection to a file in a serialized Xml format.
        /// </summary>
        /// <param name="filename">The name to give the file containing the image.</param>
        public void SaveAsXml(string filename) { this.Save(filename, true); }

        private void Save(string fileName, bool xml)
        {
            System.IO.FileStream file = new System.IO.FileStream(fileName, System.IO.FileMode.Create, System.IO.FileAccess.Write);

            try { this.Save(file, xml); }
            finally { file.Close(); }
        }

        private void Save(System.IO.Stream stream, bool xml)
        {
            if (stream == null)
                throw new ArgumentNullException(SR.GetString(null, "LE_V2_Exception_39"), SR.GetString(null, "LE_V2_Exception_40"));

            System.Runtime.Serialization.IFormatter formatter = CreateFormatter(xml);
            Shared.Serialization.ObjectStreamer streamer = new Infragistics.Shared.Serialization.ObjectStreamer("Infragistics.Win", 4);

            System.Collections.IDictionary dictionary = streamer.Dictionary;

            if (this.Table.Count > 0)
                dictionary.Add("Table", this.Table);

            formatter.Serialize(stream, streamer);
        }

        private void Load(string fileName, bool xml)
        {
            System.IO.FileStream file = new System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read);

            try { this.Load(file, xml); }
            finally { file.Close(); }
        }

        private void Load(System.IO.Stream stream, bool xml)
        {
            if (stream == null)
                throw new ArgumentNullException(SR.GetString(null, "LE_V2_Exception_39"), SR.GetString(null, "LE_V2_Exception_40"));

            System.Runtime.Serialization.IFormatter formatter = this.CreateFormatter(xml);
            formatter.Binder = new Infragistics.Win.Serialization.Binder();

            Shared.Serialization.ObjectStreamer streamer = formatter.Deserialize(stream) as Infragistics.Shared.Serialization.ObjectStreamer;

            this.Clear();

            Hashtable table = null;

            foreach (System.Collections.DictionaryEntry dictionaryEntry in streamer.Dictionary)
            {
                if (dictionaryEntry.Value is System.Runtime.Serialization.SerializationEntry)
                {
                    System.Runtime.Serialization.SerializationEntry entry = (System.Runtime.Serialization.SerializationEntry)dictionaryEntry.Value;

                    switch (entry.Name)
                    {
                        case "Table":
                            table = (Hashtable)Shared.Serialization.Utils.DeserializeProperty(entry, typeof(Hashtable), null);
                            break;
                    }
                }

            }

            if (table != null)
            {
                foreach (System.Collections.DictionaryEntry dictionaryEntry in table)
                {
                    this.Table.Add(dictionaryEntry.Key, dictionaryEntry.Value);
                }
            }
        }

        private System.Runtime.Serialization.IFormatter CreateFormatter(bool xml)
        {
            if (xml)
            {
                System.Runtime.Serialization.Formatters.Soap.SoapFormatter soapFormatter = new System.Runtime.Serialization.Formatters.Soap.SoapFormatter();
                soapFormatter.AssemblyFormat = System.Runtime.Serialization.Formatters.FormatterAssemblyStyle.Simple;
                return soapFormatter;
            }

            System.Runtime.Serialization.Formatters.Binary.BinaryFormatter binaryFormatter = new System.Runtime.Serialization.Formatters.Binary.BinaryFormatter();
            binaryFormatter.AssemblyFormat = System.Runtime.Serialization.Formatters.FormatterAssemblyStyle.Simple;
            return binaryFormatter;
        }

        [Serializable]
        private sealed class NullLinkRef
        {
            private NullLinkRef() { }
            public override bool Equals(object o) { return o is NullLinkRef; }
            public override int GetHashCode() { return 0; }
            internal static NullLinkRef Val { get { return new NullLinkRef(); } }
        }
    }
}
