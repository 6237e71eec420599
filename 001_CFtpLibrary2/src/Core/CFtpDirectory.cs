using System;
using System.Text.RegularExpressions;
using System.Collections;
using System.Runtime.Serialization;
using CFtpLibrary2.Common;

namespace CFtpLibrary2.Core
{
	/// <summary>
	/// This will represent a single directory on the FTP.
	/// </summary>
	[Serializable()]
	public class CFtpDirectory
	{
		/// <summary>
		/// Name is the last path segment; the root directory gets an empty name.
		/// </summary>
		private string			m_name;
		/// <summary>
		/// Set by the one-argument constructor, this path always ends with "/", so child paths are
		/// built by plain concatenation.
		/// </summary>
		private	string			m_fullPath;
		/// <summary>
		/// Null until the first entry is added, and reset to null on every load, so callers must
		/// handle a null array as well as an empty one.
		/// </summary>
		private	FtpItemInfo[]	m_subDirectories;
		private	FtpItemInfo[]	m_files;
		private bool			m_isDownloaded;

		//regular expression to parse a line in the directory listing
		//Support all known (unix/dos) FTP dir styles
		//drwxr-xr-x   2 0        0             512 Apr  8  1994 etc
		//lrwxrwxrwx   1 0        0              12 Aug 29  1997 ls -> 
		//drwxr-xr-x   3 0        0             512 Sep  5  1999 pub
		//-rw-r--r--   1 0        0          309542 Aug 19  1999 ls-lR.Z
		//-rwxr-xr-x 1 root   root     2990 Jan 14 08:21 release5.sh
		//-rw------T 1 open       open           493 Jul  3 20:33 user.allow
		//drwx--x--- 2 open       open           512 Mar  3 10:20 var
		//-rw-r--r-- 1 ftp staff 1448193 Sep 18 14:06 file.txt
		//drwxr-xr-x 3 ftp staff    1024 Sep 24 14:58 pub
		//-rw-r--r-- 1 ftp staff 1448193 Sep 20 15:52 file1.txt
		//-rw-r--r-- 1 ftp staff 1448193 Sep 24 17:34 file3.txt
		//-rw--w---- 1 user group  1689 Jul 16 11:54 CS-instructions.txt
		//-rwxr-xr-x 1 root root   2990 Jan 14 08:21 release5.sh
		//-rw------T 1 open open    493 Jul  3 20:33 user.allow
		//drwx--x--- 2 open open    512 Mar  3 10:20 var
		//-rw-r--r-- 1 ftp  ftp  1448193  Sep 18 14:06 file.txt
		//drwxr-xr-x 2 ftp  ftp     1024 Sep 24 14:57 pub
		//-rw-r--r-- 1 ftp  ftp  1448193  Sep 24 14:59 file1.txt
		//-rw-r--r-- 1 ftp ftp 1448193 Sep 24 15:50 file2.txt
		//-rw-r--r-- 1 ftp ftp 1448193 Sep 24 16:39 file3.txt
		//drwxr-xr-x 3 ftp ftp    1024 Sep 24 15:00 pub
		[field: NonSerialized()]
		private Regex m_UnixListLineExpression	= new Regex(@"(?<dir>[\-ld])(?<permission>([\-r][\-w][\-xs]){3})\s+\d+\s+\w+\s+\w+\s+(?<size>\d+)\s+(?<timestamp>\w+\s+\d+\s+\d{1,2}:\d{1,2})\s+(?<name>.+)\s*");
		/// <summary>
		/// Unix long listing with a year instead of a time of day, as for older entries like "Apr
		/// 8  1994".
		/// </summary>
		[field: NonSerialized()]
		private Regex m_UnixListLineExpression1	= new Regex(@"(?<dir>[-ld])(?<permission>([\-r][\-w][\-xs]){3})\s+\d+\s+\w+\s+\w+\s+(?<size>\d+)\s+(?<timestamp>\w+\s+\d+\s+\d{4})\s+(?<name>.+)\s*");
		/// <summary>
		/// Owner and group are both numeric here and only one of the two columns is matched, so
		/// lines with a single numeric owner column fit.
		/// </summary>
		[field: NonSerialized()]
		private Regex m_UnixListLineExpression2	= new Regex(@"(?<dir>[-ld])(?<permission>([\-r][\-w][\-xs]){3})\s+\d+\s+\d+\s+(?<size>\d+)\s+(?<timestamp>\w+\s+\d+\s+\d{1,2}:\d{1,2})\s+(?<name>.+)\s*");
		[field: NonSerialized()]
		private Regex m_UnixListLineExpression3	= new Regex(@"(?<dir>[-ld])(?<permission>([\-r][\-w][\-xs]){3})\s+\d+\s+\d+\s+(?<size>\d+)\s+(?<timestamp>\w+\s+\d+\s+\d{4})\s+(?<name>.+)\s*");
		/// <summary>
		/// Owner and group names that contain hyphens, which \w alone would not match.
		/// </summary>
		[field: NonSerialized()]
		private Regex m_UnixListLineExpression4	= new Regex(@"(?<dir>[\-ld])(?<permission>([\-r][\-w][\-xs]){3})\s+\d+\s+\w+\-+\w+\s+\w+\-+\w+\s+(?<size>\d+)\s+(?<timestamp>\w+\s+\d+\s+\d{1,2}:\d{1,2})\s+(?<name>.+)\s*");
		[field: NonSerialized()]
		private Regex m_UnixListLineExpression5	= new Regex(@"(?<dir>[\-ld])(?<permission>([\-r][\-w][\-xs]){3})\s+\d+\s+\w+\-+\w+\s+\w+\-+\w+\s+(?<size>\d+)\s+(?<timestamp>\w+\s+\d+\s+\d{4})\s+(?<name>.+)\s*");
		
