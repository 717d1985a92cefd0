using System;
using System.Collections.Generic;
using System.Collections;
using System.IO;
using InTheHand.Mapi;
using InTheHand.IO;

namespace InTheHand.WindowsMobile.PocketOutlook
{
    /// <summary>
    /// Enables you to manage a collection of attachments for an <see cref="EmailMessage"/> object.
    /// </summary>
    public class AttachmentCollection : IList
    {
        /// <summary>
        /// Holds any object. Only the Attachment overloads check the type at compile time.
        /// </summary>
        internal ArrayList attachmentList;

        /// <summary>
        /// The <see cref="AttachmentCollection"/> constructor.
        /// </summary>
        public AttachmentCollection()
        {
            attachmentList = new ArrayList();
        }

        /// <summary>
        /// Adds an item to the attachment collection.
        /// </summary>
        /// <param name="attachment">The item to add to the collection.</param>
        public void Add(Attachment attachment)
        {
            attachmentList.Add(attachment);
        }

        /// <summary>	
        /// Removes all items from the attachment collection.
        /// </summary>
        public void Clear()
        {
            attachmentList.Clear();
        }

        /// <summary>
        /// Determines whether a specific attachment is in the collection.
        /// </summary>
        /// <param name="value">The object to locate in the collection.</param>
        /// <returns><see langword="True"/> if the object is found in the collection, otherwise <see langword="false"/>.</returns>
        public bool Contains(Attachment value)
        {
            return this.Contains((object)value);
        }

        /// <summary>
        /// Determines whether a specific attachment is in the collection.
        /// </summary>
        /// <param name="value">The object to locate in the collection.</param>
        /// <returns><see langword="True"/> if the object is found in the collection, otherwise <see langword="false"/>.</returns>
        public bool Contains(Object value)
        {
            return attachmentList.Contains(value);
        }

        /// <summary>
        /// Copies the collection to a specified array, starting at a specified index.
        /// </summary>
        /// <param name="array">The one-dimensional <see cref="T:System.Array"/> that is the destination of the values copied from the collection. The array must have zero-based indexing.</param><param name="index">The zero-based index in array at which copying begins.</param>
        public void CopyTo(Attachment[] array, int index)
        {
            attachmentList.CopyTo(array, index);
        }

        /// <summary>
        /// Copies elements from the collection to the end of a compatible one-dimensional <see cref="T:System.Array"/>, starting at the specified index of the target array.
        /// </summary>
        /// <param name="array">The one-dimensional <see cref="T:System.Array"/> that is the destination of the values copied from the collection. The array must have zero-based indexing.</param><param name="index">The zero-based index in array at which copying begins.</param>
        public void CopyTo(Array array, int index)
        {
            attachmentList.CopyTo(array, index);
        }

        /// <summary>
        /// Returns the index of the zero-based index of the specified attachment in the collection.
        /// </summary>
        /// <param name="value">The attachment for which you need the index.</param>
        /// <returns>The index of the zero-based index of the specified attachment in the collection, otherwise
        /// returns -1 if the attachment is not in the collection.</returns>
        public int IndexOf(Attachment value)
        {
            return this.IndexOf((object)value);
        }

        /// <summary>
        /// Returns the index of the zero-based index of the specified attachment in the collection.
        /// </summary>
        /// <param name="value">The attachment for which you need the index.</param>
        /// <returns>The index of the zero-based index of the specified attachment in the collection, otherwise
        /// returns -1 if the attachment is not in the collection.</returns>
        public int IndexOf(object value)
        {
            return attachmentList.IndexOf(value);
        }

        /// <summary>
        /// Inserts the specified attachment into the collection at the specified position.
        /// </summary>
        /// <param name="index">The zero-based index of the collection at which you want to insert the attachment.</param>
        /// <param name="value">The attachment you want to insert into the collection.</param>
        public void Insert(int index, Attachment value)
        {
            this.Insert(index, (object)value);
        }

        /// <summary>
        /// Inserts the specified attachment into the collection at the specified position.
        /// </summary>
        /// <param name="index">The zero-based index of the collection at which you want to insert the attachment.</param>
        /// <param name="value">The attachment you want to insert into the collection.</param>
        public void Insert(int index, object value)
        {
            attachmentList.Insert(index, value);
        }

        /// <summary>
        /// Removes the specified attachment from the collection.
        /// </summary>
        /// <param name="attachment">The attachment to remove from the collection.</param>
        public void Remove(Attachment attachment)
        {
            // Removes only the first match and does nothing if the attachment is absent.
            attachmentList.Remove(attachment);
        }

        /// <summary>
        /// Removes the attachment located at the specified zero-based index in the collection.
        /// </summary>
        /// <param name="index">The zero-based index of the attachment to remove from the collection.</param>
        public void RemoveAt(int index)
        {
            attachmentList.RemoveAt(index);
        }


        #region IEnumerable Members

        IEnumerator IEnumerable.GetEnumerator()
        {
            return new AttachmentCollectionEnumerator(this);
        }

        #endregion

        #region IList Members

        /// <summary>
        /// Returns the slot just filled, also for a duplicate.
        /// </summary>
        int IList.Add(object value)
        {
            return attachmentList.Add(value);
        }

        void IList.Remove(object value)
        {
            attachmentList.Remove(value);
        }

        /// <summary>
        /// Gets the number of items in the collection.
        /// </summary>
        public int Count
        {
            get { return attachmentList.Count; }
        }

        /// <summary>
        /// Gets a value that indicates whether the collection has a fixed size.
        /// </summary>
        public bool IsFixedSize
        {
            get { return false; }
        }

