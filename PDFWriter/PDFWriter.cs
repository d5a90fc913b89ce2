/*
 * Renders a geometry data set into an A4 PDF report, with one block for each area whose zone is
 * marked for import. Write opens the document and attaches a pdfPage handler that draws the logo
 * header and the footer on each page. For each area it adds a header table, a profile table, one
 * table per opening with the same AreaID, and a net-area line. TriRectTable pairs a picture drawn
 * by ProfileToImage with one numbered formula line per TriRect. GetInstance flattens each
 * System.Drawing picture onto a background and hands it to iTextSharp as PNG bytes, while progress
 * goes out through ProgressEvent using one ProgressEventArgs object per Write call.
 */
using System.Linq;

namespace NorriRio
{
    using System;
    using System.Drawing;
    using System.Drawing.Drawing2D;
    using System.IO;
    using global::Clipper;
	using ADEWrapper;
    using iTextSharp.text;
    using iTextSharp.text.pdf;
    using Font = iTextSharp.text.Font;
    using Image = iTextSharp.text.Image;

    /// <summary>
    /// Fonts and colours are built once in the constructor and shared by every table that Write and
    /// TriRectTable add.
    /// </summary>
    public class PDFWriter
    {
        private string mFileName;

        private string mAppPath;

        private Globals mGlobals;

        private GeometryDB.GeometryDataSet mgeoDataSet;

        private Document mPDFOutDoc;

        private Font fontStandard;

        private Font fontHeader;

        private Font fontHeaderWhite;

        private Font fontFormula;

        private Font fontResult;

        private BaseColor colorLightGreen;

        private BaseColor colorDarkGreen;

        private BaseColor colorDarkGrey;

        private BaseFont mBaseFont;

        /// <summary>
        /// Write returns false without creating a file when this is false; the constructor sets it
        /// to true.
        /// </summary>
        private bool mOutPutAllowed;

        /// <summary>
        /// Created fresh in each Write call, so PerformProgressStep needs Write to have run first.
        /// </summary>
        private ProgressEventArgs mProgressArgs;

        public event ProgressEventHandler ProgressEvent;

        /// <summary>
        /// Raises ProgressEvent only when there are subscribers, passing the shared args object
        /// rather than a copy.
        /// </summary>
        protected virtual void OnProgress(ProgressEventArgs e)
        {
            if (this.ProgressEvent != null)
            {
                this.ProgressEvent(this, e);
            }
        }

        /// <summary>
        /// Advances the shared position by one and then reports it.
        /// </summary>
        protected void PerformProgressStep()
        {
            this.mProgressArgs.pos++;
            this.OnProgress(this.mProgressArgs);
        }

        /// <summary>
        /// Only stores the inputs and builds fonts here; no file is touched until Write.
        /// </summary>
        public PDFWriter(string AppPath, string fileName, Globals globs)
        {
            mFileName = fileName;
            mAppPath = AppPath;
            mGlobals = globs;
            mgeoDataSet = new GeometryDB.GeometryDataSet();
            mOutPutAllowed = true;
            // Every font uses this embedded Helvetica with the Cp1252 encoding, which covers
            // characters such as ² and German umlauts in resource text.
            mBaseFont = BaseFont.CreateFont("Helvetica", "Cp1252", BaseFont.EMBEDDED);
            fontStandard = new Font(mBaseFont, 10, Font.NORMAL);
            fontHeader = new Font(mBaseFont, 11, Font.NORMAL);
            fontHeaderWhite = new Font(mBaseFont, 11, Font.NORMAL, BaseColor.White);
            fontFormula = new Font(mBaseFont, 8, Font.NORMAL);
            fontResult = new Font(mBaseFont, 10, Font.BOLD);
            colorLightGreen = new BaseColor(136, 193, 62);
            colorDarkGreen = new BaseColor(62, 88, 27);
            colorDarkGrey = new BaseColor(214, 214, 214);
        }

