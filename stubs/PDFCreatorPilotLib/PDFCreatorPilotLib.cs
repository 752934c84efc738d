// Stand-in for the COM PDF library that the print library drives: it opens a template PDF,
// writes text at positions, saves, and appends the pages of other files, through PDFsharp.
// Every font face resolves to the machine's monospaced DejaVu Sans Mono (fonts-dejavu-core).
using System;
using System.Collections.Generic;
using System.IO;
using PdfSharp.Drawing;
using PdfSharp.Fonts;
using PdfSharp.Pdf;
using PdfSharp.Pdf.IO;

namespace PDFCreatorPilotLib
{
    public enum fontCharset { DEFAULT_CHARSET = 1 }

    public class PDFDocument4
    {
        static PDFDocument4() { GlobalFontSettings.FontResolver = new MonospacedFontResolver(); }

        private PdfDocument document;
        private XGraphics graphics;
        private readonly List<string> fontNames = new List<string>();
        private XFont font;

        public void SetLicenseData(string Name, string Key) { }

        public void Open(string FileName, string Password = "")
        {
            document = PdfReader.Open(FileName, PdfDocumentOpenMode.Modify);
            graphics = null;
        }

        /// <summary>Returns the handle that UseFont takes.</summary>
        public int AddFont(string Name, bool Bold = false, bool Italic = false, bool Underline = false, bool StrikeOut = false, fontCharset Charset = fontCharset.DEFAULT_CHARSET)
        {
            fontNames.Add(Name);
            return fontNames.Count - 1;
        }

        public void UseFont(int FontID, double Size)
        {
            font = new XFont(fontNames[FontID], Size, XFontStyleEx.Regular, new XPdfFontOptions(PdfFontEncoding.Unicode));
        }

        /// <summary>Writes Text on the first page, its baseline Y points below the top and X points from the left.</summary>
        public void ShowTextAt(double X, double Y, string Text)
        {
            if (string.IsNullOrEmpty(Text)) return;
            if (graphics == null) graphics = XGraphics.FromPdfPage(document.Pages[0], XGraphicsPdfPageOptions.Append);
            graphics.DrawString(Text, font, XBrushes.Black, X, Y);
        }

        public void Append(string FileName, string Password = "")
        {
            using (var other = PdfReader.Open(FileName, PdfDocumentOpenMode.Import))
                foreach (PdfPage page in other.Pages) document.AddPage(page);
        }

        public void SaveToFile(string FileName, bool Open = false)
        {
            graphics?.Dispose();
            graphics = null;
            document.Save(FileName);
        }
    }

    public class PDFDocument4Class : PDFDocument4 { }

    internal class MonospacedFontResolver : IFontResolver
    {
        private const string Face = "DejaVuSansMono";

        public FontResolverInfo ResolveTypeface(string familyName, bool isBold, bool isItalic)
        {
            return new FontResolverInfo(Face);
        }

        public byte[] GetFont(string faceName)
        {
            return File.ReadAllBytes("/usr/share/fonts/truetype/dejavu/DejaVuSansMono.ttf");
        }
    }
}
