// Stand-in for the export side of DevExpress.XtraPrinting (DevExpress WinForms suite): the rows of a
// grid (or the text bricks of a document, line by line) written as CSV/text, an HTML table (.xls,
// .html), an OpenXML workbook (.xlsx, a stored zip written here) and a PDF of the pages' texts.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Windows.Forms;
using DevExpress.XtraGrid;
using DevExpress.XtraGrid.Views.Base;
using DevExpress.XtraGrid.Views.Grid;

namespace DevExpress.XtraPrinting
{
    /// <summary>A grid's visible columns and rows as display texts, and their layout as bricks.</summary>
    internal class GridTable
    {
        public string[] Captions;
        public int[] Widths;
        public HorzAlign[] Aligns;
        public List<string[]> Rows = new List<string[]>();
        public HashSet<int> GroupRows = new HashSet<int>();
        public string[] Footer;
        public Font Font = new Font("Tahoma", 8.25f), HeaderFont = new Font("Tahoma", 8.25f, FontStyle.Bold);
        public int RowHeight = -1;
        public bool AutoWidth = true;
        public enum HorzAlign { Near, Center, Far }

        public static GridTable From(GridControl grid)
        {
            var t = new GridTable();
            var view = grid.MainView as ColumnView;
            if (view == null) { t.Captions = new string[0]; t.Widths = new int[0]; t.Aligns = new HorzAlign[0]; return t; }
            var cols = view.Ordered().ToList();
            t.Captions = cols.Select(c => c.Caption ?? c.FieldName).ToArray();
            t.Widths = cols.Select(c => c.Width).ToArray();
            t.Aligns = cols.Select(c => c.AppearanceCell.TextOptions.HAlignment == DevExpress.Utils.HorzAlignment.Center ? HorzAlign.Center
                : c.AppearanceCell.TextOptions.HAlignment == DevExpress.Utils.HorzAlignment.Far ? HorzAlign.Far : HorzAlign.Near).ToArray();
            var groups = view.GroupColumns.ToList();
            var sums = (view as GridView)?.GroupSummary ?? new DevExpress.XtraGrid.GridGroupSummaryItemCollection();
            string last = null;
            for (int h = 0; h < view.RowCount; h++)
            {
                if (groups.Count > 0)
                {
                    // A caption row opens each group: "Caption: value" and the group summaries.
                    var key = string.Join(" / ", groups.Select(g => g.Caption + ": " + view.GetRowCellDisplayText(h, g)));
                    if (key != last)
                    {
                        last = key;
                        var members = Enumerable.Range(h, view.RowCount - h).TakeWhile(x => string.Join(" / ", groups.Select(g => g.Caption + ": " + view.GetRowCellDisplayText(x, g))) == key).ToList();
                        var text = key + string.Concat(sums.Select(si => si.Compute(members.Select(x => view.GetRowCellValue(x, si.FieldName)))));
                        t.GroupRows.Add(t.Rows.Count);
                        t.Rows.Add(new[] { text }.Concat(cols.Skip(1).Select(c => "")).ToArray());
                    }
                }
                t.Rows.Add(cols.Select(c => view.GetRowCellDisplayText(h, c)).ToArray());
            }
            if (view.ShowFooter)
            {
                var f = cols.Select(c => view.FooterText(c, Enumerable.Range(0, view.RowCount)) ?? "").ToArray();
                if (f.Any(x => x.Length > 0)) t.Footer = f;
            }
            if (grid.Font != null) t.Font = grid.Font;
            if (view is GridView gv)
            {
                t.AutoWidth = gv.OptionsPrint.AutoWidth;
                t.RowHeight = gv.RowHeight;
                var hp = gv.Appearance.HeaderPanel;
                if (hp.Options.UseFont) t.HeaderFont = hp.Font; else t.HeaderFont = new Font(t.Font, FontStyle.Bold);
                if (gv.Appearance.Row.Options.UseFont) t.Font = gv.Appearance.Row.Font;
            }
            return t;
        }

        /// <summary>Captions, rows (group captions included) and footer, for the data exports.</summary>
        public List<string[]> AllRows()
        {
            var all = new List<string[]> { Captions };
            all.AddRange(Rows);
            if (Footer != null) all.Add(Footer);
            return all;
        }

