/*
 * Keeps a serializable tree of remote directories, each node pairing a CFtpDirectory with its
 * child nodes, and stores it per bookmark as a .sns file beside the executing assembly. During a
 * transfer, status changes are not written into the tree at once: UpdateSnapShotTempFile appends
 * tab-separated lines to a .sns.tmp file. RenameSnsTmpFileAndUpdateSnapshot later rotates that
 * file to .cur and then .mov. It replays each line by building any missing nodes with
 * BuildSnapshotHierarchy, setting the file's status with UpdateSnapShot, and removing downloaded
 * items from a transfer queue. Appending, renaming .tmp, existence checks and saving run inside
 * DoSnapShotOperation under a lock on the type object, which GetSnapShot also takes while reading.
 */
using System;
using System.IO;
using CFtpLibrary2.Core;
using System.Runtime.Serialization.Formatters.Binary;
using System.Reflection;
using System.Windows.Forms;

namespace CFtpLibrary2.Common
{
    /// <summary>
    /// One node per directory; paths are compared throughout with a trailing slash appended, so
    /// prefix tests respect folder boundaries: "/a/" is not a prefix of "/ab/".
    /// </summary>
    [Serializable]
    public class CFtpSnapShot
    {

        /// <summary>
        /// Must be set before any method that reads Directory.Fullpath is called;
        /// AddSubDirectory(string) sets it for the nodes it creates.
        /// </summary>
        public CFtpDirectory Directory;

        /// <summary>
        /// Child nodes; null rather than empty until the first AddSubDirectory, so every walk below
        /// checks for null before iterating.
        /// </summary>
        public CFtpSnapShot[] SubDirectories = null;


        public static volatile bool m_locked;


        /// <summary>
        /// Replaces SubDirectories with the array CArray.RemoveFromArray returns for the given
        /// index; the folder's entry in Directory is not touched.
        /// </summary>
        public void RemoveSnapshotFromFoldersList(int index)
        {
            this.SubDirectories = CArray.RemoveFromArray(SubDirectories, index);
        }



        /// <summary>
        /// Appends an existing node as a child but does not register the name in Directory, which
        /// BuildSnapshotHierarchy does separately with AddDirectory. Reads Directory.Fullpath for
        /// the log line, so Directory must be non-null.
        /// </summary>
        public void AddSubDirectory(CFtpSnapShot snapshot)
        {
            CFtpLog.LogMessageSnap("-- Adding empty snapshot directory to (" + this.Directory.Fullpath + ") of Local Snapshot ",System.Reflection.MethodInfo.GetCurrentMethod().Name);
            this.SubDirectories = CArray.AddToArray(SubDirectories, snapshot);

           

        }

        /// <summary>
        /// Builds the child's path by joining with a single slash: parent "/pub" or "/pub/" plus
        /// "docs" both give "/pub/docs", stored without a trailing slash.
        /// </summary>
        public void AddSubDirectory(string name)
        {
            CFtpSnapShot temp = new CFtpSnapShot();
            string temppath = this.Directory.Fullpath;
            if (!temppath.EndsWith("/"))
            {
                temppath += "/";
            }
            temppath += name;
            temp.Directory = new CFtpDirectory(temppath);

            this.AddSubDirectory(temp);


        }
        /// <summary>
        /// Serialization happens in DoSnapShotOperation's Save case, so it holds the same lock as
        /// reads and temp-file updates; exceptions from writing are not caught here and reach the
        /// caller.
        /// </summary>
        public bool SaveToFile(string Bookmark)
        {
            Object[] args = new Object[2];
            args[0] = Bookmark;
            args[1] = this;
            return DoSnapShotOperation("Save", args);
        }

