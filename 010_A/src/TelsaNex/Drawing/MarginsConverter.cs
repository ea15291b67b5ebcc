using System;
using System.ComponentModel;
using System.ComponentModel.Design.Serialization;
using System.Globalization;
using System.Reflection;
using System.Security.Permissions;

namespace TelsaNex.Drawing
{
	/// <summary>Provides a type converter to convert <see cref="Margins"/> objects.</summary>
	internal class MarginsConverter : ExpandableObjectConverter
	{
		// Methods
		/// <summary>Returns a value indicating whether this converter can convert an object of the given source type using the context.</summary>
		/// <returns>Returns true if this converter can perform the operation; otherwise, false.</returns>
		/// <param name="context">An <see cref="T:System.ComponentModel.ITypeDescriptorContext"></see>that specifies the context for this type conversion. </param>
		/// <param name="sourceType">An <see cref="T:System.Type"></see> that represents the type you wish to convert from. </param>
		public override bool CanConvertFrom(ITypeDescriptorContext context, Type sourceType)
		{
			// Only string sources are claimed here; other types are answered by YS.A.
			if (sourceType != typeof(string))
			{
				return A.YS.A((Object)this, (System.ComponentModel.ITypeDescriptorContext)context, sourceType);
			}
			return true;
		}

		/// <summary>Returns a value indicating whether this converter can convert an object to the given destination type using the context.</summary>
		/// <returns>Returns true if this converter can perform the operation; otherwise, false.</returns>
		/// <param name="context">An <see cref="T:System.ComponentModel.ITypeDescriptorContext"></see>that specifies the context for this type conversion. </param>
		/// <param name="destinationType">An <see cref="T:System.Type"></see> that represents the type you wish to convert to. </param>
		public override bool CanConvertTo(ITypeDescriptorContext context, Type destinationType)
		{
			// InstanceDescriptor is claimed so designer serialisation can rebuild the value with
			// the four-int constructor.
			if (destinationType != typeof(InstanceDescriptor))
			{
				return A.ZS.A((Object)this, (System.ComponentModel.ITypeDescriptorContext)context, destinationType);
			}
			return true;
		}

		/// <summary>Converts the given object to the type of this object.</summary>
		/// <returns>The converted object.</returns>
		/// <param name="context">An <see cref="T:System.ComponentModel.ITypeDescriptorContext"></see> that specifies the context for this type conversion.</param>
		/// <param name="culture">The <see cref="T:System.Globalization.CultureInfo"></see> to use as the current culture.</param>
		/// <param name="value">The <see cref="T:System.Object"></see> to convert.</param>
		public override object ConvertFrom(ITypeDescriptorContext context, CultureInfo culture, object value)
		{
			string text = value as string;
			if (text == null)
			{
				return A.HT.A((Object)this, (System.ComponentModel.ITypeDescriptorContext)context, culture, value);
			}
			string trimmed = A.QP.A(text);
			// Text that is empty after trimming gives null, not Margins.Empty.
			if (A.YP.A(trimmed) == 0)
			{
				return null;
			}
			if (culture == null)
			{
				culture = A.GT.A();
			}
			// The separator is the first character of a culture-derived string, so parsing follows
			// the culture's list format.
			char separator = A.DT.A(A.ET.A(A.FT.A(culture)), 0);
			char[] separators = new char[1];
			separators[0] = separator;
			string[] parts = A.QQ.A(trimmed, separators);
			int[] values = new int[parts.Length];
			TypeConverter intConverter = A.CT.A((A.MP.A(typeof(int).TypeHandle)));
			for (int i = 0; i < values.Length; i++)
			{
				// Each part is converted before the count is checked, so a bad number throws from
				// the int converter even when the count is also wrong.
				values[i] = (int)A.BT.A(intConverter, (System.ComponentModel.ITypeDescriptorContext)context, culture, parts[i]);
			}
			// Exactly four parts are required, in left, top, right, bottom order, matching the
			// constructor.
			if (values.Length != 4)
			{
				throw A.AT.A(A.NO.A(3052));
			}
			return new Margins(values[0], values[1], values[2], values[3]);
		}

