// Stand-in for the maker's XML helper (LorlaVel.VSFramework.XmlUtility), which the repository does not
// hold: reads an object back from the XML file XmlSerializer wrote.
using System.IO;
using System.Xml.Serialization;

namespace LorlaVel.VSFramework
{
    public static class XmlUtility
    {
        public static T Deserialize<T>(string path)
        {
            using (var stream = File.OpenRead(path))
                return (T)new XmlSerializer(typeof(T)).Deserialize(stream);
        }
    }
}