        /// <summary>
        /// Gets a value that indicates whether the collection is read-only.
        /// </summary>
        public bool IsReadOnly
        {
            get { return false; }
        }

        /// <summary>
        /// Gets a value indicating whether the collection is synchronized.
        /// </summary>
        public bool IsSynchronized
        {
            get { return false; }
        }

        /// <summary>
        /// Gets or sets the attachment at the specified index.
        /// </summary>
        public Attachment this[int index]
        {
            get { return (Attachment)attachmentList[index]; }
            set { attachmentList[index] = value; }
        }

        /// <summary>
        /// Gets an object that can be used to synchronize access to the collection.
        /// </summary>
        public object SyncRoot
        {
            get { return null; }
        }

        /// <summary>
        /// Values set here are not type checked. The typed indexer and the enumerator then throw
        /// InvalidCastException for anything that is not an Attachment.
        /// </summary>
        object IList.this[int index]
        {
            get { return (Attachment)attachmentList[index]; }
            set { attachmentList[index] = value; }
        }

        #endregion

        /// <summary>
        /// Reads through the live collection with no version check, so changes made while
        /// enumerating are not detected. Current before the first MoveNext or after the last one
        /// throws ArgumentOutOfRangeException.
        /// </summary>
        private class AttachmentCollectionEnumerator : IEnumerator
        {
            private AttachmentCollection collection;
            private int index;

            public AttachmentCollectionEnumerator(AttachmentCollection collection)
            {
                this.collection = collection;
                this.index = -1;
            }

            public bool MoveNext()
            {
                index++;
                return index < collection.Count;
            }

            public void Reset()
            {
                index = -1;
            }

            object IEnumerator.Current
            {
                get { return collection[index]; }
            }
        }
    }



    /// <summary>
    /// An email message attachment.
    /// </summary>
    public class Attachment : IDisposable
    {
        internal Attach attachment;
        private string filename;
        private long length;

        /// <summary>
        /// Wraps an attachment read from a stored message. A missing file name gives null and a
        /// missing size gives 0.
        /// </summary>
        internal Attachment(Attach attach)
        {
            attachment = attach;
            filename = attachment.GetStringProperty(0x3704001F); // PR_ATTACH_FILENAME_W
            length = attachment.GetLongProperty((uint)PropertyTags.PR_ATTACH_SIZE);
        }

        /// <summary>
        /// Creates an instance of the attachment.
        /// </summary>
        /// <param name="fileName">A complete file path to the attachment.</param>
        public Attachment(string fileName)
        {
            // The Name setter throws first if the file is missing. Length is taken once here and
            // does not follow later changes to the file.
            Name = fileName;
            System.IO.FileInfo fi = new System.IO.FileInfo(fileName);
            length = fi.Length;
        }

        /// <summary>
        /// The name and extension of the attached file.
        /// </summary>
        public string Name
        {
            get { return filename; }
            set
            {
                // Only existing local files are accepted. The ArgumentException names the
                // parameter "filename".
                if (!System.IO.File.Exists(value))
                {
                    throw new ArgumentException("The file needed for " +
                        "the attachment does not exist.",
                        "filename");
                }
                filename = value;
            }
        }

        /// <summary>
        /// The length, in bytes, of the attached file.
        /// </summary>
        public long Length
        {
            get { return length; }
        }

        /// <summary>
        /// Saves the attachment to the specified filename.
        /// </summary>
        /// <param name="path">The path of the file.</param>
        public void Save(string path)
        {
            // Existing files are never overwritten. FileMode.CreateNew below also fails if the
            // file appears after this check.
            if (System.IO.File.Exists(path))
            {
                throw new ArgumentException(
                    "Specified filename already exists");
            }
            // A null attachment marks one built from a local file path rather than read from a
            // message.
            if (attachment == null)
            {
                //this is a new attachment, so just copy the file to the new location
                System.IO.File.Copy(Name, path);
            }
            else
            {
                //stream the attachment to a file
                BinaryWriter writer = new BinaryWriter(new System.IO.FileStream(path, System.IO.FileMode.CreateNew, System.IO.FileAccess.Write));
                // Copies in 128-byte chunks until Read returns 0.
                byte[] bp = new byte[0x80];
                System.IO.Stream stream = AttachmentData;
                int bytesRead = stream.Read(bp, 0, bp.Length);
                while (bytesRead > 0)
                {
                    writer.Write(bp, 0, bytesRead);
                    bytesRead = stream.Read(bp, 0, bp.Length);
                }
                writer.Close();
                stream.Close();
            }
        }

        /// <summary>
        /// A stream containing the file data for the attachment.
        /// </summary>
        public System.IO.Stream AttachmentData
        {
            get
            {
                // Each call opens a new stream that the caller owns and must close.
                if (attachment == null)
                {
                    return new FileStream(filename, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.ReadWrite);
                }
                else
                {
                    return attachment.OpenProperty((uint)PropertyTags.PR_ATTACH_DATA_BIN);
                }
            }
        }

        #region IDisposable Members

        /// <summary>
        /// A method for the Dispose pattern.
        /// </summary>
        /// <param name="disposing"><see langword="true"/> if the component is disposing explicitly otherwise <see langword="false"/>.</param>
        protected void Dispose(bool disposing)
        {
            //remove the reference so it can be garbage-collected
            if (attachment != null)
            {
                // Only the native attachment needs releasing. A file-backed attachment holds
                // nothing to free.
                attachment.Dispose();
                attachment = null;
            }
        }

        /// <summary>
        /// Release all resources used by the <see cref="Attachment"/>.
        /// </summary>
        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// The <see cref="Attachment"/> destructor
        /// </summary>
        ~Attachment()
        {
            Dispose(false);
        }
        #endregion
    }
}
