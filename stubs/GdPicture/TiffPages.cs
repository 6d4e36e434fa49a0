// Stands in for the GdPicture imaging/PDF SDK: the writer behind its multi-page TIFF calls. A baseline
// little-endian TIFF, one page per image: 8-bit grey when every pixel is grey, else 24-bit RGB, strips
// compressed with Deflate (TIFF compression 8, zlib data), resolution kept.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.IO.Compression;
using System.Runtime.InteropServices;

namespace GdPicture
{
    internal sealed class TiffPages
    {
        private readonly FileStream fs;
        private readonly BinaryWriter w;
        private long nextIfdPointer = 4;

        public TiffPages(string path)
        {
            fs = new FileStream(path, FileMode.Create, FileAccess.ReadWrite);
            w = new BinaryWriter(fs);
            w.Write((byte)'I'); w.Write((byte)'I'); w.Write((ushort)42); w.Write(0u);
        }

        public void Add(Bitmap page)
        {
            int width = page.Width, height = page.Height;
            byte[] rgb = Pixels(page);
            bool grey = true;
            for (int i = 0; i < rgb.Length && grey; i += 3)
                grey = rgb[i] == rgb[i + 1] && rgb[i] == rgb[i + 2];
            int samples = grey ? 1 : 3;
            int rowBytes = width * samples;
            int rowsPerStrip = Math.Max(1, Math.Min(height, 65536 / Math.Max(1, rowBytes)));

            var offsets = new List<uint>();
            var counts = new List<uint>();
            var row = new byte[rowBytes * rowsPerStrip];
            for (int y0 = 0; y0 < height; y0 += rowsPerStrip)
            {
                int rows = Math.Min(rowsPerStrip, height - y0);
                int n = rows * rowBytes;
                if (grey)
                    for (int i = 0; i < n; i++) row[i] = rgb[(y0 * width + i) * 3];
                else
                    Buffer.BlockCopy(rgb, y0 * rowBytes, row, 0, n);
                byte[] z = Zlib(row, n);
                Align();
                offsets.Add((uint)fs.Position);
                counts.Add((uint)z.Length);
                w.Write(z);
            }

            float dpiX = page.HorizontalResolution > 0 ? page.HorizontalResolution : 96;
            float dpiY = page.VerticalResolution > 0 ? page.VerticalResolution : 96;
            uint bitsAt = 0, offsetsAt = offsets[0], countsAt = counts[0];
            Align();
            if (samples == 3) { bitsAt = (uint)fs.Position; w.Write((ushort)8); w.Write((ushort)8); w.Write((ushort)8); Align(); }
            if (offsets.Count > 1) { offsetsAt = (uint)fs.Position; foreach (uint o in offsets) w.Write(o); }
            if (counts.Count > 1) { countsAt = (uint)fs.Position; foreach (uint c in counts) w.Write(c); }
            uint xResAt = (uint)fs.Position; w.Write((uint)Math.Round(dpiX * 100)); w.Write(100u);
            uint yResAt = (uint)fs.Position; w.Write((uint)Math.Round(dpiY * 100)); w.Write(100u);

            Align();
            uint ifd = (uint)fs.Position;
            var tags = new List<uint[]>
            {
                // tag, type (3 SHORT, 4 LONG, 5 RATIONAL), count, value or offset
                new uint[] { 254, 4, 1, 2 },
                new uint[] { 256, 4, 1, (uint)width },
                new uint[] { 257, 4, 1, (uint)height },
                new uint[] { 258, 3, (uint)samples, samples == 3 ? bitsAt : 8 },
                new uint[] { 259, 3, 1, 8 },
                new uint[] { 262, 3, 1, samples == 3 ? 2u : 1u },
                new uint[] { 273, 4, (uint)offsets.Count, offsetsAt },
                new uint[] { 277, 3, 1, (uint)samples },
                new uint[] { 278, 4, 1, (uint)rowsPerStrip },
                new uint[] { 279, 4, (uint)counts.Count, countsAt },
                new uint[] { 282, 5, 1, xResAt },
                new uint[] { 283, 5, 1, yResAt },
                new uint[] { 284, 3, 1, 1 },
                new uint[] { 296, 3, 1, 2 },
            };
            w.Write((ushort)tags.Count);
            foreach (uint[] t in tags)
            {
                w.Write((ushort)t[0]); w.Write((ushort)t[1]); w.Write(t[2]);
                if (t[1] == 3 && t[2] == 1) { w.Write((ushort)t[3]); w.Write((ushort)0); }
                else w.Write(t[3]);
            }
            long next = fs.Position;
            w.Write(0u);
            fs.Position = nextIfdPointer;
            w.Write(ifd);
            fs.Position = fs.Length;
            nextIfdPointer = next;
            w.Flush();
        }

        public void Close()
        {
            w.Flush();
            fs.Dispose();
        }

        private void Align()
        {
            if ((fs.Position & 1) != 0) w.Write((byte)0);
        }

        // Rows of RGB bytes, top to bottom, of the image's current page.
        private static byte[] Pixels(Bitmap page)
        {
            int width = page.Width, height = page.Height;
            var rgb = new byte[width * height * 3];
            BitmapData data = page.LockBits(new Rectangle(0, 0, width, height), ImageLockMode.ReadOnly, PixelFormat.Format24bppRgb);
            try
            {
                var line = new byte[Math.Abs(data.Stride)];
                for (int y = 0; y < height; y++)
                {
                    Marshal.Copy(data.Scan0 + y * data.Stride, line, 0, line.Length);
                    for (int x = 0; x < width; x++)
                    {
                        int d = (y * width + x) * 3;
                        rgb[d] = line[x * 3 + 2];
                        rgb[d + 1] = line[x * 3 + 1];
                        rgb[d + 2] = line[x * 3];
                    }
                }
            }
            finally
            {
                page.UnlockBits(data);
            }
            return rgb;
        }

        private static byte[] Zlib(byte[] data, int count)
        {
            using (var ms = new MemoryStream())
            {
                ms.WriteByte(0x78); ms.WriteByte(0x9C);
                using (var d = new DeflateStream(ms, CompressionLevel.Optimal, true)) d.Write(data, 0, count);
                uint a = 1, b = 0;
                for (int i = 0; i < count; i++) { a = (a + data[i]) % 65521; b = (b + a) % 65521; }
                uint adler = (b << 16) | a;
                ms.WriteByte((byte)(adler >> 24)); ms.WriteByte((byte)(adler >> 16)); ms.WriteByte((byte)(adler >> 8)); ms.WriteByte((byte)adler);
                return ms.ToArray();
            }
        }
    }
}
