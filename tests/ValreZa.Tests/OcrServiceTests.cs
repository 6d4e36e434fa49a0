using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Text;
using System.Threading;
using System.Xml.Linq;
using Xunit;

namespace ValreZa.Tests
{
    /// <summary>
    /// O01: dvOCRSB.exe started under mono-service with its own registry folder (MONO_REGISTRY_PATH) pointing at
    /// the SQL Server stand-in; PDFs waiting in CONTAINER are OCRed on the service's timer.
    /// </summary>
    public class OcrServiceTests : IClassFixture<SqlServerFixture>, IDisposable
    {
        private const string Words = "MELRANEX INVOICE";
        private readonly SqlServerFixture fx;
        private readonly MelranexOCR crypt = new MelranexOCR();
        private readonly string work = Path.Combine(Path.GetTempPath(), "ocrsvc_" + Guid.NewGuid().ToString("N"));
        private Process service;

        public OcrServiceTests(SqlServerFixture fixture)
        {
            fx = fixture;
            Directory.CreateDirectory(work);
            Sql("DELETE FROM FILEVERSION; DELETE FROM CONTAINER; UPDATE SETTING SET OCRENABLE = 1");
        }

        [Fact]
        public void ScannedPdfIsStoredSearchableAndTextPdfIsSkipped()
        {
            AddFile("FL00000001", "scan.pdf", 3, ScannedPdf());
            byte[] searchable = TextPdf();
            AddFile("FL00000002", "Letter.PDF", 3, searchable);
            StartService("1", 0);
            Assert.True(WaitForFlags(120, "FL00000001", "FL00000002"), fx.Log);
            StopService();

            Assert.Equal(7, Flag("FL00000001"));
            string text = PdfText((byte[])Sql("SELECT DOCUMENT FROM CONTAINER WHERE FILEID = 'FL00000001'"));
            Assert.All(Words.Split(' '), w => Assert.Contains(w, text));
            Assert.Equal(1, Convert.ToInt32(Sql("SELECT COUNT(*) FROM FILEVERSION WHERE FILEID LIKE 'FL00000001%' AND OCRVERSION = 1")));
            Assert.NotNull(Sql("SELECT VERSIONNOTE FROM CONTAINER WHERE FILEID = 'FL00000001'") as string);
            Assert.Equal(4, Flag("FL00000002"));
            Assert.Equal(searchable, (byte[])Sql("SELECT DOCUMENT FROM CONTAINER WHERE FILEID = 'FL00000002'"));
            Assert.Equal("1", RegRead("software/melranex/dvsb/server", "Opcnt"));
        }

        [Fact]
        public void RunModeTwoWorksOnlyInsideItsHours()
        {
            AddFile("FL00000003", "text.pdf", 3, TextPdf());
            bool morning = DateTime.Now.Hour < 12;
            StartService("2", 0, morning ? "22:00" : "00:00", morning ? "23:00" : "01:00");
            Thread.Sleep(10000);
            Assert.False(service.HasExited);
            StopService();
            Assert.Equal(3, Flag("FL00000003"));

            StartService("2", 0, "00:00", "23:59");
            Assert.True(WaitForFlags(60, "FL00000003"), fx.Log);
            StopService();
            Assert.Equal(4, Flag("FL00000003"));
        }

        [Fact]
        public void TrialLimitStopsOcr()
        {
            AddFile("FL00000004", "a.pdf", 1, ScannedPdf());
            AddFile("FL00000005", "b.pdf", 1, ScannedPdf());
            StartService("1", 99);
            DateTime until = DateTime.Now.AddSeconds(120);
            while (Convert.ToInt32(Sql("SELECT OCRENABLE FROM SETTING")) != 0 && DateTime.Now < until && !service.HasExited) Thread.Sleep(1000);
            StopService();

            Assert.Equal(0, Convert.ToInt32(Sql("SELECT OCRENABLE FROM SETTING")));
            Assert.Equal(new[] { 1, 7 }, new[] { Flag("FL00000004"), Flag("FL00000005") }.OrderBy(f => f));
            Assert.Equal("TWO", RegRead("software/sysdsbk", "OFLAG"));
            Assert.Equal("100", RegRead("software/melranex/dvsb/server", "Opcnt"));
        }

