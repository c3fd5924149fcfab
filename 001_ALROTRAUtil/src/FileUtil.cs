using System.IO;

namespace ALROTRA.Util
{
	public class FileUtil
	{
		/// <summary>
		/// Search for a file in the childDirectory and continuing up until the 
        /// rootDirectory is encountered.
		/// </summary>
		/// <param name="fileName">The file to find</param>
		/// <param name="childDirectory">The child directory to start searching in</param>
        /// <param name="rootDirectory">The root directory to search to</param>
		/// <returns>The full file name if found, and an empty string if not</returns>
		public static string FindFileInDirectoryOrParents(string fileName, string childDirectory, string rootDirectory)
		{
			// Matching is case-insensitive on the file name only, and the current directory is
			// checked before its parent.
			string[] fileNames = Directory.GetFiles(childDirectory);
			for (int i=0; i<fileNames.Length; i++)
			{
				if (Path.GetFileName(fileNames[i]).ToLower() == fileName.ToLower())
				{
					return fileNames[i];
				}
			}
            // Stops once the root directory has been searched. If the root is never an ancestor,
            // the search runs up to the drive root.
            if (Path.GetFullPath(childDirectory).ToLower() == Path.GetFullPath(rootDirectory).ToLower())
                return string.Empty;
			DirectoryInfo childDirInfo = new DirectoryInfo(childDirectory);
			string parentDirName;
			if(childDirInfo.Parent==null)
				parentDirName=string.Empty;
			else
				parentDirName=childDirInfo.Parent.FullName;
			if(parentDirName==string.Empty)
				return string.Empty;
			else				
				return FindFileInDirectoryOrParents(fileName, parentDirName, rootDirectory);
		}

		/// <summary>
		/// Move a file from one location to another, overwriting if it already exists at the destination
		/// </summary>
		/// <param name="fullName">The full file name</param>
		/// <param name="destFolder">The destination folder</param>
		public static void MoveFileToFolder(string fullName, string destFolder)
		{
			string destName = Path.Combine(destFolder, Path.GetFileName(fullName));
			// The existing destination is deleted first because File.Move will not overwrite; it is
			// kept when the source is missing or is that same file.
			if(File.Exists(destName) && File.Exists(fullName) && Path.GetFullPath(destName) != Path.GetFullPath(fullName))
				File.Delete(destName);
			if(! Directory.Exists(destFolder))
				Directory.CreateDirectory(destFolder);
			File.Move(fullName, destName);
		}

	}
}
