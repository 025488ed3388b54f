/*
 * Static helpers that turn objects into XML files, binary streams or Base64 text and back. The XML
 * pair uses XmlSerializer, which works from the object's runtime type and its public members. The
 * stream and text pairs use BinaryFormatter, which needs [Serializable] types. The private
 * constructor means the class is used only through these static methods.
 */
using System;
using System.IO;
using System.Runtime.Serialization.Formatters.Binary;
using System.Xml.Serialization;

namespace JALVETOR.Indolence
{
    public class AppObject
    {
        private AppObject() { }

        public static void WriteToXML(string filename, object obj)
        {
            // The serializer is built from obj.GetType(), so a null obj throws here. A reader must
            // pass that same type to ReadFromXML.
            XmlSerializer xmlWriter = new XmlSerializer(obj.GetType());

            System.IO.TextWriter tw = new StreamWriter(filename);
            xmlWriter.Serialize(tw, obj);
            tw.Close();
        }

        public static object ReadFromXML(string filename, Type objType)
        {
            object obj = null;
            // A missing file gives null instead of an exception. The catch below also covers the
            // file vanishing between this check and the open. Malformed XML still throws from
            // Deserialize.
            if (File.Exists(filename) == false)
                return null;

            XmlSerializer xmlReader = new XmlSerializer(objType);

            FileStream fs = null;

            try
            {
                fs = new FileStream(filename, FileMode.Open);
                System.Xml.XmlTextReader xmlRead = new System.Xml.XmlTextReader(fs);
                // With no resolver, the reader does not fetch external DTDs or entities that the
                // file refers to.
                xmlRead.XmlResolver = null;
                obj = xmlReader.Deserialize(xmlRead);
            }
            catch (FileNotFoundException)
            {
            }
            finally
            {
                if (fs != null)
                    fs.Close();
            }

            return obj;
        }

        public static void WriteToStream(Stream stream, object obj)
        {
            BinaryFormatter serializer = new BinaryFormatter();
            serializer.Serialize(stream, obj);
        }

        public static object ReadFromStream(Stream stream)
        {
            BinaryFormatter deserializer = new BinaryFormatter();
            return deserializer.Deserialize(stream);
        }

        public static string WriteToText(object obj)
        {
            MemoryStream ms = new MemoryStream();
            BinaryFormatter serializer = new BinaryFormatter();
            serializer.Serialize(ms, obj);
            // MemoryStream.ToArray still returns the written bytes after Close, so the Base64
            // string below holds the whole serialized object.
            ms.Close();

            return Convert.ToBase64String(ms.ToArray());
        }

        public static object ReadFromText(string text)
        {
            // Convert.FromBase64String throws FormatException if the text is not valid Base64.
            // Input should therefore come from WriteToText.
            MemoryStream ms = new MemoryStream(Convert.FromBase64String(text));
            BinaryFormatter deserializer = new BinaryFormatter();
            return deserializer.Deserialize(ms);
        }
    }
}
