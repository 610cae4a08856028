/*
 * Prints a Windows Forms control by capturing it to a bitmap and drawing slices of that bitmap
 * into the page margins, either through the print events or into a PdfSharp document. Both paths
 * call EDGEPrintDocument_PrintBitmap, which captures the control and scales it by the two
 * presentation settings. For tall output it also cuts one page's slice starting at
 * _currentPosition and then advances that field. Each run must begin with the BeginPrint handler
 * so _currentPosition is back at zero; GeneratePDF calls it itself. Page breaks can be moved up to
 * a row that no child control covers.
 */
using System;
using System.Drawing;
using System.Drawing.Printing;
using SyreRa.EDGE.Extra.Helpers;
using Infragistics.Win.Printing;
using System.Collections.Generic;
using System.Windows.Forms;
using System.IO;
using System.ComponentModel;

namespace SyreRa.EDGE.Extra.Controls
{
    public class EDGEPrintDocument : UltraPrintDocument
    {
        /// <summary>
        /// Several names share a value, so only MultiPage and SinglePage are distinct, and a
        /// comparison against an alias matches the value it names.
        /// </summary>
        public enum VerticalPresentation
        {
            MultiPage,
            SinglePage,
            Top = MultiPage,
            TopPageAlignment = MultiPage,
            PageAsNecessary = MultiPage,
            Straight = MultiPage,
            FitToHeight = SinglePage,
            PageHeight = SinglePage,
            DrawOnFirstPage = SinglePage
        }

        /// <summary>
        /// Only Standard, ShrinkStretch and ShrinkOnly are distinct values; every other name is an
        /// alias of one of them.
        /// </summary>
        public enum HorazontalPresentation
        {
            Standard,
            ShrinkStretch,
            ShrinkOnly,
            Center = Standard,
            AsIs = Standard,
            RightPageAlignment = Standard,
            DrawOnFirstPage = Standard,
            FitToWidth = ShrinkStretch,
            PageWidth = ShrinkStretch,
            Fitted = ShrinkStretch,
            Best_fit = ShrinkOnly
        }

        public enum ImageFileType
        {
            JPG,
            PDF
        }


        /// <summary>
        /// The control that is captured and printed; when null, no bitmap is produced and PrintPage
        /// draws nothing.
        /// </summary>
        public Control Control { get; set; }
        public VerticalPresentation VerticalPresentationValue { get; set; }
        public HorazontalPresentation HorazontalPresentationValue { get; set; }
        /// <summary>
        /// When true, a GroupBox or Panel hit during the page-break search counts as empty space
        /// unless one of its own children lies under the tested point.
        /// </summary>
        public bool IgnorePanels { get; set; }
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public List<Control> IgnoreControlList { get; set; }
        /// <summary>
        /// When true, page breaks stay at the full slice height and are not moved up to a row free
        /// of controls.
        /// </summary>
        public bool PageBreakOnControl { get; set; }        
        /// <summary>
        /// Bitmap row where the next page's slice starts, advanced after each page that leaves more
        /// to print.
        /// </summary>
        private int _currentPosition;
        /// <summary>
        /// These controls are raised to the front only while the bitmap is captured, and are sent
        /// to the back again afterwards.
        /// </summary>
        private List<Control> _behindControls = new List<Control>();

        public EDGEPrintDocument()
            : base()
        {
            this.BeginPrint += EDGEPrintDocument_BeginPrint;
            this.PrintPage += EDGEPrintDocument_PrintPage;
            this.IgnoreControlList = new List<Control>();
            this.IgnorePanels = false;
            this.PageBreakOnControl = false;
        }

        private void EDGEPrintDocument_BeginPrint(object sender, System.Drawing.Printing.PrintEventArgs e)
        {
            // Resets pagination so a new run starts again at the control's top row.
            _currentPosition = 0;
        }

