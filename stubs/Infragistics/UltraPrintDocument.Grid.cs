// Stand-in for the Infragistics print document (Infragistics.Win.Printing.UltraPrintDocument): a plain System.Drawing.Printing.PrintDocument.
using System.Drawing.Printing;

namespace Infragistics.Win.Printing
{
	public partial class UltraPrintDocument : PrintDocument
	{
	}
}