		/// <summary>
		/// DOS style, e.g. "04-08-94  10:20AM  &lt;DIR&gt;  etc"; the size group is empty for
		/// directories.
		/// </summary>
		[field: NonSerialized()]
		private Regex m_DosListLineExpression   = new Regex(@"(?<timestamp>\d{2}\-\d{2}\-\d{2}\s+\d{2}:\d{2}[Aa|Pp][mM])\s+(?<dir>\<\w+\>){0,1}(?<size>\d+){0,1}\s+(?<name>.+)\s*");
		/// <summary>
		/// Create a new instance of this class
		/// </summary>
		/// <param name="Fullpath">FUll path to the directory</param>
		public CFtpDirectory(string Fullpath)
		{
			this.m_subDirectories = null;
			this.m_files		  = null;

			// A one-character path is taken to be the root, whatever that character is.
			if (Fullpath.Length == 1)
			{
				this.m_fullPath = "/";
				this.m_name	= "";
			}
			else
			{
				if (Fullpath.EndsWith("/")) 
				{
					// A trailing slash is removed so LastIndexOf finds the separator before the
					// name; "/pub/files/" gives the name "files" and the full path "/pub/files/".
					Fullpath = Fullpath.Substring(0, Fullpath.Length-1);
				}

				// With no slash at all this is -1, so the whole path becomes the name.
				int endFullPath = Fullpath.LastIndexOf("/");
				this.m_fullPath = Fullpath + @"/";
				this.m_name	= Fullpath.Substring(endFullPath+1);
			}
		}

		/// <summary>
		/// Create a new instance of this class
		/// </summary>
		public CFtpDirectory(string Fullpath, Queue List) : this(Fullpath, List, false)
		{
		}
		
		/// <summary>
		/// Create a new instance of this class
		/// </summary>
		public CFtpDirectory(string Fullpath, Queue List, bool Downloaded) : this(Fullpath)
		{
			// Must be set before loading, because every parsed entry copies this flag.
			this.m_isDownloaded = Downloaded;
			this.LoadDirectoryItems(List);
		}

		/// <summary>
		/// The expressions are not serialized, so a deserialized snapshot takes them from a new
		/// instance before it parses a listing.
		/// </summary>
		[OnDeserialized()]
		private void OnDeserialized(StreamingContext context)
		{
			CFtpDirectory parser = new CFtpDirectory("/");
			this.m_UnixListLineExpression = parser.m_UnixListLineExpression;
			this.m_UnixListLineExpression1 = parser.m_UnixListLineExpression1;
			this.m_UnixListLineExpression2 = parser.m_UnixListLineExpression2;
			this.m_UnixListLineExpression3 = parser.m_UnixListLineExpression3;
			this.m_UnixListLineExpression4 = parser.m_UnixListLineExpression4;
			this.m_UnixListLineExpression5 = parser.m_UnixListLineExpression5;
			this.m_DosListLineExpression = parser.m_DosListLineExpression;
		}