        /// <summary>
        /// Walks down the tree to the node whose path equals FullRemotePath and records Name there,
        /// setting the status if the file is listed and adding it otherwise. Returns false when no
        /// node matches, which is why the replay runs BuildSnapshotHierarchy first; exceptions are
        /// logged and also yield false.
        /// </summary>
        public bool UpdateSnapShot(string FullRemotePath, string Name, bool Downloaded)
        {
            try
            {
                CFtpLog.LogMessageSnap("-- Updating Path:" + FullRemotePath + "\tName:" + Name + "\tStatus:" + Downloaded + " to snapshot",System.Reflection.MethodInfo.GetCurrentMethod().Name);
                string curpath = this.Directory.Fullpath;
                if (!curpath.EndsWith("/"))
                {
                    curpath += "/";
                }
                CFtpLog.LogMessageSnap("-- Current path in local snapshot is (" + curpath + ") in Local Snapshot ",System.Reflection.MethodInfo.GetCurrentMethod().Name);
                if (!FullRemotePath.EndsWith("/"))
                {
                    FullRemotePath += "/";
                }
                // Prefix test: only a node whose path starts the target can contain it, so
                // branches that cannot hold the target are skipped.
                if (FullRemotePath.IndexOf(curpath) == 0)
                {
                    if (curpath == FullRemotePath)
                    {
                        int index;

                        index = this.Directory.GetFileIndex(Name);
                        if (index >= 0)
                        {
                            this.Directory.SetFileStatus(index, Downloaded);
                        }
                        else
                        {
                            this.Directory.AddFile(Name, Downloaded);
                        }
                        return true;

                    }
                    // The first child that reports success ends the search; with duplicate child
                    // paths only the earliest is updated.
                    if (this.SubDirectories != null)
                    {
                        foreach (CFtpSnapShot tmp in this.SubDirectories)
                        {
                            if (tmp.UpdateSnapShot(FullRemotePath, Name, Downloaded))
                            {
                                return true;
                            }
                        }
                    }
                }

            }
            catch (CFtpException ex)
            {
                CFtpLog.LogMessageSnap(ex.Message, System.Reflection.MethodInfo.GetCurrentMethod().Name);
            }
            catch (Exception Ex)
            {
                CFtpLog.LogMessageSnap(Ex.Message, System.Reflection.MethodInfo.GetCurrentMethod().Name);
            }
            return false;
        }


        /// <summary>
        /// Ensures a node exists for FullRemotePath under this one, creating one missing level per
        /// recursion. Example: at "/a/" with target "/a/b/c/", no child matches, IndexOf finds the
        /// slash at 4, subdir is Substring(3, 1) = "b", node "/a/b" is added and the call recurses
        /// into it, which then creates "c". Returns false only when the target is not under this
        /// node.
        /// </summary>
        public bool BuildSnapshotHierarchy(string FullRemotePath)
        {
            string curpath = this.Directory.Fullpath;
            if (!curpath.EndsWith("/"))
            {
                curpath += "/";
            }
            CFtpLog.LogMessageSnap("-- Current path in local snapshot is (" + curpath + ") in Local Snapshot ",System.Reflection.MethodInfo.GetCurrentMethod().Name);
            if (!FullRemotePath.EndsWith("/"))
            {
                FullRemotePath += "/";
            }
            // An exact match after normalisation means the node already exists and nothing is
            // created.
            if (curpath == FullRemotePath)
            {
                CFtpLog.LogMessageSnap("-- Found the path (" + FullRemotePath + ") in Local Snapshot", "BuildSnapShotHierarchy");

                return true;
            }

            CFtpLog.LogMessageSnap("-- Checking whether (" + FullRemotePath + ") in  current path (" + curpath + ") of Local Snapshot ", "BuildSnapShotHierarchy");
            if (FullRemotePath.IndexOf(curpath) == 0)
            {    
                CFtpLog.LogMessageSnap("-- (" + FullRemotePath + ") is in current path (" + curpath + ") of Local Snapshot ", "BuildSnapShotHierarchy");    
                if (this.SubDirectories != null)
                    {
                        foreach (CFtpSnapShot tmp in this.SubDirectories)
                        {                           
                            if (tmp.BuildSnapshotHierarchy(FullRemotePath))
                            {
                                return true;
                            }
                        }
                    }
                CFtpLog.LogMessageSnap("-- Creating (" + FullRemotePath + ") in current path (" + curpath + ") of Local Snapshot ", "BuildSnapShotHierarchy");
                

                // Here the target ends with a slash and is longer than curpath, so a slash is
                // always found at or after curpath.Length, marking the end of the next segment.
                int sindex = FullRemotePath.IndexOf("/", curpath.Length);
                string subdir = FullRemotePath.Substring(curpath.Length, sindex - curpath.Length);

                // Registers the folder in this node's directory listing as well as adding the
                // child node, so the listing and the tree agree.
                this.Directory.AddDirectory(subdir,true);

                this.AddSubDirectory(subdir);
                // The new child is last in SubDirectories, so the recursion continues from it.
                return this.SubDirectories[this.SubDirectories.GetLength(0) - 1].BuildSnapshotHierarchy(FullRemotePath);

            }
            CFtpLog.LogMessageSnap("-- (" + FullRemotePath + ") is not the child of currecnt path (" + curpath + ") in Local Snapshot ", "BuildSnapShotHierarchy");
            return false;
        }