        public bool Write(GeometryDB.GeometryDataSet geoDB, bool singlePages)
        {
            if (mOutPutAllowed == false)
            {
                return false;
            }

            // The total is the count of all area rows, including rows later skipped because their
            // zone is not imported.
            mProgressArgs = new ProgressEventArgs(0, geoDB.Areas.Rows.Count, NorriRio.Properties.Resources.PDF_ProgrssText);

            // The 100 pt top margin leaves room for the logo header that pdfPage draws 10 pt below
            // the page's top edge.
            mPDFOutDoc = new Document(PageSize.A4, 20, 20, 100, 20);
            // FileMode.Create replaces any existing file at this path.
            PdfWriter w = PdfWriter.GetInstance(mPDFOutDoc, new FileStream(mFileName, FileMode.Create));
            pdfPage p = new pdfPage();
            p.footerText = NorriRio.Properties.Resources.PDF_FooterText;
            p.logo = GetInstance(mGlobals.imgLogo, BaseColor.White);
            // Set before Open, so the handler is in place when the first page starts.
            w.PageEvent = p;

            mPDFOutDoc.Open();

            mPDFOutDoc.AddAuthor("ecoline");

            mPDFOutDoc.AddTitle("ecoline Output");

            // Only imported areas raise the counter, so NewPage is never issued before the first
            // printed area. For example, if area 1 is skipped and area 2 is imported, area 2 still
            // begins on the first page.
            int counter = 1; //Zählt die Auswertung an sich, eingrenzung wenn jede Fläche auf eigener seite ist.

            foreach (GeometryDB.GeometryDataSet.AreasRow geoRow in geoDB.Areas.Rows)
            {
                // Reported before the import check, so skipped rows also raise an event, though
                // their position does not advance.
                this.OnProgress(this.mProgressArgs);
                
				if (geoRow.RoomBooksRow.ZonesRow.Import == true)
                {
                    if (singlePages == true && counter > 1)
                    {
                        mPDFOutDoc.NewPage();
                    }

                    //Tabelle Header
                    PdfPTable table = new PdfPTable(4);
                    table.WidthPercentage = 100;
                    string header = "";
                    // Types 1 and 8 share the wall title, and IDs not listed keep the value header
                    // already holds.
                    switch (geoRow.AreaTypesRow.AreaTypeID)
                    {
                        case 1:
                        case 8:
                            header = NorriRio.Properties.Resources.Header_Wall;
                            break;
                        case 2:
							header = NorriRio.Properties.Resources.Header_Slab;
                            break;
                        case 3:
							header = NorriRio.Properties.Resources.Header_Floor;
                            break;
                        case 4:
							header = NorriRio.Properties.Resources.Header_Roofplane;
                            break;
                    }
                    PdfPCell cell = new PdfPCell(new Phrase(header, fontHeaderWhite));
                    cell.Colspan = 4;
                    cell.BackgroundColor = colorDarkGreen;
                    table.AddCell(cell);

                    //Zeile 1
					table.AddCell(new Phrase(NorriRio.Properties.Resources.Header_Name, fontStandard));
					table.AddCell(new Phrase(NorriRio.Properties.Resources.Header_Orientation, fontStandard));
					table.AddCell(new Phrase(NorriRio.Properties.Resources.Header_Inclination, fontStandard));
					table.AddCell(new Phrase(NorriRio.Properties.Resources.Header_UValue, fontStandard));

                    //Zeile 2
                    table.AddCell(new Phrase(geoRow.Name, fontStandard));
                    table.AddCell(new Phrase(geoRow.OrientationString, fontStandard));
                    table.AddCell(new Phrase(geoRow.Inclination.ToString(), fontStandard));
                    table.AddCell(new Phrase(geoRow.UValue, fontStandard));

                    mPDFOutDoc.Add(table);

                    //Profil
                    ADEProfile profile;
                    // Prefers the stored profile; if building it throws for any reason, the
                    // profile is rebuilt from the stored polygon through ClipperPolygon instead.
                    try
                    {
                        profile = new ADEProfile(geoRow.GeoPropertiesRow.Profile);
                    }
                    catch
                    {
                        profile = new ClipperPolygon(geoRow.GeoPropertiesRow.Polygon).ToADEProfile();
                    }
                    mPDFOutDoc.Add(this.TriRectTable(profile, 640, 480, 100));
					
					//Subtractions (Windows and Doors)
                    foreach (GeometryDB.GeometryDataSet.OpeningsRow ofRow in geoDB.Openings.Rows)
                    {
                        if (ofRow.AreaID == geoRow.AreaID)
                        {
                            //Tabelle Header
                            table = new PdfPTable(3);
                            // At 90% width and right-aligned, opening blocks sit indented under
                            // their parent area.
                            table.WidthPercentage = 90;
                            table.HorizontalAlignment = Element.ALIGN_RIGHT;
                            switch (ofRow.AreaTypesRow.AreaTypeID)
                            {
                                case 5:
                                    header = NorriRio.Properties.Resources.Header_Window;
                                    break;
                                case 6:
		                            header = NorriRio.Properties.Resources.Header_Door;
		                            break;
                            }
                            cell = new PdfPCell(new Phrase(header, fontHeader));
                            cell.Colspan = 3;
                            cell.BackgroundColor = colorLightGreen;
                            table.AddCell(cell);

                            //Zeile 1
                            table.AddCell(new Phrase(NorriRio.Properties.Resources.Header_Name, fontStandard));
                            table.AddCell(new Phrase(NorriRio.Properties.Resources.Header_Orientation, fontStandard));
                            table.AddCell(new Phrase(NorriRio.Properties.Resources.Header_UValue, fontStandard));

                            //Zeile 2
                            table.AddCell(new Phrase(ofRow.Name, fontStandard));
                            table.AddCell(new Phrase(ofRow.OrientationString, fontStandard));
                            table.AddCell(new Phrase(ofRow.UValue, fontStandard));

                            mPDFOutDoc.Add(table);

                            //Profil
                            ADEProfile profileSubs;
                            try
                            {
                                profileSubs = new ADEProfile(ofRow.GeoPropertiesRow.Profile);
                            }
                            catch
                            {
                                profileSubs = new ClipperPolygon(ofRow.GeoPropertiesRow.Polygon).ToADEProfile();
                            }
                            // Uses a flatter 640×200 picture at 90% width so it lines up with the
                            // opening's table above.
                            mPDFOutDoc.Add(this.TriRectTable(profileSubs, 640, 200, 90));
                        }
                    }

                    //Ergebnis
                    table = new PdfPTable(1);
                    table.WidthPercentage = 100;
                    table.DefaultCell.HorizontalAlignment = Element.ALIGN_RIGHT;
                    table.DefaultCell.BackgroundColor = colorDarkGrey;
                    // The net area is divided by 1,000,000 before being shown with the m² label.
                    // For example, 12,500,000 prints as 12.50, since the N format gives two
                    // decimals with separators from the current culture.
                    table.AddCell(new Phrase("Netto: " + FormatValue(geoRow.NettoArea, 1000000) + " m² ", fontResult));
                    mPDFOutDoc.Add(table);

                    // An empty paragraph adds vertical space between area blocks.
                    mPDFOutDoc.Add(new Paragraph(""));

                    counter++;
                    mProgressArgs.pos++;
                }
            }

            // Closing flushes the last page, which also fires pdfPage.OnEndPage for its footer.
            mPDFOutDoc.Close();

            return true;
        }
        