		/// <summary>
		/// Destructor for the object
		/// </summary>
		~CFtpDirectory()
		{
			// Only some of the expressions are cleared here.
			this.m_UnixListLineExpression = null;
			this.m_UnixListLineExpression1 = null;
			this.m_UnixListLineExpression2 = null;
			this.m_DosListLineExpression = null;

		}

		/// <summary>
		/// Property to get the files in this iteminfo
		/// </summary>
		public FtpItemInfo[] Files {
			get{ 
				return this.m_files;
			}
		}
		
		/// <summary>
		/// Property to get the subdirectories in this iteminfo
		/// </summary>
		public FtpItemInfo[] SubDirectories {
			get{ return this.m_subDirectories;}
		}

		/// <summary>
		/// Name of this iteminfo
		/// </summary>
		public string Name {
			get{ return this.m_name;}
			set{ this.m_name = value;}
		}

		/// <summary>
		/// Fullpath to this iteminfo
		/// </summary>
		public string Fullpath {
			get{ return this.m_fullPath;}
			set{ this.m_fullPath = value;}
		}
		
		/// <summary>
		/// Refreshes the subdirectories and the files in this iteminfo
		/// </summary>
		/// <param name="List">Unformatted list as queue object</param>
		public void Refresh(Queue List)
		{
			// Replaces the current files and subdirectories; nothing from the previous listing is
			// kept.
			this.LoadDirectoryItems(List);
		}

		/// <summary>
		/// Add a file to the iteminfo.
		/// </summary>
		public void AddFile(FtpItemInfo item)
		{
			CFtpLibrary2.Common.CFtpLog.LogMessageSnap("-- Adding file(" + item.Fullpath + ") to local snapshot", "AddFile");		
			CFtpLibrary2.Common.CFtpLog.LogMessageSnap("-- Remote:" + item.Fullpath + "\t" + item.Size + "\t" + item.Timestamp + "\t" + item.IsSnapShotDownloaded, "AddFile");		
			// The array grows by one per call; a duplicate name is not checked.
			this.m_files = CArray.AddToArray(this.m_files, item);
		}


		/// <summary>
		/// Add a file to the iteminfo.
		/// </summary>
		public void AddFile(string Name, bool Downloaded)
		{
			FtpItemInfo item = new FtpItemInfo();
			item.Init();
			item.IsDirectory = false;
			item.Name		 = Name;

			//build full path to the file
			if (this.m_fullPath.EndsWith("/"))
			{
				// The existing path normally ends with "/", but this also covers a Fullpath set
				// through the property without one.
				item.Fullpath	 = this.m_fullPath + Name;
			}
			else
			{
				item.Fullpath	 = this.m_fullPath + @"/" + Name;
			}

			item.IsSnapShotDownloaded = Downloaded;
			this.AddFile(item);
		}

		/// <summary>
		/// Remove a file from the iteminfo
		/// </summary>
		public void RemoveFile(int index)
		{
			this.m_files = CArray.RemoveFromArray(this.m_files, index);
		}

		/// <summary>
		/// Add empty iteminfo directory to the iteminfo
		/// </summary>
		public void AddDirectory(FtpItemInfo item)
		{
			CFtpLibrary2.Common.CFtpLog.LogMessageSnap("-- Adding empty iteminfo(" + item.Fullpath + ") directory to (" + this.Fullpath + 
																		") of Local Snapshot", "AddDirectory");		
			this.m_subDirectories = CArray.AddToArray(this.m_subDirectories, item);
		}

