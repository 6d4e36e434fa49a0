// Stands in for the GdPicture imaging/PDF SDK: shared internals. Image handles (ints) name bitmaps held
// here, so a handle made by GdPicturePDF can be used by any GdPictureImaging, as the code does; poppler-utils
// programs are run here.
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.IO;
using System.Text;
using System.Text.RegularExpressions;

namespace GdPicture
{
    internal static class ImageStore
    {
        private static readonly Dictionary<int, Bitmap> images = new Dictionary<int, Bitmap>();
        private static int last;

        public static int Add(Bitmap bmp)
        {
            if (bmp == null) return 0;
            lock (images)
            {
                last++;
                images[last] = bmp;
                return last;
            }
        }

        public static Bitmap Get(int id)
        {
            lock (images)
            {
                Bitmap bmp;
                return images.TryGetValue(id, out bmp) ? bmp : null;
            }
        }

        public static void Replace(int id, Bitmap bmp)
        {
            Bitmap old;
            lock (images)
            {
                old = images[id];
                images[id] = bmp;
            }
            old.Dispose();
        }

        public static bool Release(int id)
        {
            Bitmap bmp;
            lock (images)
            {
                if (!images.TryGetValue(id, out bmp)) return false;
                images.Remove(id);
            }
            bmp.Dispose();
            return true;
        }
    }

    internal static class Util
    {
        /// <summary>A path as an outside program needs it: backslashes as the runtime maps them under MONO_IOMAP.</summary>
        public static string NativePath(string path)
        {
            return Path.DirectorySeparatorChar == '/' && path != null ? path.Replace('\\', '/') : path;
        }

        /// <summary>Runs a program with the given arguments; returns its exit code and standard output.</summary>
        public static int Run(string exe, out string stdout, params string[] args)
        {
            var sb = new StringBuilder();
            foreach (string a in args)
            {
                if (sb.Length > 0) sb.Append(' ');
                sb.Append('"').Append(a.Replace("\\", "\\\\").Replace("\"", "\\\"")).Append('"');
            }
            var psi = new ProcessStartInfo(exe, sb.ToString())
            {
                UseShellExecute = false,
                RedirectStandardOutput = true,
                RedirectStandardError = true,
                CreateNoWindow = true,
            };
            using (var p = Process.Start(psi))
            {
                p.ErrorDataReceived += (s, e) => { };
                p.BeginErrorReadLine();
                stdout = p.StandardOutput.ReadToEnd();
                p.WaitForExit();
                return p.ExitCode;
            }
        }

        public static string NewTempDir()
        {
            string dir = Path.Combine(Path.GetTempPath(), "gdpicture-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            return dir;
        }

        public static void DeleteDir(string dir)
        {
            try { if (dir != null && Directory.Exists(dir)) Directory.Delete(dir, true); }
            catch (IOException) { }
            catch (UnauthorizedAccessException) { }
        }

        /// <summary>Loads an image file into a bitmap that holds no file, with the given resolution (0: keep the file's).</summary>
        public static Bitmap LoadCopy(string file, float dpiX, float dpiY)
        {
            using (var img = Image.FromFile(file))
            {
                var bmp = new Bitmap(img);
                if (dpiX > 0 && dpiY > 0) bmp.SetResolution(dpiX, dpiY);
                else if (img.HorizontalResolution > 0 && img.VerticalResolution > 0) bmp.SetResolution(img.HorizontalResolution, img.VerticalResolution);
                return bmp;
            }
        }

        /// <summary>A width x height bitmap filled with backColor, holding img scaled to fit and centred.</summary>
        public static Bitmap Thumbnail(Image img, int width, int height, Color backColor)
        {
            if (width <= 0 || height <= 0) return null;
            var thumb = new Bitmap(width, height);
            double scale = Math.Min((double)width / img.Width, (double)height / img.Height);
            int w = Math.Max(1, (int)Math.Round(img.Width * scale));
            int h = Math.Max(1, (int)Math.Round(img.Height * scale));
            using (var g = Graphics.FromImage(thumb))
            {
                g.Clear(backColor);
                g.InterpolationMode = InterpolationMode.HighQualityBicubic;
                g.SmoothingMode = SmoothingMode.HighQuality;
                g.PixelOffsetMode = PixelOffsetMode.HighQuality;
                g.DrawImage(img, (width - w) / 2, (height - h) / 2, w, h);
            }
            return thumb;
        }

        public static DocumentFormat FormatOf(string path)
        {
            var head = new byte[8];
            int n;
            using (var fs = File.OpenRead(path)) n = fs.Read(head, 0, head.Length);
            string s = Encoding.ASCII.GetString(head, 0, n);
            if (s.StartsWith("%PDF")) return DocumentFormat.DocumentFormatPDF;
            if (n >= 4 && head[0] == 0x89 && s.Substring(1, 3) == "PNG") return DocumentFormat.DocumentFormatPNG;
            if (n >= 3 && head[0] == 0xFF && head[1] == 0xD8 && head[2] == 0xFF) return DocumentFormat.DocumentFormatJPEG;
            if (s.StartsWith("GIF8")) return DocumentFormat.DocumentFormatGIF;
            if (s.StartsWith("II*\0") || s.StartsWith("MM\0*")) return DocumentFormat.DocumentFormatTIFF;
            if (s.StartsWith("BM")) return DocumentFormat.DocumentFormatBMP;
            return DocumentFormat.DocumentFormatUNKNOWN;
        }

        /// <summary>Page count and each page's rotation, from pdfinfo; false when poppler cannot open the file.</summary>
        public static bool PdfInfo(string file, out int pages, out int[] rotations)
        {
            pages = 0;
            rotations = new int[0];
            string text;
            if (Run("pdfinfo", out text, "-f", "1", "-l", int.MaxValue.ToString(), file) != 0) return false;
            Match m = Regex.Match(text, @"^Pages:\s+(\d+)", RegexOptions.Multiline);
            if (!m.Success) return false;
            pages = int.Parse(m.Groups[1].Value);
            rotations = new int[pages];
            foreach (Match r in Regex.Matches(text, @"^Page\s+(\d+)\s+rot:\s+(-?\d+)", RegexOptions.Multiline))
            {
                int page = int.Parse(r.Groups[1].Value);
                if (page >= 1 && page <= pages) rotations[page - 1] = ((int.Parse(r.Groups[2].Value) % 360) + 360) % 360;
            }
            return true;
        }
    }
}