        /// <summary>
        /// The left cell holds the picture and the right cell holds a nested list of formula lines
        /// ending in the total area. The line numbers match the numbers drawn by ProfileToImage,
        /// because both count from 1 in TriRects order.
        /// </summary>
        private PdfPTable TriRectTable(ADEProfile profile, int picW, int picH, int tableW)
        {
            PdfPTable table = new PdfPTable(2);
            table.WidthPercentage = tableW;
            table.HorizontalAlignment = Element.ALIGN_RIGHT;

            PdfPCell cell = new PdfPCell();
            cell.AddElement(this.ProfileToImage(profile, picW, picH));
            table.AddCell(cell);

            PdfPTable table2 = new PdfPTable(1);
            table2.DefaultCell.HorizontalAlignment = Element.ALIGN_RIGHT;
            table2.DefaultCell.Border = 0;

            int counter = 1;
            foreach (ADETriRect trirect in profile.TriRects)
            {
                // Fills trirect.Result, which is read on the next line, from the global output
                // format and the factor 1000.
                trirect.CalculateFormula(mGlobals.OutPutFormat, 1000);
                table2.AddCell(new Phrase(counter.ToString() + ": " + trirect.Result, fontFormula));
                counter++;
            }

            // The total comes from the whole profile's polygon area scaled by 1,000,000, not from
            // adding up the TriRect results.
            table2.AddCell(new Phrase(FormatValue(new ClipperPolygon(profile).Area, 1000000), fontResult));

            table.AddCell(table2);

            return table;
        }

