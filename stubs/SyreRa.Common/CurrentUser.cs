// Stand-in for the host's user settings (SyreRa.Common.CurrentUser): key/value settings kept in settings.xml.
using System;
using System.IO;
using System.Linq;
using System.Xml.Linq;

namespace SyreRa.Common
{
	public partial class CurrentUser
	{
		private readonly string _path;
		private readonly XDocument _doc;

		private CurrentUser(string path)
		{
			_path = path;
			_doc = File.Exists(path) ? XDocument.Load(path) : new XDocument(new XElement("settings"));
		}

		public static CurrentUser GetCurrentUser()
		{
			return GetCurrentUser(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "settings.xml"));
		}

		public static CurrentUser GetCurrentUser(string path)
		{
			try
			{
				return new CurrentUser(path);
			}
			catch (Exception)
			{
				return null;
			}
		}

		private XElement Find(string key)
		{
			return _doc.Root.Elements("setting").FirstOrDefault(e => (string)e.Attribute("key") == key);
		}

		public string GetValue(string key, string defaultValue)
		{
			XElement e = Find(key);
			return e == null ? defaultValue : (string)e.Attribute("value");
		}

		public void SetValue(string key, string value)
		{
			XElement e = Find(key);
			if (e == null)
				_doc.Root.Add(e = new XElement("setting", new XAttribute("key", key)));
			if (value == null)
				e.Remove();
			else
				e.SetAttributeValue("value", value);
			_doc.Save(_path);
		}
	}
}