		/// <summary>
		/// Add empty directory to the iteminfo
		/// </summary>
		public void AddDirectory(string Name, bool Downloaded)
		{
			FtpItemInfo item = new FtpItemInfo();
			item.Init();
			item.IsDirectory = true;
			item.Name		 = Name;

			//build full path to the directory
			if (this.m_fullPath.EndsWith("/"))
			{
				// Directory paths keep a trailing "/", matching the shape the constructor
				// produces.
				item.Fullpath	 = this.m_fullPath + Name + @"/";
			}
			else
			{
				item.Fullpath	 = this.m_fullPath + "/" + Name + @"/";
			}

			item.IsSnapShotDownloaded = Downloaded;
			this.AddDirectory(item);
		}
		
		/// <summary>
		/// Remove an iteminfo directory from this iteminfo
		/// </summary>
		public void RemoveDirectory(int index)
		{
			this.m_subDirectories = CArray.RemoveFromArray(this.m_subDirectories, index);
		}

		
		/// <summary>
		/// Sets file status for a directory
		/// </summary>
		public void SetDirectoryStatus(int index, bool status)
		{
			// The index must be valid for the current array, for example from GetDirectoryIndex;
			// -1 or a null array throws.
			this.m_subDirectories[index].IsSnapShotDownloaded = status;
		}
		
		/// <summary>
		/// Sets the status for the file
		/// </summary>
		public void SetFileStatus(int index, bool status)
		{
			CFtpLibrary2.Common.CFtpLog.LogMessageSnap("-- Updating Local :" + this.m_files[index].Fullpath + "\t" + status,"SetFileStatus");
			// No bounds check is done; use an index from GetFileIndex that is not -1.
			this.m_files[index].IsSnapShotDownloaded = status;
		}

		/// <summary>
		/// Set the status for the file
		/// </summary>
		public void SetFileStatus(int index, bool status, string timestamp, long size, string permission)
		{
			CFtpLibrary2.Common.CFtpLog.LogMessageSnap("-- Updating Local :" + this.m_files[index].Fullpath + "\t" + size + "\t" + timestamp+ "\t" + status,"SetFileStatus");
			this.m_files[index].IsSnapShotDownloaded = status;
			
			//store standard attributes
			this.m_files[index].Timestamp = timestamp;
			this.m_files[index].Size	  = size;
			this.m_files[index].Permission= permission;
		}

		/// <summary>
		/// Gets the index for this file
		/// </summary>
		public int GetFileIndex(string name)
		{
			if (this.m_files != null)
			{
				FtpItemInfo iteminfo;
				// Returns the first match by exact, case-sensitive name, or -1 when there is no
				// match or no files.
				for (int i=0; i<= this.m_files.Length -1; i++)
				{
					iteminfo = (FtpItemInfo)this.m_files.GetValue(i);
					if (iteminfo.Name == name)
					{
						return i;
					}
				}
			}
			return -1;
		}

		/// <summary>
		/// Gets the index for this iteminfo
		/// </summary>
		public int GetDirectoryIndex(string name)
		{
			// A null array means no subdirectories, so -1 is returned.
			if (this.m_subDirectories != null)
			{
				FtpItemInfo iteminfo;
				for (int i=0; i<= this.m_subDirectories.Length -1; i++)
				{
					iteminfo = (FtpItemInfo)this.m_subDirectories.GetValue(i);
					if (iteminfo.Name == name)
					{
						return i;
					}
				}
			}
			
			return -1;
		}

		#region Private Functions
		/// <summary>
		/// Load directory items list with files and subdirectories
		/// </summary>
		private void LoadDirectoryItems(Queue lineQueue)
		{
			// The same instance is passed to every ParseListLine call and then added to the
			// arrays.
			FtpItemInfo info = new FtpItemInfo();
			int dirCount = 0;
			int fileCount = 0;
			// Cleared first so an empty queue or a listing with no matching lines leaves both
			// arrays null.
			this.m_subDirectories = null;
			this.m_files = null;

			// Lines that match no known format, such as a "total" header, are skipped.
			foreach (string line in lineQueue)
			{
				//we need the . and .. names out
				if ((this.ParseListLine(line, ref info)) && (info.Name != ".") && (info.Name != ".."))
				{
					if (info.IsDirectory)
					{
						m_subDirectories = CArray.AddToArray(m_subDirectories, info);
						// These counters are kept but not read after the loop.
						dirCount += 1;
					}
					else
					{
						m_files = CArray.AddToArray(m_files, info);
						fileCount += 1;
					}
				}
			}
		}