        /// <summary>
        /// Collects every outline into one GraphicsPath: each TriRect with its number, or the bare
        /// profile when there are none. It then flips the Y axis, scales uniformly to 90% of the
        /// picture, offsets by a 5% margin, and draws it 1 px black on a w×h bitmap.
        /// </summary>
        private Image ProfileToImage(ADEProfile profile, int w, int h)
        {
            GraphicsPath gp = new GraphicsPath(); //Pfad der part.Profiles

            int tic = 1; //Zähler für die Zahl des TriRects

            if (profile.TriRects.Count > 0)
            {
                // The size is fixed once from the first TriRect, so later numbers share it even
                // when their shapes differ.
                int fontSize = 0;
                foreach (ADETriRect tri in profile.TriRects)
                {
                    GraphicsPath trigp = tri.Profile.ToGraphicsPath();

                    RectangleF triBounds = trigp.GetBounds();

                    if (fontSize == 0)
                    {
                        fontSize = (int)(triBounds.Height / 10); //Nummern bekommen die Höhe von 1/10 des TriRects als Schriftgröße
                    }
                    // A first TriRect less than 10 units tall truncates to 0, so the size falls
                    // back to 10. A height of 250 instead gives 25.
                    if (fontSize == 0)
                    {
                        fontSize = 10;
                    }

                    Point point = new Point(0, 0);
                    GraphicsPath number = new GraphicsPath();
                    number.AddString(
                        tic.ToString(), 
                        FontFamily.GenericSansSerif, 
                        0, 
                        fontSize, 
                        point, 
                        StringFormat.GenericDefault);
					
					//Achsen der Schrift drehen.
                    Matrix mFont = new Matrix(1, 0, 0, -1, number.GetBounds().Height, 0);
                    // The matrix mirrors the digit vertically and shifts it by its own height
                    // along X. This pre-flip cancels the flip applied to the whole path later, so
                    // the number ends up reading upright.
                    number.Transform(mFont);

                    //Nummer in der Mitte Transformieren
                    RectangleF numberBounds = number.GetBounds();

                    Matrix mPlacement = new Matrix();
                    // Puts the digit near the TriRect's centre, shifted left by twice the digit's
                    // width and down by half its height.
                    mPlacement.Translate(
                        triBounds.Left + triBounds.Width / 2 - numberBounds.Width * 2, 
                        triBounds.Top + triBounds.Height / 2 + numberBounds.Height / 2);
                    
					number.Transform(mPlacement);
                    
					// The number is merged into the TriRect's path so it receives the same flip,
					// scale and shift as the outline.
					trigp.AddPath(number, false);
                    
					//Pfad des TriRects zum Gesamtpfad hinzufügen
                    gp.AddPath(trigp, false);
                    tic++;
                }
            }
            else
            {
                // With no TriRects, only the profile outline is drawn, closed, and without
                // numbers.
                gp.AddPath(profile.ToGraphicsPath(), true);
            }

            System.Drawing.Image bitmap = new Bitmap(w, h);

            // The smaller of the two ratios is applied on both axes so the aspect ratio is kept.
            // For bounds of 2000×1000 in 640×480, the ratios are 0.32 and 0.48; 0.32 wins, and
            // with the 0.9 factor the drawing ends up 576×288 px.
            double ScaleX = w / gp.GetBounds().Width;
            double ScaleY = h / gp.GetBounds().Height;

            // Profile coordinates grow upward and bitmap rows grow downward, so Y is mirrored
            // here; the translation further down corrects the resulting offset.
            Matrix m = new Matrix(1, 0, 0, -1, gp.GetBounds().Height, 0);
            
            gp.Transform(m);
            
            m = new Matrix();

            m.Scale((float)Math.Min(ScaleX, ScaleY), (float)Math.Min(ScaleX, ScaleY));
            m.Scale(0.9f, 0.9f); //Angepasste größe des Profiles, abhänging von der größe des Bildes!
            gp.Transform(m);

            m = new Matrix();
            // Moves the drawing's top-left corner to a 5% margin, which is 32 px by 24 px in a
            // 640×480 picture.
            m.Translate(gp.GetBounds().X * -1 + w * 0.05f, gp.GetBounds().Y * -1 + h * 0.05f); //Profil innerhalb des Bildes / Abstand

            gp.Transform(m);

            Pen outlinePen = new Pen(Color.Black, 1);
            Graphics g = Graphics.FromImage(bitmap);

            g.DrawPath(outlinePen, gp);

            // The bitmap starts transparent, so it is flattened onto white before being embedded.
            return GetInstance(bitmap, BaseColor.White);
        }

