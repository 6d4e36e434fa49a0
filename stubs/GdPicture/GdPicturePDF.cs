// Stands in for the GdPicture imaging/PDF SDK: GdPicturePDF. Reading a PDF is handed on to poppler-utils
// (pdfinfo: pages and rotation, pdftotext: text, pdftocairo: vector shapes, pdftoppm: rendering, pdfimages:
// embedded images); a new PDF (NewPDF, AddImageFromBitmap, SaveToFile) is written here, one JPEG image a page.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;

namespace GdPicture
{
    public class GdPicturePDF : IDisposable
    {
        private string file;        // the loaded PDF as poppler reads it
        private string copy;        // a private copy when loaded into memory
        private int pageCount;
        private int[] rotations = new int[0];
        private int page;
        private List<Bitmap> newPages; // pages of a PDF made by NewPDF

        internal string LicenseKey { get; private set; }

        public void SetLicenseNumber(string key)
        {
            LicenseKey = key;
        }

        /// <summary>Opens a PDF on page 1. loadInMemory: the document is read from a copy, so the file itself may change.</summary>
        public GdPictureStatus LoadFromFile(string path, bool loadInMemory)
        {
            CloseDocument();
            if (string.IsNullOrEmpty(path)) return GdPictureStatus.InvalidParameter;
            if (!File.Exists(path)) return GdPictureStatus.FileNotFound;
            string source = Util.NativePath(path);
            if (loadInMemory)
            {
                copy = Path.Combine(Path.GetTempPath(), "gdpicture-" + Guid.NewGuid().ToString("N") + ".pdf");
                File.Copy(path, copy);
                source = copy;
            }
            if (!Util.PdfInfo(source, out pageCount, out rotations) || pageCount < 1)
            {
                CloseDocument();
                return GdPictureStatus.GenericError;
            }
            file = source;
            page = 1;
            return GdPictureStatus.OK;
        }

        public int GetPageCount()
        {
            return newPages != null ? newPages.Count : pageCount;
        }

        public GdPictureStatus SelectPage(int pageNo)
        {
            if (file == null || pageNo < 1 || pageNo > pageCount) return GdPictureStatus.InvalidParameter;
            page = pageNo;
            return GdPictureStatus.OK;
        }

        /// <summary>Rotation of the current page in degrees, clockwise (0, 90, 180, 270).</summary>
        public int GetPageRotation()
        {
            return file == null ? 0 : rotations[page - 1];
        }

        /// <summary>True when poppler finds text other than white space on the current page.</summary>
        public bool PageHasText()
        {
            if (file == null) return false;
            string text;
            Util.Run("pdftotext", out text, "-q", "-f", P(), "-l", P(), file, "-");
            return text.Trim().Length > 0;
        }

        /// <summary>True when the current page draws vector paths: pdftocairo's SVG of it holds a path outside its glyph definitions.</summary>
        public bool PageHasShape()
        {
            if (file == null) return false;
            string dir = Util.NewTempDir();
            try
            {
                string svg = Path.Combine(dir, "page.svg");
                string ignored;
                if (Util.Run("pdftocairo", out ignored, "-q", "-svg", "-f", P(), "-l", P(), file, svg) != 0 || !File.Exists(svg)) return false;
                string body = Regex.Replace(File.ReadAllText(svg), "<defs>.*?</defs>", "", RegexOptions.Singleline);
                return body.Contains("<path");
            }
            finally
            {
                Util.DeleteDir(dir);
            }
        }

        /// <summary>Renders the current page (its rotation applied) at dpi; returns an image handle, 0 on failure.</summary>
        public int RenderPageToGdPictureImage(int dpi, bool renderFormFields)
        {
            if (file == null || dpi <= 0) return 0;
            var args = new List<string> { "-q", "-r", dpi.ToString(CultureInfo.InvariantCulture), "-f", P(), "-l", P(), "-singlefile", "-png" };
            if (!renderFormFields) args.Add("-hide-annotations");
            return Render(args, dpi);
        }

