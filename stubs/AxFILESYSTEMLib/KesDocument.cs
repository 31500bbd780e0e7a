// Stand-in for the native component's KES document objects: document, root section, pages,
// highlights and OLE streams, with the members that the program calls. The native format cannot
// be had, so a stand-in document is a zip archive: "Tag", optional "Password", and per page n
// "n/Picture", "n/ColorInfo", "n/OCR" and "n/Highlights" (one highlight a line, fields split at
// TAB: TopLeft, HeightWidth, HeightWidth2, TagType, Color, Start, Length, Tag, Description).
namespace AxFILESYSTEMLib
{
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.Globalization;
    using System.IO;
    using System.IO.Compression;
    using System.Linq;
    using System.Text;
    using FILESYSTEMLib;
    using Mono.Unix.Native;
    using OLE = Microsoft.VisualStudio.OLE.Interop;

    /// <summary>
    /// Opening a document reads every entry of the zip archive into memory, and the FileStream
    /// stays open, writable and shared for reading, until Close is called. Open gives null for a
    /// file whose owner lacks write permission, for I/O or access errors, and for a file that is
    /// not a valid zip. Pages come from entry names of exactly two parts with an all-digit first
    /// part. Their numbers are sorted and de-duplicated, so with folders 1 and 3, Item(2) of the
    /// root section's Pages is page 3. Each page looks up its entries by name when asked and parses
    /// its highlights once, splitting lines at TAB. Most other members throw NotSupportedException.
    /// </summary>
    public class KesDocument : KESIFILE
    {
        private readonly FileStream file;
        private readonly Dictionary<string, byte[]> entries = new Dictionary<string, byte[]>();
        private readonly KesSection rootSection;

        private KesDocument(FileStream file)
        {
            this.file = file;
            using (var archive = new ZipArchive(file, ZipArchiveMode.Read, true))
            {
                foreach (ZipArchiveEntry entry in archive.Entries)
                {
                    using (var stream = entry.Open())
                    using (var data = new MemoryStream())
                    {
                        stream.CopyTo(data);
                        this.entries[entry.FullName] = data.ToArray();
                    }
                }
            }
            this.Tag = this.Text("Tag") ?? string.Empty;
            this.Password = this.Text("Password");
            var pages = this.entries.Keys.Select(name => name.Split('/')).Where(parts => parts.Length == 2 && parts[0].Length > 0 && parts[0].All(char.IsDigit))
                .Select(parts => int.Parse(parts[0], CultureInfo.InvariantCulture)).Distinct().OrderBy(n => n)
                .Select(n => new KesPage(name => this.entries.TryGetValue(n + "/" + name, out byte[] data) ? data : null));
            this.rootSection = new KesSection(new KesCollection(pages));
        }

        public string Tag { get; }

        internal string Password { get; }

        public object RootSection => this.rootSection;

        /// <summary>
        /// Opens a document for writing, as the component does: null for a missing or read-only
        /// file and for one that is not a stand-in document.
        /// </summary>
        internal static KesDocument Open(string fileName)
        {
            FileStream file = null;
            try
            {
                file = new FileStream(fileName, FileMode.Open, FileAccess.ReadWrite, FileShare.Read);
                if (IsReadOnly(file))
                {
                    file.Dispose();
                    return null;
                }
                return new KesDocument(file);
            }
            catch (Exception e) when (e is IOException || e is InvalidDataException || e is UnauthorizedAccessException)
            {
                file?.Dispose();
                return null;
            }
        }

        // Mono maps the ReadOnly attribute to the owner's write permission, but root may open such
        // a file for writing all the same: read the permission itself.
        private static bool IsReadOnly(FileStream file)
        {
            Syscall.fstat((int)file.SafeFileHandle.DangerousGetHandle(), out Stat stat);
            return (stat.st_mode & FilePermissions.S_IWUSR) == 0;
        }

        private string Text(string name)
        {
            return this.entries.TryGetValue(name, out byte[] data) ? Encoding.UTF8.GetString(data) : null;
        }

        public void Close()
        {
            this.file.Dispose();
        }

        /// <summary>True when that page of a TIFF file has PhotometricInterpretation BlackIsZero.</summary>
        public bool TIFFBlackIsZero(string sFileName, int nPageNum)
        {
            byte[] b = File.ReadAllBytes(sFileName);
            bool little = b.Length >= 8 && b[0] == 'I' && b[1] == 'I';
            if (!little && !(b.Length >= 8 && b[0] == 'M' && b[1] == 'M'))
            {
                return false;
            }
            Func<long, int, int> read = (pos, size) =>
            {
                int value = 0;
                for (int i = 0; i < size && pos + size <= b.Length; i++)
                {
                    value |= b[pos + (little ? i : size - 1 - i)] << (8 * i);
                }
                return value;
            };
            long ifd = (uint)read(4, 4);
            for (int page = 1; read(2, 2) == 42 && ifd > 0 && ifd + 2 <= b.Length; page++)
            {
                int count = read(ifd, 2);
                for (int i = 0; page == nPageNum && i < count; i++)
                {
                    if (read(ifd + 2 + 12 * i, 2) == 262)
                    {
                        return read(ifd + 10 + 12 * i, 2) == 1;
                    }
                }
                ifd = (uint)read(ifd + 2 + 12 * count, 4);
            }
            return false;
        }

