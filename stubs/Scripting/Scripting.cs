// Scripting: stand-in for the scripting runtime's FileSystemObject, Folder, Files and File (a COM server
// outside the project, and there is no COM under Mono), over System.IO, with only the members that its
// callers (017 and 036, local recording search) use. Its full name, Scripting.FileSystemObject, is the
// ProgId that they pass to CreateObject. Folders and files are listed in name order, as NTFS lists them.
using System;
using System.Collections;
using System.IO;
using System.Linq;

namespace Scripting
{
    public class FileSystemObject
    {
        public bool FolderExists(string FolderSpec) => Directory.Exists(FolderSpec);

        public bool FileExists(string FileSpec) => System.IO.File.Exists(FileSpec);

        public Folder GetFolder(string FolderPath)
        {
            if (!Directory.Exists(FolderPath)) throw new DirectoryNotFoundException("Path not found: " + FolderPath);
            return new Folder(new DirectoryInfo(FolderPath));
        }
    }

    /// <summary>The coclass name under which the interop declares the creatable FileSystemObject.</summary>
    public class FileSystemObjectClass : FileSystemObject
    {
    }

    public class Folder
    {
        private readonly DirectoryInfo dir;

        internal Folder(DirectoryInfo dir) { this.dir = dir; }

        public string Name => dir.Name;

        public Folders SubFolders => new Folders(dir);

        public Files Files => new Files(dir);
    }

    public class Folders : IEnumerable
    {
        private readonly DirectoryInfo dir;

        internal Folders(DirectoryInfo dir) { this.dir = dir; }

        public IEnumerator GetEnumerator() =>
            dir.GetDirectories().OrderBy(d => d.Name, StringComparer.OrdinalIgnoreCase).Select(d => new Folder(d)).GetEnumerator();
    }

    public class Files : IEnumerable
    {
        private readonly DirectoryInfo dir;

        internal Files(DirectoryInfo dir) { this.dir = dir; }

        public IEnumerator GetEnumerator() =>
            dir.GetFiles().OrderBy(f => f.Name, StringComparer.OrdinalIgnoreCase).Select(f => new File(f)).GetEnumerator();
    }

    public class File
    {
        private readonly FileInfo file;

        internal File(FileInfo file) { this.file = file; }

        public string Name => file.Name;
    }
}
