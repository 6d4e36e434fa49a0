// Stands in for the GdPicture imaging/PDF SDK: GdPictureImaging, its image handles, thumbnails and
// multi-page TIFF files, on System.Drawing (libgdiplus under Mono). libgdiplus cannot add pages to a
// TIFF, so multi-page files are written by TiffPages below.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Runtime.InteropServices;

namespace GdPicture
{
    public class GdPictureImaging : IDisposable
    {
        // Open multi-page TIFF files, by the handle of the image that started them.
        private static readonly Dictionary<int, TiffPages> tiffs = new Dictionary<int, TiffPages>();

        internal string LicenseKey { get; private set; }

        public void SetLicenseNumberUpgrade(string oldKey, string newKey)
        {
            LicenseKey = newKey;
        }

        public void SetLicenseNumberOCRTesseract(string key)
        {
        }

        public DocumentFormat GetDocumentFormatFromFile(string path)
        {
            try
            {
                return Util.FormatOf(path);
            }
            catch (IOException)
            {
                return DocumentFormat.DocumentFormatUNKNOWN;
            }
            catch (UnauthorizedAccessException)
            {
                return DocumentFormat.DocumentFormatUNKNOWN;
            }
        }

        /// <summary>Handle of the image in the file (all pages of a TIFF), or 0 when it is no image.</summary>
        public int CreateGdPictureImageFromFile(string path)
        {
            try
            {
                return ImageStore.Add(new Bitmap(Util.NativePath(path)));
            }
            catch (Exception ex) when (ex is ArgumentException || ex is IOException || ex is OutOfMemoryException || ex is ExternalException)
            {
                return 0;
            }
        }

        public Bitmap GetBitmapFromGdPictureImage(int imageId)
        {
            return ImageStore.Get(imageId);
        }

        /// <summary>A new width x height image holding the image scaled to fit, centred on backColor; 0 on a bad handle.</summary>
        public int CreateThumbnailHQ(int imageId, int width, int height, Color backColor)
        {
            Bitmap bmp = ImageStore.Get(imageId);
            if (bmp == null) return 0;
            return ImageStore.Add(Util.Thumbnail(bmp, width, height, backColor));
        }

        public int GetWidth(int imageId)
        {
            Bitmap bmp = ImageStore.Get(imageId);
            return bmp == null ? 0 : bmp.Width;
        }

        public int GetHeight(int imageId)
        {
            Bitmap bmp = ImageStore.Get(imageId);
            return bmp == null ? 0 : bmp.Height;
        }

        public float GetHorizontalResolution(int imageId)
        {
            Bitmap bmp = ImageStore.Get(imageId);
            return bmp == null ? 0 : bmp.HorizontalResolution;
        }

        public float GetVerticalResolution(int imageId)
        {
            Bitmap bmp = ImageStore.Get(imageId);
            return bmp == null ? 0 : bmp.VerticalResolution;
        }

        public int TiffGetPageCount(int imageId)
        {
            Bitmap bmp = ImageStore.Get(imageId);
            if (bmp == null) return 0;
            try
            {
                return bmp.GetFrameCount(FrameDimension.Page);
            }
            catch (ExternalException)
            {
                return 1;
            }
        }

        /// <summary>Makes page (1-based) the image's current page.</summary>
        public GdPictureStatus TiffSelectPage(int imageId, int page)
        {
            Bitmap bmp = ImageStore.Get(imageId);
            if (bmp == null || page < 1 || page > TiffGetPageCount(imageId)) return GdPictureStatus.InvalidParameter;
            bmp.SelectActiveFrame(FrameDimension.Page, page - 1);
            return GdPictureStatus.OK;
        }

        /// <summary>Rotates the image clockwise by angle degrees; other than quarter turns on a white ground.</summary>
        public GdPictureStatus RotateAngle(int imageId, float angle)
        {
            Bitmap bmp = ImageStore.Get(imageId);
            if (bmp == null) return GdPictureStatus.InvalidParameter;
            float a = ((angle % 360) + 360) % 360;
            if (a == 0) return GdPictureStatus.OK;
            if (a == 90 || a == 180 || a == 270)
            {
                bmp.RotateFlip(a == 90 ? RotateFlipType.Rotate90FlipNone : a == 180 ? RotateFlipType.Rotate180FlipNone : RotateFlipType.Rotate270FlipNone);
                return GdPictureStatus.OK;
            }
            double rad = a * Math.PI / 180;
            double cos = Math.Abs(Math.Cos(rad)), sin = Math.Abs(Math.Sin(rad));
            int w = (int)Math.Ceiling(bmp.Width * cos + bmp.Height * sin);
            int h = (int)Math.Ceiling(bmp.Width * sin + bmp.Height * cos);
            var rotated = new Bitmap(w, h);
            if (bmp.HorizontalResolution > 0 && bmp.VerticalResolution > 0) rotated.SetResolution(bmp.HorizontalResolution, bmp.VerticalResolution);
            using (var g = Graphics.FromImage(rotated))
            {
                g.Clear(Color.White);
                g.TranslateTransform(w / 2f, h / 2f);
                g.RotateTransform(a);
                g.DrawImage(bmp, -bmp.Width / 2f, -bmp.Height / 2f, bmp.Width, bmp.Height);
            }
            ImageStore.Replace(imageId, rotated);
            return GdPictureStatus.OK;
        }

        /// <summary>Starts a multi-page TIFF file at path with the image as page 1; pages are added until TiffCloseMultiPageFile.</summary>
        public GdPictureStatus TiffSaveAsMultiPageFile(int imageId, string path, TiffCompression compression)
        {
            Bitmap bmp = ImageStore.Get(imageId);
            if (bmp == null || string.IsNullOrEmpty(path)) return GdPictureStatus.InvalidParameter;
            TiffCloseMultiPageFile(imageId);
            var tiff = new TiffPages(path);
            try
            {
                tiff.Add(bmp);
            }
            catch
            {
                tiff.Close();
                throw;
            }
            lock (tiffs) tiffs[imageId] = tiff;
            return GdPictureStatus.OK;
        }

        public GdPictureStatus TiffAddToMultiPageFile(int imageId, int pageImageId)
        {
            TiffPages tiff;
            lock (tiffs) tiffs.TryGetValue(imageId, out tiff);
            Bitmap page = ImageStore.Get(pageImageId);
            if (tiff == null || page == null) return GdPictureStatus.InvalidParameter;
            tiff.Add(page);
            return GdPictureStatus.OK;
        }

        public GdPictureStatus TiffCloseMultiPageFile(int imageId)
        {
            TiffPages tiff;
            lock (tiffs)
            {
                if (!tiffs.TryGetValue(imageId, out tiff)) return GdPictureStatus.InvalidParameter;
                tiffs.Remove(imageId);
            }
            tiff.Close();
            return GdPictureStatus.OK;
        }

        public GdPictureStatus ReleaseGdPictureImage(int imageId)
        {
            TiffCloseMultiPageFile(imageId);
            return ImageStore.Release(imageId) ? GdPictureStatus.OK : GdPictureStatus.InvalidParameter;
        }

        public void Dispose()
        {
        }
    }
}