        /// <summary>
        /// Same prefix walk as UpdateSnapShot, but hands back the matching node through
        /// FoundSnapshot; the ref is left unchanged when nothing matches.
        /// </summary>
        public bool Find(string fullremotepath, ref CFtpSnapShot FoundSnapshot)
        {
            string curpath = this.Directory.Fullpath;
            if (!curpath.EndsWith("/"))
            {
                curpath += "/";
            }
            if (!fullremotepath.EndsWith("/"))
            {
                fullremotepath += "/";
            }
            if (fullremotepath.IndexOf(curpath) == 0)
            {
                if (curpath == fullremotepath)
                {
                    FoundSnapshot = this;
                    return true;
                }
          
                if (this.SubDirectories != null)
                {
                    foreach (CFtpSnapShot tmp in this.SubDirectories)
                    {                           
                        if (tmp.Find(fullremotepath, ref FoundSnapshot))
                        {
                            return true;
                        }
                    }
                }
            }
           
            return false;
        }

        /// <summary>
        /// Snapshot files live next to the executing assembly and are named after the bookmark,
        /// e.g. bookmark "site1" gives "&lt;dir&gt;/site1.sns"; the temp files add .tmp, .cur, .mov
        /// or .bak to this path.
        /// </summary>
        public static string GetSnapshotFilePath(string Bookmark)
        {
            string path = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
            return Path.Combine(path, Bookmark + ".sns");
        }

        /// <summary>
        /// Any exception from the existence check is treated as no snapshot.
        /// </summary>
        public static bool SnapShotExists(string Bookmark)
        {
            string[] args = new string[1];
            args[0] = Bookmark;
            try
            {
                return DoSnapShotOperation("Exists", args);
            }
            catch
            {
                return false;
            }
        }

        /// <summary>
        /// Takes the type lock so a read never overlaps a Save that is replacing the file; a
        /// missing file makes the FileStream constructor throw FileNotFoundException to the caller.
        /// </summary>
        public static CFtpSnapShot GetSnapShot(string Bookmark)
        {

            CFtpSnapShot snapshot = null;
            lock (typeof(CFtpSnapShot))
            {
                String filepath = GetSnapshotFilePath(Bookmark);
                BinaryFormatter bf = new BinaryFormatter();
                FileStream fs = new FileStream(filepath, FileMode.Open, FileAccess.Read);
                try
                {
                    snapshot = (CFtpSnapShot)bf.Deserialize(fs);
                }
                catch (Exception Ex)
                {
                    throw Ex;
                }
                finally
                {
                    fs.Close();
                }
            }
            return snapshot;
        }
        /// <summary>
        /// Same as the four-argument overload, plus a block of log lines written only when the
        /// append succeeded; funcname and ftpType only feed the log.
        /// </summary>
        public static bool UpdateSnapShotTempFile(string Bookmark, string FullRemotePath, string Name, bool Downloaded, string funcname, string ftpType)
        {
            bool status = false;
            status = UpdateSnapShotTempFile(Bookmark, FullRemotePath, Name, Downloaded);
            if (status)
            {
                CFtpLog.LogMessageSnap("", funcname);
                CFtpLog.LogMessageSnap("------Updating snaphot while downloading from " + ftpType + "--------", funcname);
                CFtpLog.LogMessageSnap("Bookmark : " + Bookmark + "\tFullRemotePath : " + FullRemotePath + "\tName : \t" + Name + "\tDownloaded : " + Downloaded, funcname);
                CFtpLog.LogMessageSnap("-------------------------------------------------------------", funcname);
            }
            
            return status;
        }