        /// <summary>Header row (marked to repeat on each page) and data rows, top down from <paramref name="top"/>.</summary>
        public List<Brick> Layout(int pageWidth, float top)
        {
            var list = new List<Brick>();
            int n = Captions.Length;
            if (n == 0) return list;
            float total = Widths.Sum();
            float[] w = Widths.Select(x => AutoWidth || total > pageWidth ? x * pageWidth / Math.Max(1f, total) : x).ToArray();
            float rh = Math.Max(Font.Height * 100f / 96 + 6, RowHeight), hh = HeaderFont.Height * 100f / 96 + 8;
            float x0 = 0, y = top;
            for (int i = 0; i < n; i++)
            {
                list.Add(new TextBrick { Text = Captions[i], Font = HeaderFont, BackColor = Color.Gainsboro, Sides = BorderSide.All, BorderColor = Color.Gray,
                    Rect = new RectangleF(x0, y, w[i], hh), Modifier = BrickModifier.DetailHeader, StringFormat = new BrickStringFormat(StringAlignment.Near, StringAlignment.Center) });
                x0 += w[i];
            }
            y += hh;
            for (int ri = 0; ri < Rows.Count; ri++)
            {
                var row = Rows[ri];
                if (GroupRows.Contains(ri))
                {
                    list.Add(new TextBrick { Text = row[0], Font = HeaderFont, BackColor = Color.WhiteSmoke, Sides = BorderSide.All, BorderColor = Color.LightGray,
                        Rect = new RectangleF(0, y, w.Sum(), rh), Modifier = BrickModifier.Detail, StringFormat = new BrickStringFormat(StringAlignment.Near, StringAlignment.Center) });
                    y += rh;
                    continue;
                }
                x0 = 0;
                for (int i = 0; i < n; i++)
                {
                    var a = Aligns[i] == HorzAlign.Center ? StringAlignment.Center : Aligns[i] == HorzAlign.Far ? StringAlignment.Far : StringAlignment.Near;
                    list.Add(new TextBrick { Text = row[i], Font = Font, Sides = BorderSide.All, BorderColor = Color.LightGray, Rect = new RectangleF(x0, y, w[i], rh),
                        Modifier = BrickModifier.Detail, StringFormat = new BrickStringFormat(a, StringAlignment.Center) });
                    x0 += w[i];
                }
                y += rh;
            }
            if (Footer != null)
            {
                x0 = 0;
                for (int i = 0; i < n; i++)
                {
                    list.Add(new TextBrick { Text = Footer[i], Font = HeaderFont, Sides = BorderSide.Top, BorderColor = Color.Gray, Rect = new RectangleF(x0, y, w[i], rh),
                        Modifier = BrickModifier.Detail, StringFormat = new BrickStringFormat(StringAlignment.Near, StringAlignment.Center) });
                    x0 += w[i];
                }
            }
            return list;
        }

        /// <summary>The print preview of a grid (GridControl.ShowPrintPreview).</summary>
        public static void Preview(GridControl grid, string title)
        {
            var ps = new PrintingSystem();
            var link = new PrintableComponentLink(ps) { Component = grid, Landscape = true };
            link.CreateDocument();
            ps.PreviewFormEx.Text = title;
            ps.PreviewFormEx.Show();
        }
    }

    internal static class Exporter
    {
        public static void Write(GridTable t, string path, string fmt) => Write(t.AllRows(), null, path, fmt, fmt == "txt" ? "\t" : ",");   // text export: tab-separated

        public static void Write(PrintingSystem ps, string path, string fmt, CsvExportOptions csv)
        {
            if (fmt == "pdf") { Pdf(ps, path); return; }
            var rows = ps.Table != null ? ps.Table.AllRows() : Lines(ps);
            Write(rows, ps, path, fmt, csv?.Separator ?? (fmt == "txt" ? "\t" : ","));
        }

        /// <summary>The texts of a brick document, one row per line of bricks (same top), left to right.</summary>
        static List<string[]> Lines(PrintingSystem ps)
        {
            var rows = new List<string[]>();
            foreach (var p in ps.Pages)
                foreach (var g in p.Bricks.OfType<TextBrick>().GroupBy(b => (int)Math.Round(b.Rect.Top)).OrderBy(g => g.Key))
                    rows.Add(g.OrderBy(b => b.Rect.Left).Select(b => b.Text).ToArray());
            return rows;
        }