        /// <summary>The current page rendered to fit width x height, centred on backColor; an image handle, 0 on failure.</summary>
        public int GetPageThumbnail(int width, int height, Color backColor)
        {
            if (file == null || width <= 0 || height <= 0) return 0;
            int id = Render(new List<string> { "-q", "-scale-to", Math.Max(width, height).ToString(CultureInfo.InvariantCulture), "-f", P(), "-l", P(), "-singlefile", "-png" }, 0);
            if (id == 0) return 0;
            Bitmap thumb = Util.Thumbnail(ImageStore.Get(id), width, height, backColor);
            ImageStore.Release(id);
            return ImageStore.Add(thumb);
        }

        /// <summary>Number of images (not masks) drawn on the current page.</summary>
        public int GetPageImageCount()
        {
            return PageImages().Count;
        }

        /// <summary>The imageNo-th (1-based) image of the current page as stored, with its resolution on the page; a handle, 0 on failure.</summary>
        public int ExtractPageImage(int imageNo)
        {
            List<string[]> images = PageImages();
            if (imageNo < 1 || imageNo > images.Count) return 0;
            string[] row = images[imageNo - 1];
            string dir = Util.NewTempDir();
            try
            {
                string ignored;
                Util.Run("pdfimages", out ignored, "-q", "-png", "-f", P(), "-l", P(), file, Path.Combine(dir, "img"));
                int num = int.Parse(row[1], CultureInfo.InvariantCulture);
                string found = Directory.GetFiles(dir).FirstOrDefault(f =>
                {
                    string name = Path.GetFileNameWithoutExtension(f);
                    int n;
                    return int.TryParse(name.Substring(name.LastIndexOf('-') + 1), out n) && n == num;
                });
                if (found == null) return 0;
                float dpiX, dpiY;
                float.TryParse(row[12], NumberStyles.Float, CultureInfo.InvariantCulture, out dpiX);
                float.TryParse(row[13], NumberStyles.Float, CultureInfo.InvariantCulture, out dpiY);
                return ImageStore.Add(Util.LoadCopy(found, dpiX, dpiY));
            }
            finally
            {
                Util.DeleteDir(dir);
            }
        }

        /// <summary>Starts a new, empty PDF document.</summary>
        public GdPictureStatus NewPDF()
        {
            CloseDocument();
            newPages = new List<Bitmap>();
            return GdPictureStatus.OK;
        }

        /// <summary>Adds the bitmap to the new PDF as a page of its own size (at its resolution), stored as JPEG.
        /// The image is always converted to JPEG; imageMask (drawing it as a stencil) is not supported by the stand-in.</summary>
        public GdPictureStatus AddImageFromBitmap(Bitmap image, bool imageMask, bool autoConvert)
        {
            if (newPages == null || image == null || imageMask) return GdPictureStatus.InvalidParameter;
            var bmp = new Bitmap(image);
            if (image.HorizontalResolution > 0 && image.VerticalResolution > 0) bmp.SetResolution(image.HorizontalResolution, image.VerticalResolution);
            newPages.Add(bmp);
            return GdPictureStatus.OK;
        }

        public GdPictureStatus SaveToFile(string path)
        {
            if (newPages == null || string.IsNullOrEmpty(path)) return GdPictureStatus.InvalidParameter;
            using (var fs = new FileStream(path, FileMode.Create, FileAccess.Write)) WritePdf(fs, newPages);
            return GdPictureStatus.OK;
        }

        public GdPictureStatus CloseDocument()
        {
            if (copy != null)
            {
                try { File.Delete(copy); } catch (IOException) { }
                copy = null;
            }
            if (newPages != null) foreach (Bitmap b in newPages) b.Dispose();
            newPages = null;
            file = null;
            pageCount = 0;
            rotations = new int[0];
            page = 0;
            return GdPictureStatus.OK;
        }

        public void Dispose()
        {
            CloseDocument();
        }

        private string P()
        {
            return page.ToString(CultureInfo.InvariantCulture);
        }

        private int Render(List<string> args, float dpi)
        {
            string dir = Util.NewTempDir();
            try
            {
                string outBase = Path.Combine(dir, "page");
                args.Add(file);
                args.Add(outBase);
                string ignored;
                if (Util.Run("pdftoppm", out ignored, args.ToArray()) != 0 || !File.Exists(outBase + ".png")) return 0;
                return ImageStore.Add(Util.LoadCopy(outBase + ".png", dpi, dpi));
            }
            finally
            {
                Util.DeleteDir(dir);
            }
        }