        /// <summary>
        /// Queues one status change by appending a line to the .tmp file rather than reserializing
        /// the tree. Downloaded travels as the text Convert.ToString gives ("True" or "False") and
        /// is parsed back with Convert.ToBoolean. Errors are logged and return false.
        /// </summary>
        public static bool UpdateSnapShotTempFile(string Bookmark, string FullRemotePath, string Name, bool Downloaded)
        {

            String[] args = new String[4];
            bool status = false;
            try
            {
                args[0] = Bookmark;
                args[1] = FullRemotePath;
                args[2] = Name;
                args[3] = Convert.ToString(Downloaded);
                status = DoSnapShotOperation("Update", args);
            }
            catch (CFtpException ex)
            {
                CFtpLog.LogMessageSnap(ex.Message, System.Reflection.MethodInfo.GetCurrentMethod().Name);

            }
            catch (Exception Ex)
            {
                CFtpLog.LogMessageSnap(Ex.Message, System.Reflection.MethodInfo.GetCurrentMethod().Name);
            }
            return status;

        }

        /// <summary>
        /// Replays queued changes into the in-memory tree and does not save it. Each pass asks
        /// DoSnapShotOperation to rename .tmp to .cur, returns true once no .cur exists, moves .cur
        /// to .mov unless a .mov is already waiting, then applies every .mov line and deletes the
        /// file. A .mov left by an earlier failed pass is therefore replayed before the newer .cur,
        /// keeping lines in write order.
        /// </summary>
        public static bool RenameSnsTmpFileAndUpdateSnapshot(string Bookmark, ref CFtpSnapShot snapshop, ref CFtpAddFileToQueueEventArgs[] queueItems )
        {
            String[] args = new String[1];
            String[] Contents = null;
            string filepath, path;
            string RemotePath, name;
            bool Downloaded, status = true;

            args[0] = Bookmark;
            filepath = CFtpSnapShot.GetSnapshotFilePath(Bookmark);
            string curfilepath = filepath + ".cur", movfilepath = filepath+".mov";
            CFtpLog.LogMessageSnap("-- Checking in temp files for any updates ", System.Reflection.MethodInfo.GetCurrentMethod().Name);

            // Loops because new lines can be appended to a fresh .tmp while the .mov is being
            // replayed; the loop ends only through a return.
            while (true)
            {
                CFtpLog.LogMessageSnap("-- Waiting to rename temp file ", System.Reflection.MethodInfo.GetCurrentMethod().Name);
                status = DoSnapShotOperation("RenameSNSTMP", args);
                if (!status)
                {
                    CFtpLog.LogMessageSnap("-- Could not successfulli Check in temp files for any updates ", "DownloadUsingSnapShot");
                    return status;
                }
                // No .cur after the rename step means no pending lines remain.
                if (!File.Exists(curfilepath))
                {
                    return status;
                }
                CFtpLog.LogMessageSnap("-- cur file exists for processing ", System.Reflection.MethodInfo.GetCurrentMethod().Name);
                if (!File.Exists(movfilepath))
                {
                    CFtpLog.LogMessageSnap("-- renaming cur to mov file for processing ", System.Reflection.MethodInfo.GetCurrentMethod().Name);
                    // Moving .cur aside frees its name, so the next rename step can promote a new
                    // .tmp.
                    File.Move(curfilepath, movfilepath);
                }
                if (File.Exists(movfilepath))
                {
                    CFtpLog.LogMessageSnap("-- mov file exists for processing ", System.Reflection.MethodInfo.GetCurrentMethod().Name);
                    using (StreamReader sr = File.OpenText(movfilepath))
                    {
                        // Each line holds RemotePath, Name and the True/False status separated by
                        // tabs, as written by the Update case.
                        while (sr.Peek() != -1)
                        {
                            path = sr.ReadLine();
                            Contents = path.Split('\t');
                            RemotePath = Contents[0];
                            name = Contents[1];
                            Downloaded = Convert.ToBoolean(Contents[2]);
                         
                            // Build first, so UpdateSnapShot, which only updates existing nodes,
                            // finds the folder.
                            status = snapshop.BuildSnapshotHierarchy(RemotePath);
                            if (status)
                            {
                                status = snapshop.UpdateSnapShot(RemotePath, name, Downloaded);
                                if (status)
                                {
                                    // Only entries marked downloaded leave the queue; queueItems
                                    // may be null when the caller keeps no queue.
                                    if (queueItems != null)
                                    {
                                        if (Downloaded)
                                        {
                                            RemoveFromQueue(ref queueItems, RemotePath, name);
                                        }
                                    }
                                }
                                else
                                {
                                    CFtpLog.LogMessageSnap("-- Could not update file:" + name + "", System.Reflection.MethodInfo.GetCurrentMethod().Name);
                                }
                            }
                            else
                            {
                                CFtpLog.LogMessageSnap("-- Could not build hierarchy for path :" + RemotePath + "", System.Reflection.MethodInfo.GetCurrentMethod().Name);
                            }
                            // The first failing line stops the replay.
                            if (!status)
                            {
                                break;
                            }


                        }
                    }
                    // Returning before the delete keeps the .mov, so the next call retries it from
                    // its first line; lines already applied are applied again, which sets the same
                    // status.
                    if (!status)
                    {
                        return false;
                    }
                    File.Delete(movfilepath);
                }
            }
        }