        static void Write(List<string[]> rows, PrintingSystem ps, string path, string fmt, string sep)
        {
            var dir = Path.GetDirectoryName(Path.GetFullPath(path));
            if (!string.IsNullOrEmpty(dir)) Directory.CreateDirectory(dir);
            switch (fmt)
            {
                case "csv":
                case "txt":
                    File.WriteAllText(path, string.Join("\r\n", rows.Select(r => string.Join(sep, r.Select(c => Csv(c, sep))))) + "\r\n", new UTF8Encoding(true));
                    break;
                case "xls":
                case "html":
                    var sb = new StringBuilder("<html><head><meta http-equiv=\"Content-Type\" content=\"text/html; charset=utf-8\"></head><body><table border=\"1\">\r\n");
                    for (int i = 0; i < rows.Count; i++)
                        sb.Append("<tr>").Append(string.Concat(rows[i].Select(c => (i == 0 && ps?.Table != null ? "<th>" : "<td>") + WebUtility.HtmlEncode(c ?? "") + (i == 0 && ps?.Table != null ? "</th>" : "</td>")))).Append("</tr>\r\n");
                    sb.Append("</table></body></html>\r\n");
                    File.WriteAllText(path, sb.ToString(), new UTF8Encoding(false));
                    break;
                case "xlsx":
                    Xlsx(rows, path);
                    break;
                case "pdf":
                    var tmp = new PrintingSystem();
                    tmp.Table = new GridTable { Captions = rows.FirstOrDefault() ?? new string[0], Rows = rows.Skip(1).ToList() };
                    tmp.Table.Widths = tmp.Table.Captions.Select(c => 100).ToArray();
                    tmp.Table.Aligns = tmp.Table.Captions.Select(c => GridTable.HorzAlign.Near).ToArray();
                    tmp.PageSettings.Landscape = true;
                    tmp.Paginate(tmp.Table.Layout(tmp.PageSettings.ContentSize.Width, 0));
                    Pdf(tmp, path);
                    break;
                default: throw new NotSupportedException(fmt);
            }
        }

        static string Csv(string c, string sep)
        {
            c = c ?? "";
            return c.Contains(sep) || c.Contains("\"") || c.Contains("\n") || c.Contains("\r") ? "\"" + c.Replace("\"", "\"\"") + "\"" : c;
        }

        // ---- XLSX: the four parts of a minimal workbook, inline strings, in a stored zip ----
        static void Xlsx(List<string[]> rows, string path)
        {
            string X(string s) => WebUtility.HtmlEncode(s ?? "");
            var sheet = new StringBuilder("<?xml version=\"1.0\" encoding=\"UTF-8\" standalone=\"yes\"?><worksheet xmlns=\"http://schemas.openxmlformats.org/spreadsheetml/2006/main\"><sheetData>");
            for (int r = 0; r < rows.Count; r++)
            {
                sheet.Append("<row r=\"").Append(r + 1).Append("\">");
                for (int c = 0; c < rows[r].Length; c++)
                {
                    string refName = ColName(c) + (r + 1), v = rows[r][c] ?? "";
                    if (r > 0 && double.TryParse(v, NumberStyles.Float, CultureInfo.InvariantCulture, out var d) && !v.StartsWith("0") | v == "0")
                        sheet.Append("<c r=\"").Append(refName).Append("\"><v>").Append(d.ToString(CultureInfo.InvariantCulture)).Append("</v></c>");
                    else sheet.Append("<c r=\"").Append(refName).Append("\" t=\"inlineStr\"><is><t xml:space=\"preserve\">").Append(X(v)).Append("</t></is></c>");
                }
                sheet.Append("</row>");
            }
            sheet.Append("</sheetData></worksheet>");
            var parts = new List<KeyValuePair<string, string>>
            {
                new KeyValuePair<string, string>("[Content_Types].xml", "<?xml version=\"1.0\" encoding=\"UTF-8\" standalone=\"yes\"?><Types xmlns=\"http://schemas.openxmlformats.org/package/2006/content-types\"><Default Extension=\"rels\" ContentType=\"application/vnd.openxmlformats-package.relationships+xml\"/><Default Extension=\"xml\" ContentType=\"application/xml\"/><Override PartName=\"/xl/workbook.xml\" ContentType=\"application/vnd.openxmlformats-officedocument.spreadsheetml.sheet.main+xml\"/><Override PartName=\"/xl/worksheets/sheet1.xml\" ContentType=\"application/vnd.openxmlformats-officedocument.spreadsheetml.worksheet+xml\"/></Types>"),
                new KeyValuePair<string, string>("_rels/.rels", "<?xml version=\"1.0\" encoding=\"UTF-8\" standalone=\"yes\"?><Relationships xmlns=\"http://schemas.openxmlformats.org/package/2006/relationships\"><Relationship Id=\"rId1\" Type=\"http://schemas.openxmlformats.org/officeDocument/2006/relationships/officeDocument\" Target=\"xl/workbook.xml\"/></Relationships>"),
                new KeyValuePair<string, string>("xl/workbook.xml", "<?xml version=\"1.0\" encoding=\"UTF-8\" standalone=\"yes\"?><workbook xmlns=\"http://schemas.openxmlformats.org/spreadsheetml/2006/main\" xmlns:r=\"http://schemas.openxmlformats.org/officeDocument/2006/relationships\"><sheets><sheet name=\"Sheet\" sheetId=\"1\" r:id=\"rId1\"/></sheets></workbook>"),
                new KeyValuePair<string, string>("xl/_rels/workbook.xml.rels", "<?xml version=\"1.0\" encoding=\"UTF-8\" standalone=\"yes\"?><Relationships xmlns=\"http://schemas.openxmlformats.org/package/2006/relationships\"><Relationship Id=\"rId1\" Type=\"http://schemas.openxmlformats.org/officeDocument/2006/relationships/worksheet\" Target=\"worksheets/sheet1.xml\"/></Relationships>"),
                new KeyValuePair<string, string>("xl/worksheets/sheet1.xml", sheet.ToString()),
            };
            using (var f = File.Create(path)) StoredZip(f, parts.Select(p => new KeyValuePair<string, byte[]>(p.Key, Encoding.UTF8.GetBytes(p.Value))).ToList());
        }
        static string ColName(int c) { var s = ""; c++; while (c > 0) { int m = (c - 1) % 26; s = (char)('A' + m) + s; c = (c - 1) / 26; } return s; }

