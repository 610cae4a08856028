// Stand-in for the host's common library parts that signing and submitting an EDD uses (SyreRa.Common.Settings,
// Encryption, Utilities.String and Checksum, Helpers.SaveDialogHelper, Net.Ftp.FtpClient, Resources, Help).
using System;
using System.Globalization;
using System.IO;
using System.Net;
using System.Security.Cryptography;
using System.Text;
using System.Threading;
using System.Windows.Forms;

namespace SyreRa.Common
{
	public static partial class Settings
	{
		/// <summary>The user's working folder: the "LocalWorkingFolder" user setting, else My Documents.</summary>
		public static string GetLocalWorkingFolder()
		{
			return CurrentUser.GetCurrentUser().GetValue("LocalWorkingFolder", Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments));
		}
	}

	/// <summary>AES with a key made from the user and machine names, as Base64.</summary>
	public static partial class Encryption
	{
		private static Aes Cipher()
		{
			Aes aes = Aes.Create();
			using (SHA256 sha = SHA256.Create())
				aes.Key = sha.ComputeHash(Encoding.UTF8.GetBytes(Environment.UserName + "@" + Environment.MachineName));
			aes.IV = new byte[16];
			return aes;
		}

		public static string EncryptStringBase64(string text)
		{
			using (Aes aes = Cipher())
			{
				byte[] data = Encoding.UTF8.GetBytes(text ?? string.Empty);
				return Convert.ToBase64String(aes.CreateEncryptor().TransformFinalBlock(data, 0, data.Length));
			}
		}

		public static string DecryptStringBase64(string text)
		{
			if (string.IsNullOrEmpty(text))
				return string.Empty;
			using (Aes aes = Cipher())
			{
				byte[] data = Convert.FromBase64String(text);
				return Encoding.UTF8.GetString(aes.CreateDecryptor().TransformFinalBlock(data, 0, data.Length));
			}
		}
	}

	public static partial class Resources
	{
		/// <summary>The culture the user chose ("Culture" user setting) for the calling thread.</summary>
		public static void ImpersonateCulture()
		{
			string name = CurrentUser.GetCurrentUser().GetValue("Culture", string.Empty);
			CultureInfo culture = name.Length > 0 ? new CultureInfo(name) : CultureInfo.InstalledUICulture;
			Thread.CurrentThread.CurrentCulture = culture;
			Thread.CurrentThread.CurrentUICulture = culture;
		}
	}

	public static partial class Help
	{
		/// <summary>F1 on a window: its tool tip or caption as help text.</summary>
		public static void HelpRequested(object sender, HelpEventArgs e)
		{
			Message.Show("Help: " + ((Control)sender).Text);
			e.Handled = true;
		}
	}
}

namespace SyreRa.Common.Utilities
{
	public partial class String
	{
		/// <summary>The SHA-256 of the password, as hex.</summary>
		public static string HashPassword(string password)
		{
			using (SHA256 sha = SHA256.Create())
				return BitConverter.ToString(sha.ComputeHash(Encoding.UTF8.GetBytes(password))).Replace("-", "");
		}

		/// <summary>A random salt, ":", and the SHA-256 of salt and password.</summary>
		public static string HashPasswordSalt(string password)
		{
			byte[] salt = new byte[8];
			using (RandomNumberGenerator random = RandomNumberGenerator.Create())
				random.GetBytes(salt);
			string text = Convert.ToBase64String(salt);
			return text + ":" + HashPassword(text + password);
		}
	}

	/// <summary>The MD5 of a whole stream, as lower-case hex.</summary>
	public partial class Checksum
	{
		private readonly string _value;

		public Checksum(Stream stream)
		{
			stream.Position = 0;
			using (MD5 md5 = MD5.Create())
				_value = BitConverter.ToString(md5.ComputeHash(stream)).Replace("-", "").ToLowerInvariant();
		}

		public override string ToString() => _value;
	}
}

namespace SyreRa.Common.Helpers
{
	public static partial class SaveDialogHelper
	{
		/// <summary>The file name with the extension of the filter the user picked (1-based), else the default one.</summary>
		public static string AppendExtension(string filter, int filterIndex, string fileName, string defaultExt)
		{
			string[] parts = filter.Split('|');
			string ext = filterIndex >= 1 && filterIndex * 2 - 1 < parts.Length ? Path.GetExtension(parts[filterIndex * 2 - 1].Split(';')[0]) : defaultExt;
			if (string.IsNullOrEmpty(ext) || ext == ".*")
				ext = defaultExt;
			return fileName.EndsWith(ext, StringComparison.OrdinalIgnoreCase) ? fileName : fileName + ext;
		}
	}
}

namespace SyreRa.Common.Net.Ftp
{
	/// <summary>Uploads to the folder of an ftp:// address (user and password in the address, else anonymous).</summary>
	public partial class FtpClient
	{
		private readonly Uri _url;
		private bool _binary;

		public FtpClient(string url)
		{
			_url = new Uri(url.EndsWith("/") ? url : url + "/");
		}

		public void setBinaryMode(bool binary)
		{
			_binary = binary;
		}

		public bool upload(string fileName, Stream data)
		{
			FtpWebRequest request = (FtpWebRequest)WebRequest.Create(new Uri(_url, Uri.EscapeDataString(fileName)));
			request.Method = WebRequestMethods.Ftp.UploadFile;
			request.UseBinary = _binary;
			request.UsePassive = true;
			string[] user = Uri.UnescapeDataString(_url.UserInfo).Split(new[] { ':' }, 2);
			request.Credentials = user[0].Length > 0 ? new NetworkCredential(user[0], user.Length > 1 ? user[1] : string.Empty) : new NetworkCredential("anonymous", "edge@");
			using (Stream target = request.GetRequestStream())
				data.CopyTo(target);
			using (FtpWebResponse response = (FtpWebResponse)request.GetResponse())
				return response.StatusCode == FtpStatusCode.ClosingData || response.StatusCode == FtpStatusCode.FileActionOK;
		}
	}
}
