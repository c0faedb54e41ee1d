namespace com.quavanex.catjwsinfra
{
	using java.io;
	using java.lang;

	/// <summary>
	/// <b>Role</b>: Iterate over the contents of a given directory and its
	/// subdirectory recursively.
	/// </summary>
	public class DirectoryIterator
	{

		/// <summary>
		/// <b>Role</b>: Constructor </summary>
		/// <param name="directory"> directory to iterate over </param>
		public DirectoryIterator(File directory)
		{
			// A null directory and a path that is missing or not a directory are rejected with
			// different exceptions.
			if (directory == null)
			{
				throw new NullPointerException();
			}
			else if (! directory.exists() || ! directory.isDirectory())
			{
				throw new IllegalArgumentException();
			}

			_directory = directory;
			// The listing is taken once here, so files added or removed later are not seen by this
			// iterator.
			string[] fileNames = directory.list();

			// list() can return null on an I/O error; the directory is then treated as empty.
			if (fileNames == null)
			{
				fileNames = new string[0];
			}
			_directoryContents = new File[fileNames.Length];
			for (int i = 0; i < fileNames.Length; ++i)
			{
				_directoryContents[i] = new File(_directory, fileNames[i]);
			}
		}

		/// <returns> true if a file is available for iteration. </returns>
		public virtual bool hasNextFile()
		{
			// No more files if:
			// 1) all the files were already iterated over and
			// 2) no subdirectory iterator is available or there is no additional
			// file in its subdirectory.
			return ! (_directoryContents == null || index >= _directoryContents.Length) || (_subdirectoryIterator != null && _subdirectoryIterator.hasNextFile());
		}

		/// <summary>
		/// <b>Role</b>: Returns the next file </summary>
		/// <returns> next available file.
		/// </returns>
		public virtual File nextFile()
		{
			// Files are returned depth first: a subdirectory is returned itself, then all of its
			// contents, before its next sibling.
			if (_subdirectoryIterator != null)
			{
				if (_subdirectoryIterator.hasNextFile())
				{
					return _subdirectoryIterator.nextFile();
				}
				else
				{
					// Dropping the exhausted child lets hasNextFile below look only at this
					// directory's remaining entries.
					_subdirectoryIterator = null;
				}
			}

			if (! hasNextFile())
			{
				throw new IllegalStateException();
			}

			File file = _directoryContents[index];

			if (file.isDirectory())
			{
				// The child iterator is created now but only used from the next call, after the
				// directory itself is returned.
				_subdirectoryIterator = new DirectoryIterator(file);
			}

			++index;

			return file;
		}

		/// <summary>
		/// Directory being iterated over.
		/// </summary>
		private File _directory;

		/// <summary>
		/// Contents of the current directory.
		/// </summary>
		private File[] _directoryContents;

		/// <summary>
		/// Position in _directoryContents
		/// </summary>
		private int index;

		/// <summary>
		/// Used when the sub directories are encountered.
		/// </summary>
		private DirectoryIterator _subdirectoryIterator;
	}
}