        // The PDF package takes a picture as encoded bytes: drawn on the background colour, passed as PNG
        private static Image GetInstance(System.Drawing.Image image, BaseColor background)
        {
            // The temporary bitmap, graphics and stream are disposed once ToArray has copied the
            // PNG bytes; the image passed in is left to the caller.
            using (Bitmap flat = new Bitmap(image.Width, image.Height))
            using (Graphics g = Graphics.FromImage(flat))
            using (MemoryStream stream = new MemoryStream())
            {
                g.Clear(Color.FromArgb(background.R, background.G, background.B));
                g.DrawImage(image, 0, 0, image.Width, image.Height);
                flat.Save(stream, System.Drawing.Imaging.ImageFormat.Png);
                return Image.GetInstance(stream.ToArray());
            }
        }

        /// <summary>
        /// The value is already a double, so dividing by the integer scale keeps the fraction
        /// before the N format adds separators and two decimals.
        /// </summary>
        private string FormatValue(double value, int scale)
        {
            value = value / scale;

            return value.ToString("N");
        }
    }

    /// <summary>
    /// An iTextSharp page-event handler that draws the logo header as each page starts and the
    /// footer text as each page ends.
    /// </summary>
    class pdfPage : PdfPageEventHelper
    {
        /// <summary>
        /// Write overwrites this default through the footerText setter.
        /// </summary>
        private string _footerText = "Created with ecoline Beta (c) 2011 by Sample Vendor Ltd";
        public string footerText
        {
            get { return _footerText; }
            set { _footerText = value; }
        }
        public iTextSharp.text.Image logo { get; set; }

        /// <summary>
        /// A new gray 8 pt Arial font is built on each access.
        /// </summary>
        protected Font footer
        {
            get
            {
                var gray = new BaseColor(128, 128, 128);
                return FontFactory.GetFont("Arial", 8, Font.NORMAL, gray);
            }
        }

        /// <summary>
        /// The header table is written straight onto the page's direct content, outside the
        /// document flow, which is why the 100 pt top margin is needed.
        /// </summary>
        public override void OnStartPage(PdfWriter writer, Document doc)
        {
            PdfPTable Header = new PdfPTable(1);
            Header.TotalWidth = doc.PageSize.Width;
            if (logo != null)
            {
                // The same logo object is rescaled on every page to fit within 500×45 points.
                logo.ScaleToFit(500, 45);
                PdfPCell p = new PdfPCell(logo);
                p.HorizontalAlignment = Element.ALIGN_RIGHT;
                p.PaddingRight = 20;
                p.Border = 0;
                Header.AddCell(p);
            }
            // Row range 0 to -1 writes all rows, with the table's top edge 10 pt below the page
            // top. When there is no logo, the table has no rows and nothing appears.
            Header.WriteSelectedRows(0, -1, 0, doc.PageSize.Height - 10, writer.DirectContent);
        }

        public override void OnEndPage(PdfWriter writer, Document doc)
        {
            PdfPTable Footer = new PdfPTable(1);
            Footer.TotalWidth = doc.PageSize.Width;
            Footer.HorizontalAlignment = Element.ALIGN_CENTER;
            Paragraph p = new Paragraph(_footerText, footer);

            PdfPCell c = new PdfPCell(p);
            c.Border = 0;
            c.PaddingRight = 10;
            c.HorizontalAlignment = Element.ALIGN_RIGHT;

            Footer.AddCell(c);
            // The footer's top edge is placed 10 pt above the bottom margin, which is 30 pt for
            // the 20 pt margin Write uses.
            Footer.WriteSelectedRows(0, -1, 0, doc.BottomMargin + 10, writer.DirectContent);
        }
    }
}