        private void EDGEPrintDocument_PrintPage(object sender, System.Drawing.Printing.PrintPageEventArgs e)
        {
            Rectangle destinationRect;
            Rectangle sourceRect;
            // PrintBitmap also sets e.HasMorePages, which makes the print system raise PrintPage
            // again for the next slice.
            Bitmap bmp = EDGEPrintDocument_PrintBitmap(sender, e, out destinationRect, out sourceRect);

            if (bmp != null)
            {
                // Draws only the sourceRect slice of the capture, scaled into destinationRect.
                e.Graphics.DrawImage(bmp, destinationRect, sourceRect, GraphicsUnit.Pixel);
            }
        }

        /// <summary>
        /// Captures the whole control on every call, then picks the slice for the current page and
        /// the scaled rectangle it occupies inside the margins, updating _currentPosition and
        /// HasMorePages on the way.
        /// </summary>
        private Bitmap EDGEPrintDocument_PrintBitmap(object sender, System.Drawing.Printing.PrintPageEventArgs eventArgs, out Rectangle destinationBounds, out Rectangle sourceBounds)
        {
            Bitmap ctrlImg = null;
            sourceBounds = new Rectangle();
            destinationBounds = new Rectangle();

            if (Control != null)
            {
                sourceBounds = new Rectangle(0, 0, Control.Width, Control.Height);
                destinationBounds = new Rectangle(0, 0, Control.Width, Control.Height);
                ctrlImg = new Bitmap(Control.Width, Control.Height);

                foreach (Control ctrl in _behindControls)
                {
                    ctrl.BringToFront();
                }
                Control.DrawToBitmap(ctrlImg, sourceBounds);
                // Type.GetType("Mono.Runtime") is non-null only when running on Mono, where the
                // children are drawn separately.
                if (Type.GetType("Mono.Runtime") != null)
                {
                    DrawChildrenToBitmap(Control, ctrlImg, Point.Empty);
                }
                foreach (Control ctrl in _behindControls)
                {
                    ctrl.SendToBack();
                }

                // Doubles keep the scale factors fractional until the final casts to int.
                double height = destinationBounds.Height;
                double width = destinationBounds.Width;
                // Scaled height cut from the bottom of the page when the page break is moved up.
                int offset = 0;

                // Single page: scale to fit the margin height, then optionally by width. ShrinkOnly
                // applies the width step only when the scaled width still exceeds the margin, while
                // ShrinkStretch applies it only when the control is wider than the margin.
                if (VerticalPresentationValue == VerticalPresentation.SinglePage && destinationBounds.Height > eventArgs.MarginBounds.Height )
                {
                    // Example: a control 1000 wide and 2000 high with a 700 by 1000 margin gives
                    // ratio 0.5, so 500 by 1000. ShrinkOnly leaves that as it is, since 500 is not
                    // above 700. ShrinkStretch applies a second factor of 1.4 because 1000 exceeds
                    // 700, giving 700 by 1400.
                    double ratio = eventArgs.MarginBounds.Height / height;
                    height *= ratio;
                    width *= ratio;

                    if (destinationBounds.Width > eventArgs.MarginBounds.Width && HorazontalPresentationValue == HorazontalPresentation.ShrinkStretch || width > eventArgs.MarginBounds.Width && HorazontalPresentationValue == HorazontalPresentation.ShrinkOnly)
                    {
                        ratio = eventArgs.MarginBounds.Width / width;
                        height *= ratio;
                        width *= ratio;
                    }
                }
                else
                {
                    // Reached for MultiPage, or for SinglePage when the control already fits the
                    // margin height; here only width drives the scale, and a result taller than
                    // the margin is split across pages.
                    double ratio = 1;

                    // ShrinkStretch scales any width to exactly the margin width, both up and
                    // down, while ShrinkOnly only scales down; for example, a 400-wide control
                    // with an 800 margin under ShrinkStretch gets ratio 2, which also doubles its
                    // height.
                    if (destinationBounds.Width != eventArgs.MarginBounds.Width && HorazontalPresentationValue == HorazontalPresentation.ShrinkStretch || destinationBounds.Width > eventArgs.MarginBounds.Width && HorazontalPresentationValue == HorazontalPresentation.ShrinkOnly)
                    {
                        ratio = eventArgs.MarginBounds.Width / width;
                        height *= ratio;
                        width *= ratio;
                    }

                    if (height > eventArgs.MarginBounds.Height)
                    {
                        height = eventArgs.MarginBounds.Height;

                        sourceBounds.Y = _currentPosition;
                        // The slice height in bitmap rows is one margin height divided by ratio,
                        // so ratio 2 with a 1000 margin takes 500 rows per page.
                        sourceBounds.Height = (int)(eventArgs.MarginBounds.Height / ratio);
                        // The last slice leaves HasMorePages false and so ends the run; with ratio
                        // 1, a 1000 margin and a 2500-row control, the slices start at rows 0,
                        // 1000 and 2000.
                        if (sourceBounds.Height+_currentPosition < ctrlImg.Height)
                        {
                            _currentPosition += sourceBounds.Height;
                            eventArgs.HasMorePages = true;
                        }

                        if (!PageBreakOnControl && eventArgs.HasMorePages)
                        {
                            // The search window runs from the new break back up to the start of
                            // this slice.
                            int moveUp = _currentPosition - sourceBounds.Height;
                            bool gotFree = true;
                            int newTest;
                            // Walks rows upward while each tested row hits a control. The loop's
                            // decrement runs once more after the first free row, so newTest ends
                            // one row above it. If no free row is found, newTest ends below moveUp
                            // and the break stays where it was.
                            for (newTest = _currentPosition; newTest >= moveUp && gotFree; newTest--)
                            {
                                gotFree = false;
                                for (int i = sourceBounds.X; i < sourceBounds.Width; i++)
                                {
                                    Control fCtrl = Control.GetChildAtPoint(new Point(i, newTest));
                                    if (fCtrl != null)
                                    {
                                        // gotFree is set true when a control is found, which keeps
                                        // the row scan going upward.
                                        if (IgnorePanels && (fCtrl is System.Windows.Forms.GroupBox || fCtrl is System.Windows.Forms.Panel) || IgnoreControlList.Contains(fCtrl))
                                        {
                                            // The point is shifted into the container's own
                                            // coordinates by subtracting its Bounds location, so
                                            // only a child of the container marks the row as
                                            // taken.
                                            fCtrl = fCtrl.GetChildAtPoint(new Point(i - fCtrl.Bounds.X, newTest - fCtrl.Bounds.Y));
                                            if (fCtrl != null)
                                            {
                                                gotFree = true;
                                                break;
                                            }
                                        }
                                        else
                                        {
                                            gotFree = true;
                                            break;
                                        }
                                    }
                                }                            
                            }

                            // Shortens this slice to end at newTest, converts the removed rows
                            // into page units for offset, and makes the next page start there.
                            if (newTest > moveUp)
                            {
                                sourceBounds.Height -= (_currentPosition - newTest);
                                offset = (int)((_currentPosition - newTest) * ratio);
                                _currentPosition = newTest;
                            }
                        }
                    }
                }

                destinationBounds.Width = (int)width;
                // Subtracting offset keeps the shortened slice at the same scale instead of
                // stretching it to the full margin height.
                destinationBounds.Height = (int)height - offset;
                // The output is always placed at the top-left corner of the margins.
                destinationBounds.X = eventArgs.MarginBounds.X;
                destinationBounds.Y = eventArgs.MarginBounds.Y;
            }

            return ctrlImg;
        }