		/// <summary>
		/// Parse each line in the iteminfo
		/// </summary>
		private bool ParseListLine(string line, ref FtpItemInfo info)
		{
			Match matchingListLine;
			matchingListLine = MatchingListLine(line);
			if (matchingListLine == null)
			{
				return false;
			}

			// Init runs only after a match succeeds, so a failed line leaves info untouched.
			info.Init();
			info.IsSnapShotDownloaded = this.m_isDownloaded;

			string dir  = matchingListLine.Groups["dir"].Value;
			info.Name = matchingListLine.Groups["name"].Value;
			
			/*
			   Check if it is a directory/file, if it is a link then truncate the target link
			   remove the lnk portion of the line.
			 */
			if (dir != "" && dir != "-")
			{
				info.IsDirectory = true;
				if ((dir == "l") && (info.Name.IndexOf("->", 0) >= 0))
				{
					// Cuts the name before the space ahead of "->", so "ls -> x" becomes "ls".
					info.Name = info.Name.Substring(0, info.Name.IndexOf("->", 0) - 1);
				}
			}
			else
			{
				// Only files get a size; a DOS line can have an empty size group, which would make
				// this parse fail.
				info.Size	= long.Parse(matchingListLine.Groups["size"].Value);
			}

			// RUN CHECKS - There is a problem when the name has illegal characters for the filesystem. We
			//				have to remove the characters so the name is understandable by the
			//				file system
			if (info.Name.IndexOfAny(new char[] { '/','\\',':','*','?','"','<','>','|' } ) >= 0)
			{
				info.Name = info.Name.Replace(@"\", "");
				info.Name = info.Name.Replace(@"/", "");
				info.Name = info.Name.Replace(@":", "");
				info.Name = info.Name.Replace(@"*", "");
				info.Name = info.Name.Replace(@"?", "");
				info.Name = info.Name.Replace(@"""", "");
				info.Name = info.Name.Replace(@"<", "");
				info.Name = info.Name.Replace(@">", "");
				info.Name = info.Name.Replace(@"|", "");
			}
			// The entry path is built from the cleaned name; directories get no trailing "/" here,
			// unlike AddDirectory.
			info.Fullpath = this.m_fullPath + info.Name;

			//store standard attributes
			string	permission		= matchingListLine.Groups["permission"].Value;
			if (permission != "")
			{
				// Stored with its type letter, e.g. "d" + "rwxr-xr-x".
				info.Permission = dir + permission;	
			}
			
			string ts = matchingListLine.Groups["timestamp"].Value;
			if (ts != "")
			{
				info.Timestamp = ts;
			}
			
			return true;
		}


		/// <summary>
		/// Check if the match is valid
		/// </summary>
		private Match MatchingListLine(string line)
		{
			// The patterns are tried in a fixed order and the first match wins; the DOS pattern
			// comes last so it never takes a line a Unix pattern would match.
			Match matchingListLine = this.m_UnixListLineExpression.Match(line);
			if (matchingListLine.Success)
			{
				return matchingListLine;
			}

			matchingListLine = this.m_UnixListLineExpression1.Match(line);
			if (matchingListLine.Success)
			{
				return matchingListLine;
			}

			matchingListLine = this.m_UnixListLineExpression2.Match(line);
			if (matchingListLine.Success)
			{
				return matchingListLine;
			}


			matchingListLine = this.m_UnixListLineExpression3.Match(line);
			if (matchingListLine.Success)
			{
				return matchingListLine;
			}


			matchingListLine = this.m_UnixListLineExpression4.Match(line);
			if (matchingListLine.Success)
			{
				return matchingListLine;
			}


			matchingListLine = this.m_UnixListLineExpression5.Match(line);
			if (matchingListLine.Success)
			{
				return matchingListLine;
			}


			matchingListLine = this.m_DosListLineExpression.Match(line);
			if (matchingListLine.Success)
			{
				return matchingListLine;
			}

			// Null tells the caller to skip the line.
			return null;

		}
		#endregion Private Functions
	}
}
