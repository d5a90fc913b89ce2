/*
 * Writes the sample project to a temporary PDF and reads it back with iTextSharp to check that
 * each imported area gets a page. Pages 1 to 3 are matched to the first three rows of Areas; the
 * garage wall, the fourth row and in a zone not imported, is expected to get no page.
 */
using System;
using System.IO;
using System.Text;
using GeometryDB;
using iTextSharp.text.pdf;
using Xunit;

namespace EcotechWriter.Tests
{
    // PDF area list (behind the licence check: the test calls what the command runs)
    public class PDFWriterTests
    {
        [Fact]
        public void Write_OnePagePerImportedAreaWithHeaderNameAndNetArea()
        {
            GeometryDataSet geo = TestProject.Create();
            string file = Path.Combine(Path.GetTempPath(), "PDFWriterTests" + Guid.NewGuid().ToString("N") + ".pdf");
            try
            {
                Assert.True(new NorriRio.PDFWriter(AppDomain.CurrentDomain.BaseDirectory, file, new NorriRio.Globals()).Write(geo, true));

                PdfReader reader = new PdfReader(file);
                Assert.Equal(3, reader.NumberOfPages);
                for (int page = 1; page <= 3; page++)
                {
                    GeometryDataSet.AreasRow area = geo.Areas[page - 1];
                    // ISO-8859-1 maps each byte to one char, so the literal strings of the content
                    // stream, the superscript two included, can be searched as text.
                    string text = Encoding.GetEncoding("ISO-8859-1").GetString(reader.GetPageContent(page));
                    Assert.Contains("(" + area.Name + ")", text);
                    // NettoArea is in mm²: the outer wall's 8,320,000 / 1,000,000 = 8.32,
                    // formatted with the current culture's N pattern.
                    Assert.Contains("(Netto: " + (area.NettoArea / 1000000).ToString("N") + " m\u00b2)", text);
                    Assert.Contains(page == 3 ? "(Roof plane)" : "(Wall)", text);
                }
                reader.Close();
            }
            finally { File.Delete(file); }
        }
    }
}
