// Stand-in for FastDirectorySearch, an outside library (a quick file lister for Windows) that no
// registry serves. It lists the files of a folder, optionally of its subfolders too, whose names
// match a wildcard pattern (* and ?), without regard to case as on Windows, and gives each as a
// FileData with its name and full path. A folder that does not exist gives an empty listing.
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;

namespace FastDirectorySearch
{
    public class FileData
    {
        public readonly string Name;
        public readonly string Path;

        public FileData(string path)
        {
            Path = path;
            Name = System.IO.Path.GetFileName(path);
        }

        public override string ToString()
        {
            return Name;
        }
    }

    public static class FastDirectoryEnumerator
    {
        public static IEnumerable<FileData> EnumerateFiles(string path)
        {
            return EnumerateFiles(path, "*");
        }

        public static IEnumerable<FileData> EnumerateFiles(string path, string searchPattern)
        {
            return EnumerateFiles(path, searchPattern, SearchOption.TopDirectoryOnly);
        }

        public static IEnumerable<FileData> EnumerateFiles(string path, string searchPattern, SearchOption searchOption)
        {
            var match = new Regex("^" + Regex.Escape(searchPattern).Replace(@"\*", ".*").Replace(@"\?", ".") + "$",
                RegexOptions.IgnoreCase);
            if (!Directory.Exists(path))
                return Enumerable.Empty<FileData>();
            return Directory.EnumerateFiles(path, "*", searchOption)
                .Where(f => match.IsMatch(System.IO.Path.GetFileName(f)))
                .Select(f => new FileData(f));
        }

        public static FileData[] GetFiles(string path, string searchPattern, SearchOption searchOption)
        {
            return EnumerateFiles(path, searchPattern, searchOption).ToArray();
        }
    }
}