        // pdfimages -list rows of the current page's images: page num type width height color comp bpc enc interp object ID x-ppi y-ppi ...
        private List<string[]> PageImages()
        {
            var rows = new List<string[]>();
            if (file == null) return rows;
            string text;
            if (Util.Run("pdfimages", out text, "-list", "-f", P(), "-l", P(), file) != 0) return rows;
            foreach (string line in text.Split('\n').Skip(2))
            {
                string[] cols = line.Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries);
                if (cols.Length >= 14 && cols[2] == "image") rows.Add(cols);
            }
            return rows;
        }

        private static void WritePdf(Stream output, List<Bitmap> pages)
        {
            var offsets = new List<long>();
            var pdf = new BinaryWriter(output, Encoding.ASCII);
            Action<string> put = s => pdf.Write(Encoding.ASCII.GetBytes(s));
            Action<int> begin = n => { pdf.Flush(); offsets.Add(output.Position); put(n + " 0 obj\n"); };
            put("%PDF-1.4\n");
            pdf.Write(new byte[] { 0x25, 0xE2, 0xE3, 0xCF, 0xD3, 0x0A });
            int objects = 2 + pages.Count * 3;
            begin(1);
            put("<< /Type /Catalog /Pages 2 0 R >>\nendobj\n");
            begin(2);
            put("<< /Type /Pages /Count " + pages.Count + " /Kids [" + string.Join(" ", pages.Select((p, i) => (3 + i * 3) + " 0 R")) + "] >>\nendobj\n");
            for (int i = 0; i < pages.Count; i++)
            {
                Bitmap bmp = pages[i];
                int n = 3 + i * 3;
                float dpiX = bmp.HorizontalResolution > 0 ? bmp.HorizontalResolution : 96;
                float dpiY = bmp.VerticalResolution > 0 ? bmp.VerticalResolution : 96;
                string w = (bmp.Width * 72f / dpiX).ToString("0.###", CultureInfo.InvariantCulture);
                string h = (bmp.Height * 72f / dpiY).ToString("0.###", CultureInfo.InvariantCulture);
                byte[] jpeg;
                using (var ms = new MemoryStream())
                {
                    var enc = ImageCodecInfo.GetImageEncoders().First(c => c.FormatID == ImageFormat.Jpeg.Guid);
                    var ep = new EncoderParameters(1);
                    ep.Param[0] = new EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 90L);
                    bmp.Save(ms, enc, ep);
                    jpeg = ms.ToArray();
                }
                string content = "q " + w + " 0 0 " + h + " 0 0 cm /Im0 Do Q";
                begin(n);
                put("<< /Type /Page /Parent 2 0 R /MediaBox [0 0 " + w + " " + h + "] /Resources << /XObject << /Im0 " + (n + 2) + " 0 R >> >> /Contents " + (n + 1) + " 0 R >>\nendobj\n");
                begin(n + 1);
                put("<< /Length " + content.Length + " >>\nstream\n" + content + "\nendstream\nendobj\n");
                begin(n + 2);
                put("<< /Type /XObject /Subtype /Image /Width " + bmp.Width + " /Height " + bmp.Height + " /ColorSpace /DeviceRGB /BitsPerComponent 8 /Filter /DCTDecode /Length " + jpeg.Length + " >>\nstream\n");
                pdf.Write(jpeg);
                put("\nendstream\nendobj\n");
            }
            pdf.Flush();
            long xref = output.Position;
            var sb = new StringBuilder();
            sb.Append("xref\n0 ").Append(objects + 1).Append("\n0000000000 65535 f \n");
            foreach (long o in offsets) sb.Append(o.ToString("D10")).Append(" 00000 n \n");
            sb.Append("trailer\n<< /Size ").Append(objects + 1).Append(" /Root 1 0 R >>\nstartxref\n").Append(xref).Append("\n%%EOF\n");
            put(sb.ToString());
            pdf.Flush();
        }
    }
}