        // ---- the service ----

        /// <summary>Writes the registry values the service reads (trial flag ONE with the given count) and starts it.</summary>
        private void StartService(string runMode, int count, string start = "00:00", string end = "23:59")
        {
            string reg = Path.Combine(work, "registry");
            if (Directory.Exists(reg)) Directory.Delete(reg, true);
            RegWrite("software/melranex/dvsb/server", new Dictionary<string, string>
            {
                { "SQLInstanceName", "127.0.0.1," + fx.Port }, { "DBName", "DVSB" }, { "version", "5.7.1025" },
                { "DVSBSa", Enc(SqlServerFixture.DvsbPassword) }, { "Opcnt", Enc(count.ToString()) },
                { "OCRRunMode", runMode }, { "OCRStart", start }, { "OCREnd", end }, { "OCRCPU", "50" },
                { "OCRPDFImports", "True" }, { "OCRVerNot", "False" }
            });
            RegWrite("software/sysdsbk", new Dictionary<string, string> { { "OFLAG", Enc("ONE") } });

            string exe = Path.Combine(fx.Root, "out", "bin", "dvOCRSB.exe");
            var psi = new ProcessStartInfo("mono-service", string.Format("--no-daemon \"-l:{0}\" \"-d:{1}\" \"{2}\"",
                Path.Combine(work, "dvOCRSB.lock"), Path.GetDirectoryName(exe), exe));
            psi.UseShellExecute = false;
            psi.EnvironmentVariables["MONO_IOMAP"] = "all";
            psi.EnvironmentVariables["MONO_REGISTRY_PATH"] = reg;
            psi.EnvironmentVariables["TMPDIR"] = work;
            service = Process.Start(psi);
        }

        /// <summary>Ends the service as mono-service expects (SIGTERM: OnStop runs).</summary>
        private void StopService()
        {
            if (service == null) return;
            if (!service.HasExited)
            {
                Thread.Sleep(4000); // Mono writes a changed registry key to disk 3 s after the change, not at a SIGTERM exit
                Process.Start("kill", "-TERM " + service.Id).WaitForExit();
                if (!service.WaitForExit(30000)) service.Kill();
            }
            service = null;
        }

        public void Dispose()
        {
            StopService();
            try { Directory.Delete(work, true); } catch (IOException) { }
        }

