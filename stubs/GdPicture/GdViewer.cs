// Stands in for the GdPicture imaging/PDF SDK: GdViewer, as the code uses it: it opens a document (an image
// handle, an image file or a PDF) and tells its page count. The code never shows it on a form, and 001
// creates one inside a service, where Mono's WinForms cannot start without a display, so it is no Control.
using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.Windows.Forms;

namespace GdPicture
{
    public class GdViewer : IDisposable
    {
        private Bitmap ownImage;   // an image file opened by DisplayFromFile

        internal string LicenseKey { get; private set; }

        /// <summary>When false, a document that cannot be opened is reported in a message box.</summary>
        public bool SilentMode { get; set; }

        /// <summary>Whether to ask for the password of a protected PDF; the stand-in never asks, such a PDF does not open.</summary>
        public bool PDFShowDialogForPassword { get; set; }

        /// <summary>Pages of the document shown, 0 when none.</summary>
        public int PageCount { get; private set; }

        public void SetLicenseNumberUpgrade(string oldKey, string newKey)
        {
            LicenseKey = newKey;
        }

        public GdPictureStatus DisplayFromGdPictureImage(int imageId)
        {
            CloseDocument();
            Bitmap bmp = ImageStore.Get(imageId);
            if (bmp == null) return Fail(GdPictureStatus.InvalidParameter, "Invalid image handle " + imageId + ".");
            PageCount = Pages(bmp);
            return GdPictureStatus.OK;
        }

        public GdPictureStatus DisplayFromFile(string path)
        {
            CloseDocument();
            if (!System.IO.File.Exists(path)) return Fail(GdPictureStatus.FileNotFound, "File not found: " + path);
            if (Util.FormatOf(path) == DocumentFormat.DocumentFormatPDF)
            {
                int pages;
                int[] rotations;
                if (!Util.PdfInfo(Util.NativePath(path), out pages, out rotations)) return Fail(GdPictureStatus.GenericError, "Cannot open the PDF " + path);
                PageCount = pages;
                return GdPictureStatus.OK;
            }
            try
            {
                ownImage = new Bitmap(path);
            }
            catch (Exception ex) when (ex is ArgumentException || ex is OutOfMemoryException || ex is System.Runtime.InteropServices.ExternalException)
            {
                return Fail(GdPictureStatus.GenericError, "Cannot open the image " + path);
            }
            PageCount = Pages(ownImage);
            return GdPictureStatus.OK;
        }

        public GdPictureStatus CloseDocument()
        {
            if (ownImage != null) ownImage.Dispose();
            ownImage = null;
            PageCount = 0;
            return GdPictureStatus.OK;
        }

        public void Dispose()
        {
            CloseDocument();
        }

        private static int Pages(Image img)
        {
            try
            {
                return img.GetFrameCount(FrameDimension.Page);
            }
            catch (System.Runtime.InteropServices.ExternalException)
            {
                return 1;
            }
        }

        private GdPictureStatus Fail(GdPictureStatus status, string message)
        {
            if (!SilentMode) MessageBox.Show(message);
            return status;
        }
    }
}
