using System;
using System.Collections.Generic;
using System.Dynamic;
using System.Linq;
using System.ComponentModel;
using System.Reflection;
using lorlaVel.Reporting;
using Newtonsoft.Json;
using Newtonsoft.Json.Converters;

namespace lorlaVel.Entities
{
	/// <summary>
	/// An entity which has fixed properties as well as user-definable properties.
	/// The 'custom/user-definable' properties are stored in the 'CustomFields' property here.
	/// This provides legacy access to its own custom(or user-definable) properties
	/// </summary>
	public class ExpandableEntity : ICloneable
	{
		/// <summary>
		/// CustomFields is always an ExpandoObject, so CustomProperties is never null after
		/// construction.
		/// </summary>
		public ExpandableEntity()
		{
			CustomFields = new ExpandoObject();
		}

		[ReportColumn(Order = 5000, Internal = true)]
		[JsonProperty]
		[JsonConverter(typeof(ExpandoObjectConverter))]
		public object CustomFields { get; private set; }

		/// <summary>
		/// Same object as CustomFields viewed as a dictionary; writes here show up in CustomFields.
		/// </summary>
		protected IDictionary<string, object> CustomProperties => CustomFields as IDictionary<string, object>;

		/// <summary>
		/// Allows you to remove a field declared in the custom fields collection.
		/// </summary>
		/// <param name="fieldName">Name of property.</param>
		/// <remarks>No effect on standard properties.</remarks>
		public void RemoveCustomField(
			string fieldName)
		{
			// Removing a missing name does nothing.
			CustomProperties.Remove(fieldName);
		}

		/// <summary>
		/// Removes all custom fields.
		/// </summary>
		/// <remarks>No effect on standard properties.</remarks>
		public void RemoveAllCustomFields()
		{
			CustomProperties.Clear();
		}

		/// <summary>
		/// Merges all of the custom properties from the given entity into
		/// this instance's custom properties.
		/// </summary>
		/// <param name="entity">The expandable entity with custom properties to merge.</param>
		public void MergeCustomPropertiesFrom(ExpandableEntity entity)
		{
			// Copies references only; later changes to a mutable value are seen by both entities.
			MergePropertiesFrom(entity.CustomProperties);
		}

		/// <summary>
		/// Merges all of the given properties(standard and custom) into this instance's custom properties.
		/// </summary>
		/// <param name="properties">A dictionary containing key-value pairs with properties to merge.</param>
		public void MergePropertiesFrom(IDictionary<string, object> properties)
		{
			// A null dictionary merges nothing. Existing keys are overwritten by the incoming
			// values.
			foreach (var property in properties ?? Enumerable.Empty<KeyValuePair<string, object>>())
			{
				CustomProperties[property.Key] = property.Value;
			}
		}

		Type _instanceType;

		Type InstanceType
		{
			get
			{
				if (_instanceType == null)
				{
					_instanceType = GetType();
				}

				return _instanceType;
			}
		}

		PropertyInfo[] _standardPropertyInfo;

		protected PropertyInfo[] StandardPropertyInfo
		{
			get
			{
				if (_standardPropertyInfo == null)
				{
					// Leaves out CustomFields and the indexer "Item" so they are not listed as
					// standard properties. Cached per instance after first use.
					_standardPropertyInfo = InstanceType.GetProperties(BindingFlags.Instance | BindingFlags.Public).Where(f => f.Name != "CustomFields" && f.Name != "Item").ToArray();
				}

				return _standardPropertyInfo;
			}
		}

		/// <summary>
		/// Provides get methods for both standard and custom properties
		/// and get or set methods for custom properties.
		/// </summary>
		/// <param name="key">The name of the property.</param>
		[JsonIgnore]
		public object this[string key]
		{
			get
			{
				// Standard properties win over a custom field of the same name.
				if (GetStandardProperty(key, out var standardResult))
				{
					return standardResult;
				}

				// Throws KeyNotFoundException for an unknown name, unlike TryGetProperty.
				return CustomProperties[key];
			}

			set
			{
				// Names that match no public property land in the custom fields, so a misspelt
				// standard name is silently kept as custom.
				if (!SetStandardProperty(key, value))
				{
					CustomProperties[key] = value;
				}
			}
		}

		/// <summary>
		/// Provides an implementation like IDictionary.TryGetValue(key, out value)
		/// </summary>
		/// <param name="key">Property name to get.</param>
		/// <param name="value">out parameter which is set to property value</param>
		/// <returns>True if property found; otherwise, false.</returns>
		public bool TryGetProperty(string key, out object value)
		{
			return GetStandardProperty(key, out value)
				|| CustomProperties.TryGetValue(key, out value);
		}


		/// <summary>
		/// Standard properties come first, then custom fields, both yielded lazily.
		/// </summary>
		public IEnumerable<KeyValuePair<string, object>> GetProperties(bool includeStandardProperties = false)
		{
			if (includeStandardProperties)
			{
				foreach (var standardProperty in StandardPropertyInfo)
				{
					yield return new KeyValuePair<string,object>(standardProperty.Name, standardProperty.GetValue(this));
				}
			}

			foreach (var propertyName in CustomProperties?.Keys ?? Enumerable.Empty<string>())
			{
				yield return new KeyValuePair<string, object>(propertyName, CustomProperties[propertyName]);
			}
		}

