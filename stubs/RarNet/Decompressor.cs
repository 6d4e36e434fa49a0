// Stands in for RARNET.Decompressor (a RAR unpacking library), as 003 and 004 call it:
// New Decompressor(rarFile).UnPackAll(folder) unpacks every entry with its path under folder.
// The unpacking is handed on to the NuGet package SharpCompress.
using System.IO;
using SharpCompress.Archives;
using SharpCompress.Archives.Rar;
using SharpCompress.Common;

namespace RARNET
{
    public class Decompressor
    {
        private readonly string rarFile;

        public Decompressor(string rarFile)
        {
            this.rarFile = rarFile;
        }

        public void UnPackAll(string destinationPath)
        {
            using (var archive = RarArchive.Open(rarFile))
            {
                foreach (var entry in archive.Entries)
                {
                    // RAR written on Windows separates folders with "\"
                    var target = Path.Combine(destinationPath, entry.Key.Replace('\\', '/'));
                    if (entry.IsDirectory) { Directory.CreateDirectory(target); continue; }
                    Directory.CreateDirectory(Path.GetDirectoryName(target));
                    entry.WriteToFile(target, new ExtractionOptions { Overwrite = true, PreserveFileTime = true });
                }
            }
        }
    }
}