        /// <summary>A zip archive of uncompressed entries (method 0).</summary>
        static void StoredZip(Stream s, List<KeyValuePair<string, byte[]>> files)
        {
            var w = new BinaryWriter(s);
            var central = new MemoryStream(); var cw = new BinaryWriter(central);
            foreach (var f in files)
            {
                var name = Encoding.UTF8.GetBytes(f.Key); uint crc = Crc32(f.Value); uint offset = (uint)s.Position;
                w.Write(0x04034b50u); w.Write((ushort)20); w.Write((ushort)0x0800); w.Write((ushort)0); w.Write((ushort)0); w.Write((ushort)0x21);
                w.Write(crc); w.Write((uint)f.Value.Length); w.Write((uint)f.Value.Length); w.Write((ushort)name.Length); w.Write((ushort)0);
                w.Write(name); w.Write(f.Value);
                cw.Write(0x02014b50u); cw.Write((ushort)20); cw.Write((ushort)20); cw.Write((ushort)0x0800); cw.Write((ushort)0); cw.Write((ushort)0); cw.Write((ushort)0x21);
                cw.Write(crc); cw.Write((uint)f.Value.Length); cw.Write((uint)f.Value.Length); cw.Write((ushort)name.Length); cw.Write((ushort)0); cw.Write((ushort)0);
                cw.Write((ushort)0); cw.Write((ushort)0); cw.Write(0u); cw.Write(offset); cw.Write(name);
            }
            uint cdStart = (uint)s.Position;
            cw.Flush(); central.WriteTo(s);
            w.Write(0x06054b50u); w.Write((ushort)0); w.Write((ushort)0); w.Write((ushort)files.Count); w.Write((ushort)files.Count);
            w.Write((uint)central.Length); w.Write(cdStart); w.Write((ushort)0);
            w.Flush();
        }
        static uint Crc32(byte[] data)
        {
            uint crc = 0xFFFFFFFF;
            foreach (var b in data) { crc ^= b; for (int k = 0; k < 8; k++) crc = (crc & 1) != 0 ? (crc >> 1) ^ 0xEDB88320 : crc >> 1; }
            return ~crc;
        }

