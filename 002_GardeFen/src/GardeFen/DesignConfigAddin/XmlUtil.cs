/*
 * Writes an object to an indented UTF-8 XML file with XmlSerializer and reads it back as the same
 * type.
 */
using System.IO;
using System.Text;
using System.Xml;
using System.Xml.Serialization;

namespace GardeFen.DesignConfigAddin
{
	static class XmlUtil
	{
		public static void Serialize<T>(T value, string XmlFile)
		{
			// A null value returns before File.Create runs, leaving any existing file untouched.
			if (value == null) return;
			var serializer = new XmlSerializer(typeof(T));
			using (var fs = File.Create(XmlFile))
			{
				using (var writer = XmlWriter.Create(fs, new XmlWriterSettings { Indent = true, Encoding = Encoding.UTF8 }))
				{
					serializer.Serialize(writer, value);
				}
				fs.Flush();
			}
		}
		public static T DeSerialize<T> (string XmlFile)
		{
			using (FileStream fs = File.OpenRead(XmlFile))
			{
				var serializer = new XmlSerializer(typeof(T));
				return (T)serializer.Deserialize(fs);
			}
		}
	}
}