        /// <summary>
        /// Mono's DrawToBitmap draws only the control itself, so its visible children are drawn
        /// over it, back to front.
        /// </summary>
        private static void DrawChildrenToBitmap(Control parent, Bitmap bitmap, Point offset)
        {
            for (int i = parent.Controls.Count - 1; i >= 0; i--)
            {
                Control child = parent.Controls[i];
                // Hidden controls and controls with zero size are skipped together with their
                // whole subtree.
                if (child.Visible && child.Width > 0 && child.Height > 0)
                {
                    Rectangle bounds = new Rectangle(offset.X + child.Left, offset.Y + child.Top, child.Width, child.Height);
                    child.DrawToBitmap(bitmap, bounds);
                    // Passing bounds.Location down places each grandchild relative to its parent's
                    // position in the bitmap.
                    DrawChildrenToBitmap(child, bitmap, bounds.Location);
                }
            }
        }

        /// <summary>
        /// Renders every page into a PDF and returns it in a TagMemoryStream whose Tag holds the
        /// given file name.
        /// </summary>
        private TagMemoryStream ReturnPDFStream(string fileName)
        {
            TagMemoryStream returnStream = new TagMemoryStream();
            returnStream.Tag = fileName;
            // Passing false keeps the stream open after saving so the caller can still read it.
            GeneratePDF().Save(returnStream,false);

            return returnStream;
        }

