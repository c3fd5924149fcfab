/*
 * Uses a fresh temporary directory tree, deleted in the finally block, to test FileUtil's upward
 * file search and how it moves a file over an existing one.
 */
using System;
using System.IO;
using Xunit;

namespace ALROTRA.Util.Tests
{
	public class FileUtilTests
	{
		[Fact]
		public void FindsAFileUpwardsUpToTheRootAndMovesOverAnExistingOne()
		{
			string root = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString());
			string child = Path.Combine(root, "a", "b");
			Directory.CreateDirectory(child);
			try
			{
				File.WriteAllText(Path.Combine(root, "a", "Find.Me"), "new");
				// The search ignores case and climbs from a/b until it finds a/Find.Me. When the
				// stop directory is a/b itself, nothing above it is searched and an empty string
				// is returned.
				Assert.Equal(Path.Combine(root, "a", "Find.Me"), FileUtil.FindFileInDirectoryOrParents("find.me", child, root));
				Assert.Equal("", FileUtil.FindFileInDirectoryOrParents("find.me", child, Path.Combine(root, "a", "b")));
				Assert.Equal("", FileUtil.FindFileInDirectoryOrParents("none.txt", child, root));

				string dest = Path.Combine(root, "moved");
				Directory.CreateDirectory(dest);
				File.WriteAllText(Path.Combine(dest, "Find.Me"), "old");
				// The existing Find.Me in the destination is replaced by the moved file.
				FileUtil.MoveFileToFolder(Path.Combine(root, "a", "Find.Me"), dest);
				Assert.Equal("new", File.ReadAllText(Path.Combine(dest, "Find.Me")));
				Assert.False(File.Exists(Path.Combine(root, "a", "Find.Me")));

				// Moving a file into its own folder leaves it in place, and a missing source
				// throws FileNotFoundException without touching the destination.
				FileUtil.MoveFileToFolder(Path.Combine(dest, "Find.Me"), dest);
				Assert.Equal("new", File.ReadAllText(Path.Combine(dest, "Find.Me")));
				Assert.Throws<FileNotFoundException>(() => FileUtil.MoveFileToFolder(Path.Combine(root, "a", "Find.Me"), dest));
				Assert.True(File.Exists(Path.Combine(dest, "Find.Me")));
			}
			finally
			{
				Directory.Delete(root, true);
			}
		}
	}
}
