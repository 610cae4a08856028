namespace SyreRa.EDGE
{
    /// <summary>
    /// The print document the safety form drops on its form: the shared EDGE print document, so the form can be
    /// previewed and turned into snapshot streams.
    /// </summary>
    public class ucEDGEPrintDocument : SyreRa.EDGE.Extra.Controls.EDGEPrintDocument
    {
    }
}