        public void SaveFile() => throw new NotSupportedException();
        public object FindSectionByFullName(string sFullName) => throw new NotSupportedException();
        public object FindPageByFullName(string sFullName) => throw new NotSupportedException();
        public void Flush() => throw new NotSupportedException();
        public void SaveFileAsynch() => throw new NotSupportedException();
        public void Copy(object sourceFile) => throw new NotSupportedException();
        public void Append(object sourceFile) => throw new NotSupportedException();
        public void SetDiagram(string sFileName, bool bDeleteFile) => throw new NotSupportedException();
        public string GetDiagram() => throw new NotSupportedException();
        public int GetNamedImageIndex(string sImageName) => throw new NotSupportedException();
        public int AddNamedImage(string sImageName, string sFilePath) => throw new NotSupportedException();
        public string GetNamedImage(int imgIdx) => throw new NotSupportedException();
        public void DeleteNamedImage(int imgIdx) => throw new NotSupportedException();
        public void DeleteAllNamedImages() => throw new NotSupportedException();
        public void SaveAsEPUBFolder(string sFolderName) => throw new NotSupportedException();
        public int SetDiagramMap(string sFileName) => throw new NotSupportedException();
    }

    public class KesSection
    {
        internal KesSection(KesCollection pages)
        {
            this.Pages = pages;
        }

        public KesCollection Pages { get; }
    }

    /// <summary>A collection whose Item is 1-based and gives null outside 1..Count.</summary>
    public class KesCollection
    {
        private readonly IList items;

        internal KesCollection(IEnumerable<object> items)
        {
            this.items = items.ToList();
        }

        public int Count => this.items.Count;

        public object Item(int index)
        {
            return index >= 1 && index <= this.items.Count ? this.items[index - 1] : null;
        }
    }

    public class KesPage
    {
        private readonly Func<string, byte[]> entry;

        internal KesPage(Func<string, byte[]> entry)
        {
            this.entry = entry;
            string highlights = Encoding.UTF8.GetString(entry("Highlights") ?? new byte[0]);
            this.Highlights = new KesCollection(highlights.Split(new[] { '\n' }, StringSplitOptions.RemoveEmptyEntries)
                .Select(line => new KesHighlight(line.Split('\t'))));
        }

        public bool ContainsTextPicture => this.entry("Picture") != null;

        public bool ContainsColorJPEG => this.entry("ColorInfo") != null;

        public KesStream OCRStream => new KesStream(this.entry("OCR"));

        public KesStream ColorInfoStream => new KesStream(this.entry("ColorInfo"));

        public KesCollection Highlights { get; }

        /// <summary>Writes the page's picture to a temporary file and gives its path.</summary>
        public string CopyTextPictureFromPage()
        {
            byte[] picture = this.entry("Picture");
            if (picture == null)
            {
                return string.Empty;
            }
            string path = Path.GetTempFileName();
            File.WriteAllBytes(path, picture);
            return path;
        }
    }

    public class KesHighlight
    {
        internal KesHighlight(string[] fields)
        {
            Func<int, int> number = i => int.Parse(fields[i], CultureInfo.InvariantCulture);
            this.TopLeft = number(0);
            this.HeightWidth = number(1);
            this.HeightWidth2 = number(2);
            this.TagType = number(3);
            this.Color = number(4);
            this.Start = number(5);
            this.length = number(6);
            this.Tag = fields[7];
            this.Description = fields[8];
        }

        public int TopLeft { get; }
        public int HeightWidth { get; }
        public int HeightWidth2 { get; }
        public int TagType { get; }
        public int Color { get; }
        public int Start { get; }
        public int length { get; }
        public string Tag { get; }
        public string Description { get; }
    }

    /// <summary>A page stream: its IStream reads the entry's bytes, empty when it is absent.</summary>
    public class KesStream
    {
        internal KesStream(byte[] data)
        {
            this.IStream = new OleStream(new MemoryStream(data ?? new byte[0], false));
        }

        public OLE.IStream IStream { get; }
    }

    internal sealed class OleStream : OLE.IStream
    {
        private readonly MemoryStream data;

        internal OleStream(MemoryStream data)
        {
            this.data = data;
        }

        public void Read(byte[] pv, uint cb, out uint pcbRead)
        {
            pcbRead = (uint)this.data.Read(pv, 0, (int)cb);
        }

        public void Seek(OLE.LARGE_INTEGER dlibMove, uint dwOrigin, OLE.ULARGE_INTEGER[] plibNewPosition)
        {
            // Unlike the IStream contract, this Seek never writes the new position into
            // plibNewPosition, so a caller that reads that array gets nothing back.
            this.data.Seek(dlibMove.QuadPart, (SeekOrigin)dwOrigin);
        }

        public void Stat(OLE.STATSTG[] pstatstg, uint grfStatFlag) => throw new NotSupportedException();
        public void Write(byte[] pv, uint cb, out uint pcbWritten) => throw new NotSupportedException();
        public void SetSize(OLE.ULARGE_INTEGER libNewSize) => throw new NotSupportedException();
        public void CopyTo(OLE.IStream pstm, OLE.ULARGE_INTEGER cb, OLE.ULARGE_INTEGER[] pcbRead, OLE.ULARGE_INTEGER[] pcbWritten) => throw new NotSupportedException();
        public void Commit(uint grfCommitFlags) => throw new NotSupportedException();
        public void Revert() => throw new NotSupportedException();
        public void LockRegion(OLE.ULARGE_INTEGER libOffset, OLE.ULARGE_INTEGER cb, uint dwLockType) => throw new NotSupportedException();
        public void UnlockRegion(OLE.ULARGE_INTEGER libOffset, OLE.ULARGE_INTEGER cb, uint dwLockType) => throw new NotSupportedException();
        public void Clone(out OLE.IStream ppstm) => throw new NotSupportedException();
    }
}
