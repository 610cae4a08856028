// Stand-in for the data engine's signed EDD package (SyreRa.EDP.EddFormatDefinition.SignAndSave): a zip holding the
// EDD tables as DataSet XML (<schema id>.xml) and signature.xml. The signature is this stand-in's own scheme: the
// HMAC-SHA256 of the EDD XML and the signer's name, keyed by the password hash the caller gives.
using System;
using System.Data;
using System.IO;
using System.IO.Compression;
using System.Security.Cryptography;
using System.Text;
using System.Xml.Linq;

namespace SyreRa.EDP
{
	public partial class EddFormatDefinition
	{
		public bool SignAndSave(string fileName, string user, string hash, string dateFormat, string timeFormat)
		{
			try
			{
				using (FileStream file = File.Create(fileName))
					return SignAndSave(file, user, hash, dateFormat, timeFormat);
			}
			catch (IOException)
			{
				return false;
			}
		}

		public bool SignAndSave(Stream stream, string user, string hash, string dateFormat, string timeFormat)
		{
			string name = (Schema?.Id ?? DataSetName) + ".xml";
			MemoryStream data = new MemoryStream();
			WriteXml(data, XmlWriteMode.IgnoreSchema);
			byte[] bytes = data.ToArray();
			string format = string.IsNullOrEmpty(dateFormat) ? "yyyy-MM-dd HH:mm:ss" : (dateFormat + " " + timeFormat).Trim();
			string signature;
			using (HMACSHA256 hmac = new HMACSHA256(Encoding.UTF8.GetBytes(hash)))
				signature = Convert.ToBase64String(hmac.ComputeHash(Combine(bytes, Encoding.UTF8.GetBytes(user))));
			XElement signed = new XElement("signature", new XAttribute("user", user), new XAttribute("date", DateTime.Now.ToString(format)),
				new XAttribute("data", name), new XAttribute("method", "HMACSHA256"), new XElement("hash", hash), new XElement("value", signature));
			using (ZipArchive zip = new ZipArchive(stream, ZipArchiveMode.Create, true))
			{
				using (Stream entry = zip.CreateEntry(name).Open())
					entry.Write(bytes, 0, bytes.Length);
				using (Stream entry = zip.CreateEntry("signature.xml").Open())
					signed.Save(entry);
			}
			return true;
		}

		private static byte[] Combine(byte[] first, byte[] second)
		{
			byte[] all = new byte[first.Length + second.Length];
			first.CopyTo(all, 0);
			second.CopyTo(all, first.Length);
			return all;
		}
	}

	public partial class EddCustomHandler
	{
		public virtual SyreRa.enterprise.syrera.com.edpSubmit CreateEDPSubmit(string url)
		{
			return new SyreRa.enterprise.syrera.com.edpSubmit { Url = url };
		}
	}
}

namespace SyreRa.enterprise.syrera.com
{
	/// <summary>Stand-in for the EDD submit web service proxy: SOAP 1.1 calls posted to Url (namespace urn:edpSubmit).</summary>
	public partial class edpSubmit
	{
		private static readonly XNamespace Soap = "http://schemas.xmlsoap.org/soap/envelope/";
		private static readonly XNamespace Service = "urn:edpSubmit";

		public string Url { get; set; }

		public System.Net.ICredentials Credentials { get; set; }

		public string authenticateUser(string userName, string password)
		{
			return Invoke("authenticateUser", new XElement(Service + "userName", userName), new XElement(Service + "password", password));
		}

		public void sendBytes(string token, int offset, int count, byte[] buffer)
		{
			Invoke("sendBytes", new XElement(Service + "token", token), new XElement(Service + "offset", offset), new XElement(Service + "count", count), new XElement(Service + "buffer", Convert.ToBase64String(buffer)));
		}

		public string sendBytesFinal(string token, string fileName, string checksum)
		{
			return Invoke("sendBytesFinal", new XElement(Service + "token", token), new XElement(Service + "fileName", fileName), new XElement(Service + "checksum", checksum));
		}

		private string Invoke(string method, params XElement[] arguments)
		{
			System.Net.HttpWebRequest request = (System.Net.HttpWebRequest)System.Net.WebRequest.Create(Url);
			request.Method = "POST";
			request.ContentType = "text/xml; charset=utf-8";
			request.Headers["SOAPAction"] = "\"urn:edpSubmit/" + method + "\"";
			request.Credentials = Credentials;
			byte[] body = Encoding.UTF8.GetBytes(new XElement(Soap + "Envelope", new XElement(Soap + "Body", new XElement(Service + method, arguments))).ToString(SaveOptions.DisableFormatting));
			using (Stream requestStream = request.GetRequestStream())
				requestStream.Write(body, 0, body.Length);
			XDocument answer;
			try
			{
				using (System.Net.WebResponse response = request.GetResponse())
					answer = XDocument.Load(response.GetResponseStream());
			}
			catch (System.Net.WebException ex) when (ex.Response != null)
			{
				using (ex.Response)
					answer = XDocument.Load(ex.Response.GetResponseStream());
			}
			XElement fault = answer.Root.Element(Soap + "Body").Element(Soap + "Fault");
			if (fault != null)
				throw new InvalidOperationException((string)fault.Element("faultstring"));
			return (string)answer.Root.Element(Soap + "Body").Element(Service + method + "Response")?.Element(Service + method + "Result") ?? string.Empty;
		}
	}
}
