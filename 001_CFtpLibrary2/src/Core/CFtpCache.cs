/*
 * Holds an in-memory list of CFtpDirectory listings, indexed by position and looked up by full
 * path, with m_Count kept alongside the array by Add, RemoveCache and ClearCache. FtpItemInfo is a
 * serializable value describing one listed item, whose Name and IsDirectory setters and Fullpath
 * getter keep trailing slashes consistent with whether the item is a directory.
 */
using System;
using CFtpLibrary2.Common;

namespace CFtpLibrary2.Core
{
    internal class CFtpCache
    {
        private CFtpDirectory[] m_Directories;
        /// <summary>
        /// Kept in step with m_Directories; zero means the array may be null, so lookups test it
        /// before iterating.
        /// </summary>
        private int m_Count;
        public int CacheCount
        {
            get
            {
                return m_Count;
            }
        }

        public CFtpDirectory this[int Index]
        {
            get
            {
                return m_Directories[Index];
            }
        }
        /// <summary>
        /// Rejects a second listing with the same full path by throwing CFtpException; the check is
        /// skipped on an empty cache, where m_Directories is still null.
        /// </summary>
        public void Add(CFtpDirectory Directory)
        {
            if (m_Count > 0)
            {
                if (this.FindCacheIndex(Directory.Fullpath) >= 0)
                {
                    throw new CFtpException("Item already exists");
                }
            }
            this.m_Directories = CArray.AddToArray(this.m_Directories, Directory);
            m_Count++;
        }

        /// <summary>
        /// The query gets a trailing slash before an exact comparison, so an entry is found only if
        /// its Fullpath also ends with one: "/pub" and "/pub/" both match an entry "/pub/". Returns
        /// -1 when nothing matches.
        /// </summary>
        public int FindCacheIndex(string FullPath)
        {
            int i = 0;
            if (m_Count == 0)
            {
                return -1;
            }
            if (!FullPath.EndsWith("/"))
            {
                FullPath +="/";
            }
            foreach (CFtpDirectory d in m_Directories)
            {
                if (d.Fullpath == FullPath)
                {
                    return i;
                }
                i++;
            }
            return -1;
        }

        /// <summary>
        /// Replaces in place, without a duplicate check or a change to m_Count.
        /// </summary>
        public void ReplaceCacheAt(int Index, CFtpDirectory Directory)
        {
            m_Directories[Index] = Directory;
        }

        public void ClearCache()
        {
            m_Count = 0;
            m_Directories = null;
           
        }
        /// <summary>
        /// m_Count drops only when removal succeeds; an exception is logged and leaves both the
        /// array and the count unchanged.
        /// </summary>
        public void RemoveCache(int index)
        {
            try
            {
                m_Directories = CArray.RemoveFromArray(m_Directories, index);
                m_Count--;
            }
            catch (Exception Ex)
            {
                CFtpLog.LogMessage(Ex.Message, System.Reflection.MethodInfo.GetCurrentMethod().Name);
            }

        }
        public CFtpCache()
        {
            m_Count = 0 ;
        }

        ~CFtpCache()
        {
            m_Directories = null ;
        } 

    }

   [Serializable]
    public struct FtpItemInfo
    {
        private string m_Permission;
        private bool m_IsDirectory;
        private long m_Size;
        private string m_Name;
        private string m_Fullpath;
        private string m_Timestamp;
        private bool m_IsSnapShotDownloaded;

       
        public string Permission
        {
            get
            {
                return m_Permission;
            }
            set
            {
                m_Permission = value;
            }
        }

        public bool IsDirectory
        {
            get
            {
                return m_IsDirectory;
            }
            // Directories are stored without a trailing slash and the Fullpath getter adds it
            // back; m_Fullpath must be non-null here, which is why Init sets Fullpath before
            // IsDirectory.
            set
            {
                m_IsDirectory = value;
                if (m_IsDirectory && m_Fullpath.EndsWith("/"))
                {
                    m_Fullpath = m_Fullpath.Substring(0, m_Fullpath.Length - 1);
                }
            }
        }
        public long Size
        {
            get
            {
                return m_Size;
            }
            set
            {
                m_Size = value;
            }
        }

        public string Name
        {
            get
            {
                return m_Name;
            }
            // Strips one trailing slash, so "docs/" is stored as "docs"; a null value throws.
            set
            {
                m_Name = value;
                if (m_Name.EndsWith("/"))
                {
                    m_Name = m_Name.Substring(0, m_Name.Length - 1);
                }
            }

        }
        
        public string Fullpath
        {
            // Normalises on read: a directory gains a trailing slash and a file loses one, e.g.
            // "/pub/docs" with IsDirectory true reads as "/pub/docs/"; an empty path is returned
            // unchanged.
            get
            {
                
                if (!m_Fullpath.EndsWith("/") && m_Fullpath.Length > 0 && m_IsDirectory)
                {
                    m_Fullpath += "/";
                }
                else if (m_Fullpath.EndsWith("/") && m_Fullpath.Length > 0 && !m_IsDirectory)
                {
                    m_Fullpath = m_Fullpath.Substring(0, m_Fullpath.Length -1);
                }
                return m_Fullpath;
            }
            set
            {
                m_Fullpath = value ;
            }
        }
        public string Timestamp
        {
            get
            {
                return m_Timestamp;
            }
            set
            {
                m_Timestamp = value;
            }
        }

        public bool IsSnapShotDownloaded
        {
            get
            {
                return m_IsSnapShotDownloaded;
            }
            set
            {
                m_IsSnapShotDownloaded = value;
            }
        }
        /// <summary>
        /// Resets every field through its setter; Fullpath and Name are assigned before IsDirectory
        /// because that setter reads m_Fullpath, which is null in a default struct.
        /// </summary>
        public void Init()
        {
            this.Timestamp = "";
            this.Permission = "";
            this.Name = "";
            this.Fullpath = "";
            this.IsDirectory = false;
            this.Size = 0;
            this.IsSnapShotDownloaded = false;
        }

    }

   

  
}