        private string Enc(string plain)
        {
            return crypt.Encrypt(plain, "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192);
        }

        // Mono keeps each registry key as <MONO_REGISTRY_PATH>/LocalMachine/<lower-case key path>/values.xml.
        private void RegWrite(string key, Dictionary<string, string> values)
        {
            string dir = Path.Combine(work, "registry", "LocalMachine", key);
            Directory.CreateDirectory(dir);
            new XElement("values", values.Select(v => new XElement("value", new XAttribute("name", v.Key), new XAttribute("type", "string"), v.Value)))
                .Save(Path.Combine(dir, "values.xml"));
        }

        private string RegRead(string key, string name)
        {
            string value = XElement.Load(Path.Combine(work, "registry", "LocalMachine", key, "values.xml"))
                .Elements("value").First(v => (string)v.Attribute("name") == name).Value;
            return crypt.Decrypt(value, "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192);
        }

        // ---- the database ----

        private object Sql(string sql, params object[] args)
        {
            using (var con = new SqlConnection(fx.ConnectionString("DVSB", "sa", SqlServerFixture.SaPassword)))
            using (var cmd = new SqlCommand(sql, con))
            {
                con.Open();
                for (int i = 0; i < args.Length; i++) cmd.Parameters.AddWithValue("@p" + i, args[i]);
                return cmd.ExecuteScalar();
            }
        }

        private void AddFile(string id, string name, int flag, byte[] pdf)
        {
            Sql("INSERT INTO CONTAINER (FILEID, FILENAME, FOLDERID, OWNERID, OCR_FLAG, FILESIZE, DOCUMENT) VALUES (@p0, @p1, 'FD00000001', 'UR0001', @p2, @p3, @p4)",
                id, name, flag, pdf.Length, pdf);
        }

        private int Flag(string id)
        {
            return Convert.ToInt32(Sql("SELECT OCR_FLAG FROM CONTAINER WHERE FILEID = @p0", id));
        }

        /// <summary>True once none of the files is waiting (its start flag) or being processed (10).</summary>
        private bool WaitForFlags(int seconds, params string[] ids)
        {
            DateTime until = DateTime.Now.AddSeconds(seconds);
            while (DateTime.Now < until && !service.HasExited)
            {
                if (ids.All(id => Flag(id) != 3 && Flag(id) != 1 && Flag(id) != 10)) return true;
                Thread.Sleep(1000);
            }
            return false;
        }

        // ---- the documents ----

        /// <summary>An image-only PDF (a page scanned at 300 dpi) showing Words.</summary>
        private byte[] ScannedPdf()
        {
            string file = Path.Combine(work, Guid.NewGuid().ToString("N") + ".pdf");
            using (var bmp = new Bitmap(2480, 800))
            {
                bmp.SetResolution(300, 300);
                using (Graphics g = Graphics.FromImage(bmp))
                using (var font = new Font(FontFamily.GenericSansSerif, 28))
                {
                    g.Clear(Color.White);
                    g.DrawString(Words, font, Brushes.Black, 150, 250);
                }
                var pdf = new GdPicture.GdPicturePDF();
                pdf.NewPDF();
                pdf.AddImageFromBitmap(bmp, false, true);
                pdf.SaveToFile(file);
                pdf.CloseDocument();
            }
            return File.ReadAllBytes(file);
        }

        /// <summary>A one-page PDF whose page already has text.</summary>
        private static byte[] TextPdf()
        {
            const string content = "BT /F1 24 Tf 72 700 Td (Already searchable) Tj ET";
            string[] objs =
            {
                "<</Type/Catalog/Pages 2 0 R>>",
                "<</Type/Pages/Kids[3 0 R]/Count 1>>",
                "<</Type/Page/Parent 2 0 R/MediaBox[0 0 612 792]/Resources<</Font<</F1 4 0 R>>>>/Contents 5 0 R>>",
                "<</Type/Font/Subtype/Type1/BaseFont/Helvetica>>",
                "<</Length " + content.Length + ">>stream\n" + content + "\nendstream"
            };
            var sb = new StringBuilder("%PDF-1.4\n");
            var offsets = new List<int>();
            for (int i = 0; i < objs.Length; i++)
            {
                offsets.Add(sb.Length);
                sb.Append(i + 1).Append(" 0 obj\n").Append(objs[i]).Append("\nendobj\n");
            }
            int xref = sb.Length;
            sb.Append("xref\n0 ").Append(objs.Length + 1).Append("\n0000000000 65535 f \n");
            foreach (int o in offsets) sb.Append(o.ToString("D10")).Append(" 00000 n \n");
            sb.Append("trailer\n<</Size ").Append(objs.Length + 1).Append("/Root 1 0 R>>\nstartxref\n").Append(xref).Append("\n%%EOF\n");
            return Encoding.ASCII.GetBytes(sb.ToString());
        }

        private string PdfText(byte[] pdf)
        {
            string file = Path.Combine(work, "out.pdf");
            File.WriteAllBytes(file, pdf);
            var psi = new ProcessStartInfo("pdftotext", "\"" + file + "\" -") { UseShellExecute = false, RedirectStandardOutput = true };
            using (Process p = Process.Start(psi))
            {
                string text = p.StandardOutput.ReadToEnd();
                p.WaitForExit();
                return text;
            }
        }
    }
}
