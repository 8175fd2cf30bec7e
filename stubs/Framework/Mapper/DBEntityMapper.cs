// Stand-in for the maker's entity mapper (LorlaVel.VSFramework.Mapper.DBEntityMapper and
// EntityContext<T>), which the repository does not hold: loads, searches, saves and deletes the RMS
// entities of LorlaVel.VSFramework.Entities in the RMS database stand-in, each entity's table and
// columns given by its DbTable/DbColumn attributes. Save writes every column (inserting a new row
// when the entity has no local id yet); SaveInternal writes only the connector's own columns.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using LorlaVel.VSFramework.Base.Data;
using LorlaVel.VSFramework.Data;

namespace LorlaVel.VSFramework.Mapper
{
    /// <summary>The table an entity is kept in, with its business-key and lorlaVel-id properties.</summary>
    [AttributeUsage(AttributeTargets.Class)]
    public class DbTableAttribute : Attribute
    {
        public DbTableAttribute(string table)
        {
            Table = table;
        }

        public string Table { get; private set; }
        public string BusinessKey { get; set; }
        public string LorlaVelKey { get; set; }
    }

    /// <summary>A mapped property: its column, whether it is the local id, whether the connector owns the column.</summary>
    [AttributeUsage(AttributeTargets.Property)]
    public class DbColumnAttribute : Attribute
    {
        public DbColumnAttribute(string column)
        {
            Column = column;
        }

        public string Column { get; private set; }
        public bool Key { get; set; }
        public bool Internal { get; set; }
    }

    public class DBEntityMapper
    {
        private readonly Type _type;
        private readonly string _table;
        private readonly DbTableAttribute _tableInfo;
        private readonly PropertyInfo _key;
        private readonly List<KeyValuePair<PropertyInfo, DbColumnAttribute>> _columns;

        private DBEntityMapper(Type type)
        {
            _type = type;
            _tableInfo = type.GetCustomAttribute<DbTableAttribute>();
            if (_tableInfo == null)
                throw new InvalidOperationException(type.Name + " is not a mapped entity.");
            _table = Quote(_tableInfo.Table);
            _columns = type.GetProperties()
                .Select(p => new KeyValuePair<PropertyInfo, DbColumnAttribute>(p, p.GetCustomAttribute<DbColumnAttribute>()))
                .Where(p => p.Value != null)
                .ToList();
            _key = _columns.Single(c => c.Value.Key).Key;
        }

        public static DBEntityMapper GetMapper<T>()
        {
            return new DBEntityMapper(typeof(T));
        }

        public List<T> GetAll<T>(string orderBy = null)
        {
            string order = orderBy == null ? ColumnOf(_key.Name) : ColumnOf(orderBy);
            return Select("", null, order).Cast<T>().ToList();
        }

        /// <summary>The entity with this local id, or null.</summary>
        public object Load(int localId)
        {
            return Select("WHERE " + ColumnOf(_key.Name) + " = @value", localId, null).FirstOrDefault();
        }

        /// <summary>The entity whose business key (e.g. account number, item lookup code) is this, or null.</summary>
        public object LoadByBusinessKey(string businessKey)
        {
            return Select("WHERE " + ColumnOf(_tableInfo.BusinessKey) + " = @value", businessKey, null).FirstOrDefault();
        }

        /// <summary>The entity linked to this lorlaVel id, or null.</summary>
        public object LoadByLorlaVelId(int lorlaVelId)
        {
            return Select("WHERE " + ColumnOf(_tableInfo.LorlaVelKey) + " = @value", lorlaVelId, null).FirstOrDefault();
        }

        /// <summary>The entities whose property has this value.</summary>
        public List<T> Search<T>(string propertyName, object value)
        {
            return Select("WHERE " + ColumnOf(propertyName) + " = @value", value, ColumnOf(_key.Name)).Cast<T>().ToList();
        }

        /// <summary>
        /// Inserts the entity when it has no local id yet (and sets it), else updates every column.
        /// RMS keeps an empty string, not NULL, in its text columns.
        /// </summary>
        public void Save(object entity)
        {
            var values = new Dictionary<string, object>();
            List<KeyValuePair<PropertyInfo, DbColumnAttribute>> columns = _columns.Where(c => !c.Value.Key).ToList();
            for (int i = 0; i < columns.Count; i++)
                values["p" + i] = ToDb(columns[i].Key.GetValue(entity)) ?? (columns[i].Key.PropertyType == typeof(string) && !columns[i].Value.Internal ? "" : null);

            using (DataAccess access = DataConnector.Current.DataAccessFactory.Create())
            {
                int localId = (int)_key.GetValue(entity);
                if (localId == 0)
                {
                    string sql = string.Format("INSERT INTO {0} ({1}) VALUES ({2}) RETURNING {3}", _table,
                        string.Join(", ", columns.Select(c => Quote(c.Value.Column))),
                        string.Join(", ", columns.Select((c, i) => "@p" + i)),
                        ColumnOf(_key.Name));
                    _key.SetValue(entity, Convert.ToInt32(access.Scalar(sql, values)));
                }
                else
                {
                    values["key"] = localId;
                    access.NonQuery(string.Format("UPDATE {0} SET {1} WHERE {2} = @key", _table,
                        string.Join(", ", columns.Select((c, i) => Quote(c.Value.Column) + " = @p" + i)),
                        ColumnOf(_key.Name)), values);
                }
                access.Complete();
            }
        }

