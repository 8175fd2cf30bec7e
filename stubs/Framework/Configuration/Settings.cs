// Stand-in for the maker's settings base (LorlaVel.VSFramework.Base.Configuration.Settings and
// NonPersistConfigurationAttribute), which the repository does not hold. Values are kept per level
// (Global, Machine, User/CurrentUser) in one XML store per level and settings class, under the folder
// named by LORLAVEL_SETTINGS_DIR (default: CommonApplicationData\lorlaVel).
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Xml;
using System.Xml.Linq;
using System.Xml.Serialization;

namespace LorlaVel.VSFramework.Base.Configuration
{
    /// <summary>Marks a property whose value is kept in memory only and never saved.</summary>
    [AttributeUsage(AttributeTargets.Property)]
    public class NonPersistConfigurationAttribute : Attribute
    {
    }

    /// <summary>
    /// Keeps settings values in a dictionary under a lock and stores them as one XML file per level
    /// and settings class, in a folder taken from LORLAVEL_SETTINGS_DIR or else
    /// CommonApplicationData, where User and CurrentUser share a folder named after the current
    /// user. Save writes every value with its assembly-qualified type name through XmlSerializer,
    /// writes null values without a type, skips keys named like a [NonPersistConfiguration]
    /// property, and replaces the file by way of a .tmp file. Load clears the dictionary and
    /// rebuilds it from that file, so GetValue returns stored values only after Load has run.
    /// </summary>
    public abstract class Settings
    {
        /// <summary>Where a settings object keeps its values. User and CurrentUser are the same store.</summary>
        public enum Level
        {
            Global,
            Machine,
            User,
            CurrentUser
        }

        private readonly Level _level;
        private readonly Dictionary<string, object> _values = new Dictionary<string, object>();
        private readonly object _sync = new object();

        protected Settings(Level level)
        {
            _level = level;
        }

        /// <summary>The settings folder: LORLAVEL_SETTINGS_DIR, else CommonApplicationData\lorlaVel.</summary>
        private static string StoreFolder
        {
            get
            {
                string dir = Environment.GetEnvironmentVariable("LORLAVEL_SETTINGS_DIR");
                if (string.IsNullOrEmpty(dir))
                    dir = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "lorlaVel");
                return dir;
            }
        }

        private string StorePath
        {
            get
            {
                string folder;
                switch (_level)
                {
                    case Level.User:
                    case Level.CurrentUser:
                        folder = Path.Combine(StoreFolder, "User", Environment.UserName);
                        break;
                    default:
                        folder = Path.Combine(StoreFolder, _level.ToString());
                        break;
                }
                return Path.Combine(folder, GetType().FullName + ".xml");
            }
        }

        protected object GetValue(string key, object defaultValue)
        {
            lock (_sync)
            {
                object value;
                return _values.TryGetValue(key, out value) ? value : defaultValue;
            }
        }

        protected void SetValue(string key, object value)
        {
            lock (_sync)
            {
                _values[key] = value;
            }
        }

        /// <summary>Replaces the values in memory by the stored ones; a missing store leaves none.</summary>
        public virtual void Load()
        {
            string path = StorePath;
            lock (_sync)
            {
                _values.Clear();
                if (!File.Exists(path))
                    return;
                XDocument doc = XDocument.Load(path);
                foreach (XElement entry in doc.Root.Elements("Value"))
                {
                    string key = (string)entry.Attribute("key");
                    string typeName = (string)entry.Attribute("type");
                    if (typeName == null)
                    {
                        _values[key] = null;
                        continue;
                    }
                    Type type = Type.GetType(typeName, true);
                    XElement data = entry.Elements().First();
                    using (XmlReader reader = data.CreateReader())
                        _values[key] = new XmlSerializer(type).Deserialize(reader);
                }
            }
        }

        /// <summary>Writes every value set or loaded, except those of [NonPersistConfiguration] properties.</summary>
        public virtual void Save()
        {
            var skip = new HashSet<string>(GetType()
                .GetProperties(BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic)
                .Where(p => p.IsDefined(typeof(NonPersistConfigurationAttribute), true))
                .Select(p => p.Name));
            var root = new XElement("Settings", new XAttribute("level", _level.ToString()));
            lock (_sync)
            {
                foreach (KeyValuePair<string, object> pair in _values)
                {
                    if (skip.Contains(pair.Key))
                        continue;
                    var entry = new XElement("Value", new XAttribute("key", pair.Key));
                    if (pair.Value != null)
                    {
                        Type type = pair.Value.GetType();
                        entry.Add(new XAttribute("type", type.AssemblyQualifiedName));
                        var data = new XDocument();
                        using (XmlWriter writer = data.CreateWriter())
                            new XmlSerializer(type).Serialize(writer, pair.Value);
                        entry.Add(data.Root);
                    }
                    root.Add(entry);
                }
            }
            string path = StorePath;
            Directory.CreateDirectory(Path.GetDirectoryName(path));
            string temp = path + ".tmp";
            new XDocument(root).Save(temp);
            if (File.Exists(path))
                File.Delete(path);
            File.Move(temp, path);
        }
    }
}

namespace LorlaVel.VSFramework.Configuration
{
    using LorlaVel.VSFramework.Base.Configuration;

    /// <summary>The settings objects the configuration pages changed, for the host to save or reload.</summary>
    public class SettingsList : IEnumerable<Settings>
    {
        private readonly List<Settings> _settings = new List<Settings>();

        public void AddSettings(Settings settings)
        {
            if (settings != null && !_settings.Contains(settings))
                _settings.Add(settings);
        }

        public IEnumerator<Settings> GetEnumerator()
        {
            return _settings.GetEnumerator();
        }

        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }
    }
}
