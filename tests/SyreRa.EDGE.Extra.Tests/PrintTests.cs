/*
 * Renders a 700 by 1800 white panel of six text boxes into a PDF through
 * EDGEPrintDocument.GenerateStream, then checks the file name carried in the stream's Tag and the
 * PDF page count for three pairs of vertical and horizontal presentation.
 */
using System.Drawing;
using System.Windows.Forms;
using NUnit.Framework;
using PdfSharp.Pdf.IO;
using SyreRa.EDGE.Extra.Controls;
using SyreRa.EDGE.Extra.Helpers;

namespace SyreRa.EDGE.Extra.Tests
{
	[TestFixture]
	public class PrintTests
	{
		[TestCase(EDGEPrintDocument.VerticalPresentation.PageAsNecessary, EDGEPrintDocument.HorazontalPresentation.Center, 3)]
		[TestCase(EDGEPrintDocument.VerticalPresentation.Top, EDGEPrintDocument.HorazontalPresentation.FitToWidth, 2)]
		[TestCase(EDGEPrintDocument.VerticalPresentation.FitToHeight, EDGEPrintDocument.HorazontalPresentation.Best_fit, 1)]
		public void GenerateStreamGivesPdfPages(EDGEPrintDocument.VerticalPresentation vertical, EDGEPrintDocument.HorazontalPresentation horizontal, int pages)
		{
			var panel = new Panel { Size = new Size(700, 1800), BackColor = Color.White };
			for (int i = 0; i < 6; i++)
			{
				// Boxes start at y = 10, 310 and so on up to 1510 and are 250 high, so the last
				// one ends at 1760, near the panel's bottom.
				panel.Controls.Add(new TextBox { Location = new Point(10, 10 + i * 300), Size = new Size(200, 250), Multiline = true, Text = "Box " + i });
			}
			var document = new EDGEPrintDocument { Control = panel, VerticalPresentationValue = vertical, HorazontalPresentationValue = horizontal };

			TagMemoryStream stream = EDGEPrintDocument.GenerateStream(document, EDGEPrintDocument.ImageFileType.JPG, "Well: W/1");
			stream.Position = 0;

			// The title's ':' and '/' each come back as '_', with '.pdf' added.
			Assert.AreEqual("Well_ W_1.pdf", stream.Tag);
			Assert.AreEqual(pages, PdfReader.Open(stream, PdfDocumentOpenMode.Import).PageCount);
		}
	}
}
