// Stand-in for the host's photo and file manager (SyreRa.EDGE.Forms.PhotoManager) as the custom forms call it: attach
// a file to a record through the format's file rows, and the file rows of a record for one file setting.
using System.Data;
using System.Windows.Forms;

namespace SyreRa.EDGE.Forms
{
	public static partial class PhotoManager
	{
		/// <summary>Lets the user pick a file and adds a file row for it to the record.</summary>
		public static void ManagePictures(ref Format format, ref DataRow eddRow, ref DataRow fileInfo)
		{
			IFormatInfoFile files = format.FormatInfo as IFormatInfoFile;
			if (files == null || eddRow == null || fileInfo == null)
				return;
			using (OpenFileDialog dialog = new OpenFileDialog { Title = "Attach file" })
			{
				if (dialog.ShowDialog() != DialogResult.OK)
					return;
				DataRow fileRow = files.AddFileRow(ref eddRow, ref fileInfo);
				fileRow[files.GetColumnFileName()] = dialog.FileName;
			}
		}

		public static DataRow[] GetFileRows(Format format, DataRow eddRow, DataRow fileInfo)
		{
			return GetFileRows(format, eddRow, fileInfo == null ? null : new[] { fileInfo });
		}
	}
}
