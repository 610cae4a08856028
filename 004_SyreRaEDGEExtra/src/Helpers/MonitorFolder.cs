using System;
using System.Collections.Generic;
using System.IO;
using Infragistics.Win.UltraWinGrid;

namespace SyreRa.EDGE.Extra.Helpers
{
	/// <summary>
	/// Gathers the distinct full paths of files created or changed in a watched folder and reports
	/// the running count.
	/// </summary>
	public class MonitorFolder
	{
		private List<String> _filePaths = new List<String>();
		private List<UltraGridColumn> _ultraGridColumn = new List<UltraGridColumn>();
		private FileSystemWatcher _fileSystemWatcher = new FileSystemWatcher();

		/// <summary>
		/// The constructor of the class
		/// </summary>
		public MonitorFolder()
		{
			// Starts watching the temp folder at once. The folderPath overload then points the
			// watcher at another folder.
			_fileSystemWatcher.Path = Path.GetTempPath();
			_fileSystemWatcher.Changed += new FileSystemEventHandler(fsw_Changed);
			_fileSystemWatcher.Created += new FileSystemEventHandler(fsw_Created);
			_fileSystemWatcher.EnableRaisingEvents = true;
		}

		public MonitorFolder(String folderPath)
			: this()
		{
			FolderPath = folderPath;
		}

		public String FolderPath
		{
			get { return _fileSystemWatcher.Path; }
			set
			{
				_fileSystemWatcher.Path = value;
				// Changing the folder clears the collected paths without raising FolderUpdate.
				lock (_filePaths)
				_filePaths.Clear();
			}
		}

		public event EventHandler<FolderEvent> FolderUpdate;

		/// <summary>
		/// Event for whenever a new file is created in the space
		/// </summary>
		void fsw_Created(object sender, FileSystemEventArgs e)
		{
			// A path counts once, even if it gets both Created and Changed events (on two threads).
			lock (_filePaths)
			if (!_filePaths.Contains(e.FullPath))
			{
				_filePaths.Add(e.FullPath);
				// The handler runs on the watcher's thread pool thread, not the UI thread.
				if (FolderUpdate != null) { FolderUpdate(this, new FolderEvent(_filePaths.Count)); }
			}
		}

		/// <summary>
		/// Event for whenever a file is changed in the space
		/// </summary>
		void fsw_Changed(object sender, FileSystemEventArgs e)
		{
			lock (_filePaths)
			if (!_filePaths.Contains(e.FullPath))
			{
				_filePaths.Add(e.FullPath);
				
				if (FolderUpdate != null) { FolderUpdate(this, new FolderEvent(_filePaths.Count)); }
			}
		}

		#region FuntionsOfTheFolderSweeper
		/// <summary>
		/// Method to clear out the collected file paths
		/// </summary>
		public void Reset()
		{
			lock (_filePaths)
			_filePaths.Clear();
			
			if (FolderUpdate != null) { FolderUpdate(this, new FolderEvent(_filePaths.Count)); }
		}

		/// <summary>
		/// Method to retrurn the file paths
		/// </summary>
		public List<String> ReturnFilePaths()
		{
			// A copy taken under the lock, so the watcher's threads cannot change it while the
			// caller reads it.
			lock (_filePaths)
			return new List<String>(_filePaths);
		}

		public class FolderEvent : EventArgs
		{
			private int _fileTotal;

			public FolderEvent(int fileTotal)
			{
				_fileTotal = fileTotal;
			}

			public int FileTotal
			{
				get { return _fileTotal; }
				set { _fileTotal = value; }
			}
		}

		#endregion
	}

}