		/// <summary>Converts the given object to another type.</summary>
		/// <returns>The converted object.</returns>
		/// <param name="context">An <see cref="T:System.ComponentModel.ITypeDescriptorContext"></see> that specifies the context for this type conversion.</param>
		/// <param name="culture">The <see cref="T:System.Globalization.CultureInfo"></see> to use as the current culture.</param>
		/// <param name="value">The <see cref="T:System.Object"></see> to convert.</param>
		/// <param name="destinationType">The <see cref="T:System.Type"></see> to convert the <paramref name="value"></paramref> parameter to.</param>
		public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType)
		{
			if (destinationType == null)
			{
				throw A.RT.A(A.NO.A(3177));
			}
			if (value is Margins)
			{
				if (destinationType == (A.MP.A(typeof(string).TypeHandle)))
				{
					Margins margins = (Margins)value;
					if (culture == null)
					{
						culture = A.GT.A();
					}
					string separator = A.WP.A((A.ET.A(A.FT.A(culture))), A.NO.A(3208));
					TypeConverter intConverter = A.CT.A((A.MP.A(typeof(int).TypeHandle)));
					string[] parts = new string[4];
					int index = 0;
					// Parts are written left, top, right, bottom so the text round-trips through
					// ConvertFrom.
					parts[index++] = A.QT.A(intConverter, (System.ComponentModel.ITypeDescriptorContext)context, culture, (Object)A.NT.A(ref margins));
					parts[index++] = A.QT.A(intConverter, (System.ComponentModel.ITypeDescriptorContext)context, culture, (Object)A.MT.A(ref margins));
					parts[index++] = A.QT.A(intConverter, (System.ComponentModel.ITypeDescriptorContext)context, culture, (Object)A.LT.A(ref margins));
					parts[index++] = A.QT.A(intConverter, (System.ComponentModel.ITypeDescriptorContext)context, culture, (Object)A.KT.A(ref margins));
					return A.PT.A(separator, parts);
				}
				if (destinationType == (A.MP.A(typeof(InstanceDescriptor).TypeHandle)))
				{
					Margins margins = (Margins)value;
					Type marginsType = A.MP.A(typeof(Margins).TypeHandle);
					Type[] ctorTypes = new Type[4];
					ctorTypes[0] = A.MP.A(typeof(int).TypeHandle);
					ctorTypes[1] = A.MP.A(typeof(int).TypeHandle);
					ctorTypes[2] = A.MP.A(typeof(int).TypeHandle);
					ctorTypes[3] = A.MP.A(typeof(int).TypeHandle);
					ConstructorInfo ctor = A.OT.A(marginsType, ctorTypes);
					// With no four-int constructor found, conversion falls through to IT.A.
					if (ctor != null)
					{
						object[] ctorArgs = new object[4];
						ctorArgs[0] = A.NT.A(ref margins);
						ctorArgs[1] = A.MT.A(ref margins);
						ctorArgs[2] = A.LT.A(ref margins);
						ctorArgs[3] = A.KT.A(ref margins);
						return A.JT.A(ctor, ctorArgs);
					}
				}
			}
			return A.IT.A(this, (System.ComponentModel.ITypeDescriptorContext)context, culture, value, destinationType);
		}

		/// <summary>Creates an instance of the type that this converter is associated with, using the specified context, given a set of property values for the object.</summary>
		/// <returns>An <see cref="T:System.Object"></see> representing the given <see cref="T:System.Collections.IDictionary"></see>, or null if the object cannot be created.</returns>
		/// <param name="context">An <see cref="T:System.ComponentModel.ITypeDescriptorContext"></see> that specifies the context for this type conversion.</param>
		/// <param name="propertyValues">An <see cref="T:System.Collections.IDictionary"></see> of new property values.</param>
		public override object CreateInstance(ITypeDescriptorContext context, System.Collections.IDictionary propertyValues)
		{
			if (propertyValues == null)
			{
				throw A.RT.A(A.NO.A(3211));
			}
			object left = A.TT.A(propertyValues, A.NO.A(3240));
			object top = A.TT.A(propertyValues, A.NO.A(3249));
			object right = A.TT.A(propertyValues, A.NO.A(3256));
			object bottom = A.TT.A(propertyValues, A.NO.A(3267));
			// All four properties must be present and boxed ints; a null or any other type throws
			// here.
			if (left == null || top == null || bottom == null || right == null || !(left is int) || !(top is int) || !(bottom is int) || !(right is int))
			{
				throw A.ST.A(A.NO.A(3280), A.NO.A(3327));
			}
			return new Margins((int)left, (int)top, (int)right, (int)bottom);
		}

		/// <summary>Determines if changing a value on this object should require a call to the <see cref="M:System.ComponentModel.TypeConverter.CreateInstance(System.Collections.IDictionary)"></see> to create a new value.</summary>
		/// <returns>true if values should be set using <see cref="M:System.ComponentModel.TypeConverter.CreateInstance(System.Collections.IDictionary)"></see>; otherwise, false.</returns>
		/// <param name="context">An <see cref="T:System.ComponentModel.ITypeDescriptorContext"></see> that specifies the context for this type conversion.</param>
		public override bool GetCreateInstanceSupported(ITypeDescriptorContext context)
		{
			// Editing one expanded sub-property rebuilds the value through CreateInstance, which a
			// value type needs.
			return true;
		}
	}
}
