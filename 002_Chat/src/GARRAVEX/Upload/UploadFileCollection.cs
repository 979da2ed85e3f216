/*
 * Typed wrapper over an ArrayList of UploadFile objects, exposed through ICollection so it works
 * with foreach and CopyTo. Files can only be added; nothing here removes them.
 */
using System;
using System.Collections.Generic;
using System.Collections;
using System.Web;
using System.IO;
namespace GARRAVEX.Upload
{
    public class UploadFileCollection : System.Collections.ICollection
    {
        private System.Collections.ArrayList filelist;

        public int Count
        {
            get
            {
                return filelist.Count;
            }
        }

        public bool IsSynchronized
        {
            get
            {
                // A plain ArrayList reports false, so code sharing this across threads must lock
                // SyncRoot itself.
                return filelist.IsSynchronized;
            }
        }

        public UploadFile this[int index]
        {
            get
            {
                // Casts back to UploadFile; an index out of range throws
                // ArgumentOutOfRangeException from the ArrayList.
                return (UploadFile)filelist[index];
            }
        }

        public object SyncRoot
        {
            get
            {
                return filelist.SyncRoot;
            }
        }

        public UploadFileCollection()
        {
            filelist = new System.Collections.ArrayList();
        }

        public void Add(UploadFile File)
        {
            // The ArrayList accepts null, so a null entry can be stored.
            filelist.Add(File);
        }

        public void CopyTo(Array array, int index)
        {
            filelist.CopyTo(array, index);
        }

        public IEnumerator GetEnumerator()
        {
            return filelist.GetEnumerator();
        }

    }
}