        /// <summary>
        /// Runs one named file operation under the type lock and returns its status; an unknown
        /// operation name returns false. args is read by position in each case, and exceptions
        /// reach the caller.
        /// </summary>
        public static bool DoSnapShotOperation(string operation, object[] args)
        {
            string Bookmark, RemotePath, name;
            bool Downloaded;
            bool status = false;
            string filepath;
            FileStream fs = null;
            StreamWriter sw;
            lock (typeof(CFtpSnapShot))
            {
                switch (operation)
                {
                    #region ..rename sns if cur and tmp both exists
                    case "RenameSNSTMP":

                        Bookmark = (string)args[0];
                        filepath = CFtpSnapShot.GetSnapshotFilePath(Bookmark);
                        // A .tmp is promoted only when no .cur is pending, so an unreplayed .cur
                        // is never overwritten; the case returns true either way.
                        if (File.Exists(filepath+".tmp"))
                        {
                            CFtpLog.LogMessageSnap("-- Temp file exists to rename ", "dooperation");
                            if (!File.Exists(filepath + ".cur"))
                            {
                                CFtpLog.LogMessageSnap("-- rename temp file as cur file ", "dooperation");
                                File.Move(filepath + ".tmp", filepath + ".cur");
                            }
                            else
                            {
                                CFtpLog.LogMessageSnap("-- could not rename because cur file already exists ", "dooperation");
                            }
                        }
                        else
                        {
                            CFtpLog.LogMessageSnap("-- No temp file exists to rename ", "dooperation");
                        }
                        status = true;

                        break;
                    #endregion
                    #region ..add to temp entry to update snapshot later
                    case "Update":
                        Bookmark = (string)args[0];
                        RemotePath = (string)args[1];
                        name = (string)args[2];
                        Downloaded = Convert.ToBoolean(args[3]);
                        filepath = CFtpSnapShot.GetSnapshotFilePath(Bookmark);
                        // Lines are queued only when the .sns exists; otherwise nothing is written
                        // and the call still returns true.
                        if (File.Exists(filepath))
                        {
                            sw = null;
                            try
                            {
                                // The finally closes the writer only when WriteLine or the first
                                // Close threw, since sw is set to null after a successful close.
                                sw = File.AppendText(filepath + ".tmp");
                                sw.WriteLine(RemotePath + "\t" + name + "\t" + Downloaded);
                                sw.Close();
                                sw = null;

                            }
                            finally
                            {
                                if (sw != null)
                                {
                                    sw.Close();
                                }
                            }

                        }
                        status = true;
                        break;
                    #endregion
                    #region ..does snaphot file exists for the current bookmark
                    case "Exists":
                        Bookmark = (string)args[0];
                        filepath = CFtpSnapShot.GetSnapshotFilePath(Bookmark);
                        status = File.Exists(filepath);
                        break;
                    #endregion
                    #region ..serialize the snapshot current object to bin format
                    case "Save":
                        Bookmark = (string)args[0];
                        CFtpSnapShot snapshot = (CFtpSnapShot)args[1];
                        try
                        {
                            filepath = CFtpSnapShot.GetSnapshotFilePath(Bookmark);
                            BinaryFormatter bf = new BinaryFormatter();
                            // OpenOrCreate keeps old bytes, so SetLength(0) truncates before
                            // writing; writing to .bak leaves the existing .sns intact if
                            // Serialize throws.
                            fs = new FileStream(filepath + ".bak", FileMode.OpenOrCreate, FileAccess.Write, FileShare.Read);
                            fs.SetLength(0);
                            bf.Serialize(fs, snapshot);
                            status = true;
                        }
                        finally
                        {
                            if (fs != null)
                            {
                                fs.Close();
                            }
                        }
                        // The .sns is replaced only after a complete .bak is written; File.Delete
                        // does nothing when no .sns exists yet.
                        if (status)
                        {
                            File.Delete(filepath);
                            File.Move(filepath + ".bak", filepath);
                        }
                        break;
                    #endregion
                }
            }
            return status;
        }

