// Stand-in for C1.Zip: zip files created, read and extracted through System.IO.Compression; only the members the
// callers use.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.IO.Compression;

namespace C1.Zip
{
    public class C1ZipEntry
    {
        internal C1ZipEntry(ZipArchiveEntry e) { FileName = e.FullName; SizeCompressed = e.CompressedLength; SizeUncompressed = e.Length; Date = e.LastWriteTime.DateTime; }
        public string FileName { get; }
        public long SizeCompressed { get; }
        public long SizeUncompressed { get; }
        public DateTime Date { get; }
    }

    /// <summary>The entries of the open zip file.</summary>
    public class C1ZipEntryCollection : IEnumerable
    {
        private readonly C1ZipFile owner;
        internal C1ZipEntryCollection(C1ZipFile owner) { this.owner = owner; }

        private List<C1ZipEntry> Read()
        {
            var list = new List<C1ZipEntry>();
            using (var z = ZipFile.OpenRead(owner.FileName)) foreach (var e in z.Entries) list.Add(new C1ZipEntry(e));
            return list;
        }

        public int Count { get { return Read().Count; } }
        public IEnumerator GetEnumerator() { return Read().GetEnumerator(); }

        /// <summary>Adds a file under its file name (the part after the last '\' or '/', as on Windows).</summary>
        public void Add(string fileName) { Add(fileName, Path.GetFileName(fileName.Replace('\\', '/'))); }

        public void Add(string fileName, string entryName)
        {
            using (var z = ZipFile.Open(owner.FileName, ZipArchiveMode.Update))
            {
                z.GetEntry(entryName)?.Delete();
                z.CreateEntryFromFile(fileName, entryName);
            }
        }

        public bool Contains(string entryName)
        {
            using (var z = ZipFile.OpenRead(owner.FileName)) return z.GetEntry(entryName) != null;
        }

        /// <summary>Writes the entry of that name to the destination file.</summary>
        public void Extract(string entryName, string destFileName)
        {
            using (var z = ZipFile.OpenRead(owner.FileName))
            {
                var e = z.GetEntry(entryName) ?? throw new FileNotFoundException("No zip entry " + entryName);
                var dir = Path.GetDirectoryName(destFileName);
                if (!string.IsNullOrEmpty(dir)) Directory.CreateDirectory(dir);
                e.ExtractToFile(destFileName, true);
            }
        }

        public void Extract(string entryName) { Extract(entryName, Path.Combine(Path.GetDirectoryName(owner.FileName) ?? "", entryName)); }
    }

    public class C1ZipFile
    {
        public C1ZipFile() { Entries = new C1ZipEntryCollection(this); }
        public C1ZipFile(string fileName) : this() { Open(fileName); }
        public string FileName { get; private set; }
        public C1ZipEntryCollection Entries { get; }

        /// <summary>Makes a new empty zip file.</summary>
        public void Create(string fileName)
        {
            using (var z = ZipFile.Open(fileName, ZipArchiveMode.Create)) { }
            FileName = fileName;
        }

        public void Open(string fileName)
        {
            if (!File.Exists(fileName)) throw new FileNotFoundException("Zip file not found", fileName);
            using (ZipFile.OpenRead(fileName)) { }
            FileName = fileName;
        }

        public void Close() { FileName = null; }
    }
}