		/// <summary>
		/// Is a declared property causing an object to be in this collection?
		/// </summary>
		public bool Contains(KeyValuePair<string, object> item, bool includeStandardProperties = false)
		{
			if (CustomProperties.ContainsKey(item.Key)) return true;
			if (includeStandardProperties)
			{
				foreach (var property in StandardPropertyInfo)
				{
					if (property.Name == item.Key) return true;
				}
			}
			return false;
		}

		public void LoadValueProperties(
			ExpandableEntity source)
		{
			// Copies only values whose runtime type is a value type, string or object. A null
			// value counts as object, so nulls are copied too.
			foreach (var kvp in source.GetProperties(true))
			{
				if (string.IsNullOrWhiteSpace(kvp.Key))
				{
					continue;
				}

				// exclude list property
				if (kvp.Key == nameof(Profile.ExternalIds))
				{
					continue;
				}

				// The descriptor type comes from the current value, not the declared property
				// type.
				var descriptor = source.GetPropertyDescriptor(kvp.Key);

				if (descriptor == null)
				{
					throw new lorlaVelException("Property descriptor for '{0}' not found for entity type {1}", kvp.Key, GetType().Name);
				}

				if (descriptor.PropertyType.IsEnum
					|| descriptor.PropertyType.IsValueType)
				{
					this[kvp.Key] = kvp.Value;
				}
				else if (descriptor.PropertyType == typeof(string))
				{
					this[kvp.Key] = kvp.Value;
				}
				else if (descriptor.PropertyType == typeof(object))
				{
					this[kvp.Key] = kvp.Value;
				}
			}
		}

		/// <summary>
		/// Returns the value of the standard property
		/// </summary>
		/// <param name="name">Name of the property.</param>
		/// <param name="result">Result of the property.</param>
		/// <returns>True if the property was found and result was set; otherwise, false.</returns>
		/// <remarks>
		/// The <paramref name="result"/> is only set when true is returned.
		/// </remarks>
		protected bool GetStandardProperty(string name, out object result)
		{
			// Looks only at the first public instance member with that name; a field or method
			// with the name returns false.
			var members = InstanceType.GetMember(name, BindingFlags.Public
			                                           | BindingFlags.Instance
			                                           | BindingFlags.GetProperty);

			if (members != null && members.Length > 0)
			{
				var member = members[0];

				if (member.MemberType == MemberTypes.Property)
				{
					result = ((PropertyInfo)member).GetValue(this, null);

					return true;
				}
			}

			result = null;

			return false;
		}

		/// <summary>
		/// Sets through reflection; a value of the wrong type makes SetValue throw rather than fall
		/// back to custom fields.
		/// </summary>
		protected bool SetStandardProperty(string name, object value)
		{
			var members = InstanceType.GetMember(name, BindingFlags.Public
														| BindingFlags.Instance
														| BindingFlags.SetProperty);

			if (members != null && members.Length > 0)
			{
				var member = members[0];

				if (member.MemberType == MemberTypes.Property)
				{
					((PropertyInfo)member).SetValue(this, value, null);

					return true;
				}
			}

			return false;
		}

		/// <summary>
		/// Shallow copy: the clone shares the same CustomFields object, so custom field changes
		/// affect both.
		/// </summary>
		public object Clone()
		{
			return MemberwiseClone();
		}

		public List<PropertyDescriptor> GetPropertyDescriptors()
		{
			var result = new List<PropertyDescriptor>();

			var properties = GetProperties(true);

			if (properties != null)
			{
				foreach (var property in properties)
				{
					if (!string.IsNullOrWhiteSpace(property.Key))
					{
						result.Add(new ExpandablePropertyDescriptor(this, property.Key));
					}
				}
			}

			return result;
		}

		public PropertyDescriptor GetPropertyDescriptor(
			string propertyName)
		{
			return new ExpandablePropertyDescriptor(this, propertyName);
		}

		/// <summary>
		/// Exposes one entity property, standard or custom, to component-model consumers. The
		/// component argument is ignored, and all reads and writes go to the entity given at
		/// construction.
		/// </summary>
		private class ExpandablePropertyDescriptor : PropertyDescriptor
		{
			private readonly ExpandableEntity _entity;
			private readonly string _name;

			public ExpandablePropertyDescriptor(
				ExpandableEntity entity,
				string name)
				: base(name, null)
			{
				_entity = entity;
				_name = name;
			}

			public override Type PropertyType
			{
				// Reading an unknown custom name here throws through the indexer.
				get { return _entity[_name]?.GetType() ?? typeof(object); }
			}

			public override void SetValue(
				object component,
				object value)
			{
				_entity[_name] = value;
			}

			public override object GetValue(
				object component)
			{
				return _entity[_name];
			}

			public override bool IsReadOnly
			{
				get { return false; }
			}

			public override Type ComponentType
			{
				get { return null; }
			}

			public override bool CanResetValue(
				object component)
			{
				return false;
			}

			public override void ResetValue(
				object component)
			{
			}

			public override bool ShouldSerializeValue(
				object component)
			{
				return true;
			}

			public override string Category
			{
				get { return string.Empty; }
			}

			public override string Description
			{
				get { return string.Empty; }
			}
		}
	}
}