        /// <summary>Writes only the connector's own columns of an entity that is already stored.</summary>
        public void SaveInternal(object entity)
        {
            List<KeyValuePair<PropertyInfo, DbColumnAttribute>> columns = _columns.Where(c => c.Value.Internal).ToList();
            if (columns.Count == 0)
                return;
            var values = new Dictionary<string, object> { { "key", _key.GetValue(entity) } };
            for (int i = 0; i < columns.Count; i++)
                values["p" + i] = ToDb(columns[i].Key.GetValue(entity));
            using (DataAccess access = DataConnector.Current.DataAccessFactory.Create())
            {
                access.NonQuery(string.Format("UPDATE {0} SET {1} WHERE {2} = @key", _table,
                    string.Join(", ", columns.Select((c, i) => Quote(c.Value.Column) + " = @p" + i)),
                    ColumnOf(_key.Name)), values);
                access.Complete();
            }
        }

        /// <summary>Deletes the entity's row. The stand-in's tables have no dependent rows, so cascade changes nothing.</summary>
        public void DeleteEntity(object entity, bool cascade)
        {
            using (DataAccess access = DataConnector.Current.DataAccessFactory.Create())
            {
                access.NonQuery(string.Format("DELETE FROM {0} WHERE {1} = @key", _table, ColumnOf(_key.Name)),
                    new Dictionary<string, object> { { "key", _key.GetValue(entity) } });
                access.Complete();
            }
        }

        private List<object> Select(string where, object value, string orderBy)
        {
            string sql = string.Format("SELECT {0} FROM {1} {2}", string.Join(", ", _columns.Select(c => Quote(c.Value.Column))), _table, where);
            if (orderBy != null)
                sql += " ORDER BY " + orderBy;
            var result = new List<object>();
            using (DataAccess access = DataConnector.Current.DataAccessFactory.Create())
            {
                foreach (Dictionary<string, object> row in access.Query(sql, where.Length == 0 ? null : new Dictionary<string, object> { { "value", value } }))
                {
                    object entity = Activator.CreateInstance(_type);
                    foreach (KeyValuePair<PropertyInfo, DbColumnAttribute> column in _columns)
                        column.Key.SetValue(entity, FromDb(row[column.Value.Column], column.Key.PropertyType));
                    result.Add(entity);
                }
            }
            return result;
        }

        private string ColumnOf(string propertyName)
        {
            KeyValuePair<PropertyInfo, DbColumnAttribute> column = _columns.FirstOrDefault(c => string.Equals(c.Key.Name, propertyName, StringComparison.OrdinalIgnoreCase));
            if (column.Key == null)
                throw new ArgumentException(string.Format("{0} has no mapped property {1}.", _type.Name, propertyName), "propertyName");
            return Quote(column.Value.Column);
        }

        private static string Quote(string name)
        {
            return "\"" + name.ToLowerInvariant() + "\"";
        }

        private static object ToDb(object value)
        {
            if (value is Enum)
                return Convert.ToInt32(value);
            return value;
        }

        private static object FromDb(object value, Type type)
        {
            Type target = Nullable.GetUnderlyingType(type) ?? type;
            if (value == null)
                return type.IsValueType && Nullable.GetUnderlyingType(type) == null ? Activator.CreateInstance(type) : null;
            if (target.IsEnum)
                return Enum.ToObject(target, Convert.ToInt32(value));
            if (target.IsInstanceOfType(value))
                return value;
            return Convert.ChangeType(value, target);
        }
    }

    /// <summary>Entity access by type, for callers that work with one entity at a time.</summary>
    public static class EntityContext<T> where T : class
    {
        public static T LoadByLocalId(int localId)
        {
            return (T)DBEntityMapper.GetMapper<T>().Load(localId);
        }

        public static void SaveInternal(T entity)
        {
            DBEntityMapper.GetMapper<T>().SaveInternal(entity);
        }
    }
}