        /// <summary>
        /// Removes the first queue item whose normalised path and file name match, so "/pub" and
        /// "/pub/" compare equal; ref is needed because the reassigned array must reach the caller.
        /// </summary>
        private static void RemoveFromQueue(ref CFtpAddFileToQueueEventArgs[] Queueitems, string remotepath, string name)
        {
            CFtpLog.LogMessageSnap("=====================Trying to Removed from queue=========================", "Removefromqueue");
            CFtpLog.LogMessageSnap(remotepath + "\t" + name, "Removefromqueue");
            if (!remotepath.EndsWith("/"))
            {
                remotepath += "/";
            }
            for (int i = 0; i < Queueitems.Length; i++)
            {
                CFtpAddFileToQueueEventArgs item = Queueitems[i];
                string queueremotepath = item.RemotePath;
                if (!queueremotepath.EndsWith("/"))
                {
                    queueremotepath += "/";
                }
               
                if (queueremotepath == remotepath && item.Filename == name)
                {
                    Queueitems = CArray.RemoveFromArray(Queueitems, i);
                    CFtpLog.LogMessageSnap("=====================Removed from queue=========================", "Removefromqueue");
                    CFtpLog.LogMessageSnap(queueremotepath + "\t" + item.Filename, "Removefromqueue");
                    CFtpLog.LogMessageSnap(remotepath + "\t" + name, "Removefromqueue");
                    CFtpLog.LogMessageSnap("================================================================", "Removefromqueue");
                    break;
                }
            }
            CFtpLog.LogMessageSnap("================================================================", "Removefromqueue");
        }


    }
}