        private PdfSharp.Pdf.PdfDocument GeneratePDF()
        {
            // Resets _currentPosition just as a print run would, so each PDF starts from the
            // control's top.
            EDGEPrintDocument_BeginPrint(this, new PrintEventArgs());

            PdfSharp.Pdf.PdfDocument doc = new PdfSharp.Pdf.PdfDocument();
            PrintPageEventArgs e;

            do
            {
                PdfSharp.Pdf.PdfPage page = new PdfSharp.Pdf.PdfPage();
                doc.AddPage(page);

                // Page bounds come from the new page's size in points with 50 added to the width,
                // and a 60-point margin on each side.
                int width = (int)page.Width + 50;
                int height = (int)page.Height;
                Rectangle marginBounds = new Rectangle(60, 60, width - (60*2), height - (60 * 2));
                Rectangle pageBounds = new Rectangle(0, 0, width, height);
                // Graphics is null here because PrintBitmap only reads MarginBounds and
                // HasMorePages from these arguments.
                e = new PrintPageEventArgs(null, marginBounds, pageBounds, this.DefaultPageSettings);

                using (PdfSharp.Drawing.XGraphics gfx = PdfSharp.Drawing.XGraphics.FromPdfPage(page))
                {
                    Rectangle destinationRect;
                    Rectangle sourceRect;
                    // Requires Control to be set, because the slice is copied from the bitmap
                    // returned here.
                    Bitmap bmp = EDGEPrintDocument_PrintBitmap(this, e, out destinationRect, out sourceRect);
                    // Copies only the current slice into its own bitmap, so each PDF page holds
                    // just that page's pixels.
                    Bitmap workImg = new Bitmap(sourceRect.Width, sourceRect.Height);
                    Rectangle newSourceRect = new Rectangle(0, 0, sourceRect.Width, sourceRect.Height);
                    using (Graphics newGraphics = Graphics.FromImage(workImg))
                    {
                        newGraphics.DrawImage(bmp, newSourceRect, sourceRect, GraphicsUnit.Pixel);
                    }
                    // The slice is converted to PNG in memory because XImage is loaded from a
                    // stream.
                    MemoryStream png = new MemoryStream();
                    workImg.Save(png, System.Drawing.Imaging.ImageFormat.Png);
                    PdfSharp.Drawing.XImage img = PdfSharp.Drawing.XImage.FromStream(png);
                    gfx.DrawImage(img, new PdfSharp.Drawing.XRect(destinationRect.X, destinationRect.Y, destinationRect.Width, destinationRect.Height), new PdfSharp.Drawing.XRect(0, 0, newSourceRect.Width, newSourceRect.Height), PdfSharp.Drawing.XGraphicsUnit.Point);
                }
                

            } while (e.HasMorePages);

            return doc;
        }

        /// <summary>
        /// Registers a control to be raised during capture; clearList empties the list first, and a
        /// control already in the list is not added again.
        /// </summary>
        public void AddBehindControl(Control behindControl, bool clearList = false)
        {
            if (clearList)
            {
                _behindControls.Clear();
            }
            if (!_behindControls.Contains(behindControl))
            {
                _behindControls.Add(behindControl);
            }

        }

        #region Static Methods
        public static TagMemoryStream GenerateStream(EDGEPrintDocument edgePrintDocument, ImageFileType imageFileType, string name)
        {
            // The name is made safe with '_' as the replacement character, given a .pdf extension,
            // and becomes the stream's Tag; the output is a PDF for either ImageFileType.
            string fname = System.IO.Path.ChangeExtension(FileHelpers.SafeFileString(name, '_'), "pdf");
                       
            return edgePrintDocument.ReturnPDFStream(fname);
        }
        #endregion Static Methods
    }
}