        // ---- PDF: each page's texts (Helvetica, WinAnsi) at their places, with the brick borders ----
        static void Pdf(PrintingSystem ps, string path)
        {
            var size = ps.PageSettings.PageSize; var m = ps.PageSettings.Margins;
            float W = size.Width * 0.72f, H = size.Height * 0.72f;
            var objs = new List<string>();
            int pages = ps.Pages.Count, first = 3;
            objs.Add("<< /Type /Catalog /Pages 2 0 R >>");
            objs.Add("<< /Type /Pages /Kids [" + string.Join(" ", Enumerable.Range(0, pages).Select(i => (first + i * 2) + " 0 R")) + "] /Count " + pages + " >>");
            int font = first + pages * 2;
            string F(float v) => v.ToString("0.##", CultureInfo.InvariantCulture);
            for (int i = 0; i < pages; i++)
            {
                var c = new StringBuilder();
                float ox = m.Left, oy = m.Top + ps.HeaderHeight();
                foreach (var b in ps.Pages[i].Bricks)
                {
                    var r = b.Rect; r.Offset(ox, oy);
                    if (b.Sides != BorderSide.None)
                    {
                        c.Append("0.6 G 0.5 w\n");
                        void L(float x1, float y1, float x2, float y2) => c.Append(F(x1 * .72f)).Append(' ').Append(F(H - y1 * .72f)).Append(" m ").Append(F(x2 * .72f)).Append(' ').Append(F(H - y2 * .72f)).Append(" l S\n");
                        if ((b.Sides & BorderSide.Left) != 0) L(r.Left, r.Top, r.Left, r.Bottom);
                        if ((b.Sides & BorderSide.Top) != 0) L(r.Left, r.Top, r.Right, r.Top);
                        if ((b.Sides & BorderSide.Right) != 0) L(r.Right, r.Top, r.Right, r.Bottom);
                        if ((b.Sides & BorderSide.Bottom) != 0) L(r.Left, r.Bottom, r.Right, r.Bottom);
                    }
                    if (b is TextBrick t && t.Text.Length > 0) Text(c, t.Text, t.Font.SizeInPoints, r.Left + t.Padding.Left, r, H, t.StringFormat.Alignment);
                }
                if (ps.PageHeaderFooter != null)
                {
                    var hdr = string.Join("   ", ps.AreaTexts(ps.PageHeaderFooter.Header, i));
                    var ftr = string.Join("   ", ps.AreaTexts(ps.PageHeaderFooter.Footer, i));
                    if (hdr.Length > 0) Text(c, hdr, ps.PageHeaderFooter.Header.Font.SizeInPoints, m.Left, new RectangleF(m.Left, m.Top, size.Width - m.Left - m.Right, ps.HeaderHeight()), H, StringAlignment.Near);
                    if (ftr.Length > 0) Text(c, ftr, ps.PageHeaderFooter.Footer.Font.SizeInPoints, m.Left, new RectangleF(m.Left, size.Height - m.Bottom - ps.FooterHeight(), size.Width - m.Left - m.Right, ps.FooterHeight()), H, StringAlignment.Near);
                }
                var content = c.ToString();
                objs.Add("<< /Type /Page /Parent 2 0 R /MediaBox [0 0 " + F(W) + " " + F(H) + "] /Resources << /Font << /F1 " + font + " 0 R >> >> /Contents " + (first + i * 2 + 1) + " 0 R >>");
                objs.Add("<< /Length " + Latin1.GetByteCount(content) + " >>\nstream\n" + content + "endstream");
            }
            objs.Add("<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica /Encoding /WinAnsiEncoding >>");
            using (var f = File.Create(path))
            {
                var offsets = new List<long>();
                void Put(string s) { var b = Latin1.GetBytes(s); f.Write(b, 0, b.Length); }
                Put("%PDF-1.4\n");
                for (int i = 0; i < objs.Count; i++) { offsets.Add(f.Position); Put((i + 1) + " 0 obj\n" + objs[i] + "\nendobj\n"); }
                long xref = f.Position;
                Put("xref\n0 " + (objs.Count + 1) + "\n0000000000 65535 f \n" + string.Concat(offsets.Select(o => o.ToString("0000000000") + " 00000 n \n")));
                Put("trailer\n<< /Size " + (objs.Count + 1) + " /Root 1 0 R >>\nstartxref\n" + xref + "\n%%EOF\n");
            }
        }
        static readonly Encoding Latin1 = Encoding.GetEncoding(1252);
        static void Text(StringBuilder c, string text, float pt, float x, RectangleF r, float H, StringAlignment align)
        {
            int max = Math.Max(1, (int)(r.Width * .72f / (pt * 0.5f)));
            var line = text.Replace("\r", " ").Replace("\n", " ");
            if (line.Length > max) line = line.Substring(0, max);
            float tw = line.Length * pt * 0.5f / .72f;
            if (align == StringAlignment.Center) x = r.Left + (r.Width - tw) / 2; else if (align == StringAlignment.Far) x = r.Right - tw - 2;
            float y = H - (r.Top + r.Height / 2) * .72f - pt / 3;
            var esc = new string(line.Select(ch => Latin1.GetBytes(new[] { ch })[0] == '?' && ch != '?' ? '?' : ch).ToArray()).Replace("\\", "\\\\").Replace("(", "\\(").Replace(")", "\\)");
            c.Append("0 g BT /F1 ").Append(pt.ToString("0.#", CultureInfo.InvariantCulture)).Append(" Tf ")
             .Append((x * .72f).ToString("0.##", CultureInfo.InvariantCulture)).Append(' ').Append(y.ToString("0.##", CultureInfo.InvariantCulture)).Append(" Td (").Append(esc).Append(") Tj ET\n");
        }
    }
}
