/*
 * Holds one configuration value of any type, together with a CyConfigValueType code that the Value
 * setter works out from the value's runtime type. Through the base class it raises a Changed
 * notification whenever the value or the type actually changes. WriteOption stores the option as
 * an XML element whose attributes carry the item name, the Hidden and ReadOnly flags and the
 * integer type code, with the value as text produced by WriteValueToInnerText. ReadOption reverses
 * this: it applies the attributes first, including ValueType, and only then passes the text to
 * ReadValue, which picks its parser from that type. The Parent collection, when set, supplies the
 * path prefix and the owning configuration.
 */
namespace Brivelin.PrilaZo.Configuration
{
	using System;
	using System.Drawing;
	using System.Drawing.Drawing2D;
	using System.ComponentModel;
	using System.Text;
	using System.Xml;
	using System.Xml.XPath;
	using Brivelin.PrilaZo.Serialization;

	/// <summary>
	/// CyConfigOption is a container for arbitrary objects.  The object must be serializable.
	/// Based on the type of object it is, it may be further supported. 
	/// </summary>
	public class CyConfigOption: CyConfigBase
	{
		/// <summary>
		/// Owning collection, set through Parent. When present it supplies the path prefix in
		/// FullPath and the answer for Configuration. No constructor here sets it, so a copy starts
		/// with no parent.
		/// </summary>
		private CyConfigOptionCollection _parent = null;
		/// <summary>
		/// Starts as an empty string, so an option built without a value reports SystemString until
		/// a value is assigned. Being internal, it can be written from the same assembly without
		/// raising a change event or updating _type.
		/// </summary>
		internal object  _value = String.Empty;
		/// <summary>
		/// Kept in step with _value by the Value setter, but ReadOption sets it first from the XML
		/// so that ReadValue knows how to parse the stored text.
		/// </summary>
		private CyConfigValueType _type = CyConfigValueType.SystemString;

		/// <summary>
		/// Public default c'tor needed for serialization.
		/// </summary>
		public CyConfigOption()
		{
			// At this point _value still holds the empty string from its field initializer, so the
			// type comes out as SystemString.
			this._type = GetTypeFromValue();
		}

		/// <summary>
		/// Create an option with a name, value and category.
		/// </summary>
		/// <param name="itemName"></param>
		/// <param name="elementValue"></param>
		public CyConfigOption(string itemName, object elementValue, string category):
			base(itemName, category)
		{
			// A null value is ignored and the empty string stays, so this constructor never
			// produces a NullReference option.
			if ( elementValue != null )
			{
				this._value = elementValue;
				this._type = GetTypeFromValue();
			}
		}

		/// <summary>
		/// Create from another element.
		/// </summary>
		/// <param name="element"></param>
		public CyConfigOption(CyConfigBase element): base(element)
		{
			// Field initializers run before the base constructor, so _value is the empty string
			// here and the type is SystemString whatever element is passed in.
			this._type = GetTypeFromValue();
		}

		/// <summary>
		/// Copy constructor.
		/// </summary>
		/// <param name="option"></param>
		public CyConfigOption(CyConfigOption option): base(option)
		{
			// Computed first so that a null option still leaves a consistent SystemString type.
			// The fields are then assigned directly, so no change event fires. A reference-type
			// value such as an array or a Matrix ends up shared by both options rather than
			// duplicated.
			this._type = GetTypeFromValue();
			if ( option != null )
			{
				this._value = option.Value;
				this._type = option.ValueType;
			}
		}

		/// <summary>
		/// Effectively the type of this option's value.
		/// </summary>
		public CyConfigValueType ValueType
		{
			get { return this._type; }
			set
			{
				// Assigning the current type is ignored, so listeners only hear about real
				// changes. Changing the type does not convert the stored value; ReadOption relies
				// on this to choose how ReadValue parses text.
				if (this._type == value) { return; }
				this._type = value;
				base.OnChanged(this, new CyConfigOptionEventArgs(this, CyConfigBaseAction.Changed));
			}
		}

		/// <summary>
		/// The object that this CyConfigValue contains.
		/// </summary>
		public object Value
		{
			get { return this._value;}
			set 
			{
				// Detects an unchanged value so that no event fires. When the old and new values
				// are both IComparable and of the same runtime type, CompareTo decides and Equals
				// is skipped; otherwise object.Equals decides. For example, replacing the string
				// "a" with another "a" returns early. Replacing int 5 with long 5 falls through to
				// Equals, which reports a difference, so both the value and the type change.
				bool gotResult = false;
				IComparable lhs = this._value as IComparable;
				if ( lhs != null )
				{
					IComparable rhs = value as IComparable;
                    if ( rhs != null )
                    {
                        if (lhs.GetType() == rhs.GetType())
                        {
                            if (lhs.CompareTo(rhs) == 0) { return; }
                            gotResult = true;
                        }
                    }
				}

				if (!gotResult) { if (object.Equals(this._value, value)) { return; } }
				// Every accepted assignment retypes the option from the new value and overrides
				// any ValueType set earlier; a null value gives NullReference.
				this._value = value;
				this._type = GetTypeFromValue();

				base.OnChanged(this, new CyConfigOptionEventArgs(this, CyConfigBaseAction.Changed));
			}
		}

		/// <summary>
		/// Can be set to the parent collection when an option is added to a collection.  This allows us to be 
		/// aware of our "true" parent.
		/// </summary>
		public CyConfigOptionCollection Parent
		{
			get { return this._parent; }
			set { this._parent = value; }
		}

		/// <summary>
		/// Loads this option from the navigator's current node when its name matches the option
		/// label, ignoring case, and returns true. Any other node returns false and leaves the
		/// option untouched. Clones are used so that the caller's navigator position does not move.
		/// </summary>
		internal bool ReadOption(XPathNavigator sourceDoc)
		{
			if (String.Compare(sourceDoc.Name, CyConfig.ProfileOptionLabel, true) == 0)
			{
				XPathNavigator xPath = sourceDoc.Clone();
				// This is the element's text content, where WriteOption stores the value. It is
				// captured before the attributes are visited.
				string contents = xPath.Value;
				if (xPath.HasAttributes)
				{
					XPathNavigator workingXPath = xPath.Clone();
					if (workingXPath.MoveToFirstAttribute())
					{
						// The first attribute is taken as the item name whatever it is called,
						// which is why WriteOption writes the item name attribute before any
						// other.
						ItemName = workingXPath.Value;
						while (workingXPath.MoveToNextAttribute())
						{
							// The remaining attributes are matched by exact, case-sensitive name,
							// and unknown ones are skipped. An attribute missing from the XML
							// leaves the current Hidden, ReadOnly or ValueType as it was;
							// WriteOption omits Hidden and ReadOnly when they are false.
							switch (workingXPath.Name)
							{
								case CyConfig.ProfileCategoryLabel:
									Category = workingXPath.Value;
									break;
								case CyConfig.ProfileHiddenLabel:
									Hidden = XmlConvert.ToBoolean(workingXPath.Value);
									break;
								case CyConfig.ProfileReadOnlyLabel:
									ReadOnly = XmlConvert.ToBoolean(workingXPath.Value);
									break;
								case CyConfig.ProfileValueTypeLabel:
									// The type is stored as the enum's integer, so the numeric
									// values of CyConfigValueType are part of the saved format.
									// The type must be set here, before the value text is parsed
									// below.
									ValueType = (CyConfigValueType)XmlConvert.ToInt32(workingXPath.Value);
									break;
							}
						}
					}
				}
				// Parsed last so that the ValueType taken from the attributes picks the converter.
				// The Value setter then retypes the option from the parsed object and may raise a
				// change event. Parse errors, such as a FormatException from XmlConvert, propagate
				// to the caller.
				Value  = ReadValue(contents);
				return true;
			}
			return false;
		}

		/// <summary>
		/// Appends an option element to display that holds the item name, the Hidden and ReadOnly
		/// flags when they are set, the integer ValueType and the value text. Any exception is
		/// logged and swallowed, and because display.AppendChild is the last step, a failure leaves
		/// no partial element in display.
		/// </summary>
		internal void WriteOption(XmlDocument doc, XmlElement display)
		{
			try
			{
				XmlElement configElement = doc.CreateElement(CyConfig.ProfileOptionLabel);
				configElement.SetAttribute(CyConfig.ProfileItemNameLabel, this.ItemName);
				if (Hidden)      { configElement.SetAttribute(CyConfig.ProfileHiddenLabel,   XmlConvert.ToString(Hidden));       }
				if (ReadOnly)    { configElement.SetAttribute(CyConfig.ProfileReadOnlyLabel, XmlConvert.ToString(ReadOnly));     }
				
                // Write out this element's type.
				configElement.SetAttribute(CyConfig.ProfileValueTypeLabel, XmlConvert.ToString((int)ValueType));

                // Write out this elements value.
				XmlText valueInnerText = doc.CreateTextNode(CyConfig.ProfileValueLabel);
                // The text node is created with the label as placeholder text and then overwritten
                // with the converted value, which ReadOption later reads back as the element's
                // text.
                valueInnerText.Value   = WriteValueToInnerText();

				XmlNode node = configElement.AppendChild( valueInnerText );
				display.AppendChild(configElement);
			}
			catch (Exception e)
			{
				Logging.Log(this, "CyConfigOption.WriteOption() error!", e.ToString(), LoggingType.ExceptionCaught);
			}
		}

        /// <summary>
        /// Maps the runtime type of _value to its CyConfigValueType. Enums and
        /// ICyConfigValueProvider implementations are checked before the name switch because their
        /// full names are their own type names. For example, a DayOfWeek value yields SystemEnum
        /// and an int[] yields SystemInt32Array, while a float[] or any other unlisted type yields
        /// Unknown.
        /// </summary>
        private CyConfigValueType GetTypeFromValue()
        {
            if (_value == null)
            {
                return CyConfigValueType.NullReference;
            }

            Type valueType = _value.GetType();
            if (valueType.IsEnum) { return CyConfigValueType.SystemEnum; }
            if (_value is ICyConfigValueProvider) { return CyConfigValueType.CyConfigValueProvider; }

            string valueTypeFullName = valueType.FullName;

            switch (valueTypeFullName)
            {
                case "System.Boolean":                  return CyConfigValueType.SystemBoolean;
                case "System.Byte":                     return CyConfigValueType.SystemByte;
                case "System.Char":                     return CyConfigValueType.SystemChar;
                case "System.DateTime":                 return CyConfigValueType.SystemDateTime;
                case "System.Decimal":                  return CyConfigValueType.SystemDecimal;
                case "System.Double":                   return CyConfigValueType.SystemDouble;
                case "System.Drawing.Color":            return CyConfigValueType.SystemDrawingColor;
                case "System.Drawing.Point":            return CyConfigValueType.SystemDrawingPoint;
                case "System.Drawing.PointF":           return CyConfigValueType.SystemDrawingPointF;
                case "System.Drawing.Rectangle":        return CyConfigValueType.SystemDrawingRectangle;
                case "System.Drawing.RectangleF":       return CyConfigValueType.SystemDrawingRectangleF;
                case "System.Drawing.Size":             return CyConfigValueType.SystemDrawingSize;
                case "System.Drawing.SizeF":            return CyConfigValueType.SystemDrawingSizeF;
                case "System.Enum":                     return CyConfigValueType.SystemEnum;
                case "System.Guid":                     return CyConfigValueType.SystemGuid;
                case "System.Int16":                    return CyConfigValueType.SystemInt16;
                case "System.Int32":                    return CyConfigValueType.SystemInt32;
                case "System.Int64":                    return CyConfigValueType.SystemInt64;
                case "System.SByte":                    return CyConfigValueType.SystemSByte;
                case "System.Single":                   return CyConfigValueType.SystemSingle;
                case "System.String":                   return CyConfigValueType.SystemString;
                case "System.TimeSpan":                 return CyConfigValueType.SystemTimeSpan;
                case "System.UInt16":                   return CyConfigValueType.SystemUInt16;
                case "System.UInt32":                   return CyConfigValueType.SystemUInt32;
                case "System.UInt64":                   return CyConfigValueType.SystemUInt64;
                case "System.Drawing.Drawing2D.Matrix": return CyConfigValueType.SystemDrawingDrawing2DMatrix;
                case "System.Double[]":                 return CyConfigValueType.SystemDoubleArray;
                case "System.Int32[]":                  return CyConfigValueType.SystemInt32Array;
            }

            return CyConfigValueType.Unknown;
        }

        private string WriteValueToInnerText()
		{
			// A null value is written as an empty string before the switch is reached.
			if (Value == null)
			{
				return String.Empty;
			}

			// Each cast needs the boxed value to be exactly the type that ValueType names; the
			// Value setter keeps the two in step.
			switch (ValueType)
			{
				case CyConfigValueType.SystemBoolean:       return XmlConvert.ToString((bool)Value);
				case CyConfigValueType.SystemByte:          return XmlConvert.ToString((byte)Value);
                case CyConfigValueType.SystemChar:          return XmlConvert.ToString((char)Value);
                case CyConfigValueType.SystemDateTime:      return XmlConvert.ToString((DateTime)Value, XmlDateTimeSerializationMode.Unspecified);
				case CyConfigValueType.SystemDecimal:       return XmlConvert.ToString((decimal)Value);
				case CyConfigValueType.SystemDouble:        return XmlConvert.ToString((double)Value);
				
				case CyConfigValueType.SystemDrawingColor:
					Color clr = (Color)_value;
					// Components go out in A, R, G, B order, the same order in which ReadValue's
					// four-part branch passes them to Color.FromArgb.
					return String.Format(Brivelin.PrilaZo.Configuration.DataLocalization.SYSTEM_COLOR, clr.A, clr.R, clr.G, clr.B);
				
				case CyConfigValueType.SystemDrawingPoint:
					Point pt = (Point)_value;
					return String.Format(Brivelin.PrilaZo.Configuration.DataLocalization.SYSTEM_POINTL, pt.X, pt.Y);
				
				case CyConfigValueType.SystemDrawingPointF:
					// Coordinates are formatted with XmlConvert, so the numbers use
					// culture-independent text.
					PointF ptf = (PointF)_value;
					return String.Format(Brivelin.PrilaZo.Configuration.DataLocalization.SYSTEM_POINTFL, XmlConvert.ToString(ptf.X), XmlConvert.ToString(ptf.Y));
				
				case CyConfigValueType.SystemDrawingRectangle:
					Rectangle recti = (Rectangle)_value;
					// Uses the same four-placeholder format as Color, in X, Y, Width, Height
					// order. ReadValue expects four ';'-separated integers in that order.
					return String.Format(Brivelin.PrilaZo.Configuration.DataLocalization.SYSTEM_COLOR, recti.X, recti.Y, recti.Width, recti.Height);
				
				case CyConfigValueType.SystemDrawingRectangleF:
					RectangleF recty = (RectangleF)_value;
					return String.Format(Brivelin.PrilaZo.Configuration.DataLocalization.SYSTEM_RECTANGLEFL, XmlConvert.ToString(recty.X), XmlConvert.ToString(recty.Y), XmlConvert.ToString(recty.Width), XmlConvert.ToString(recty.Height));
				
				case CyConfigValueType.SystemDrawingSize:
					Size sz = (Size)_value;
					// Width and height reuse the two-value point format. ReadValue expects two
					// ';'-separated integers back.
					return String.Format(Brivelin.PrilaZo.Configuration.DataLocalization.SYSTEM_POINTL, sz.Width, sz.Height);
				
				case CyConfigValueType.SystemDrawingSizeF:
					SizeF szj = (SizeF)_value;
					return String.Format(Brivelin.PrilaZo.Configuration.DataLocalization.SYSTEM_POINTL, XmlConvert.ToString(szj.Width), XmlConvert.ToString(szj.Height));
				
				case CyConfigValueType.SystemEnum:
					Type enumType = Value.GetType();
					// Stored as the type description, the separator and the enum's name. ReadValue
					// loads the type with Type.GetType, so the description must be a name it can
					// resolve or the value is read back as null.
					return String.Format("{0}{1}{2}", 
                        Serialization.Util.GetSmartTypeDescription( enumType ),
				        CyConfig.EnumValueSeparator,
                        Value);
				
				case CyConfigValueType.SystemGuid:
					return XmlConvert.ToString((Guid)Value);
				
				case CyConfigValueType.SystemInt16:  return XmlConvert.ToString((short)Value);
				case CyConfigValueType.SystemInt32:  return XmlConvert.ToString((int)Value);
				case CyConfigValueType.SystemInt64:  return XmlConvert.ToString((long)Value);
				case CyConfigValueType.SystemSByte:  return XmlConvert.ToString((sbyte)Value);
				case CyConfigValueType.SystemSingle: return XmlConvert.ToString((float)Value);
				case CyConfigValueType.SystemString: return (string)Value;
				case CyConfigValueType.SystemTimeSpan:return XmlConvert.ToString((TimeSpan)Value);
				
				case CyConfigValueType.SystemUInt16: return XmlConvert.ToString((ushort)Value);
				case CyConfigValueType.SystemUInt32: return XmlConvert.ToString((uint)Value);
				case CyConfigValueType.SystemUInt64: return XmlConvert.ToString((ulong)Value);

				case CyConfigValueType.SystemDrawingDrawing2DMatrix:
					// Matrix.Elements holds the six affine values, which are written
					// comma-separated; the identity matrix gives "1,0,0,1,0,0".
					float[] elements = ((Matrix)this.Value).Elements;
					StringBuilder matrixStr = new StringBuilder(XmlConvert.ToString(elements[0]));
					for (int idx = 1; idx < elements.Length; idx++)
					{
                        matrixStr.Append(',');
                        matrixStr.Append(XmlConvert.ToString(elements[idx]));
					}
					return matrixStr.ToString();                   
				
				case CyConfigValueType.SystemDoubleArray:
                    double[] doubleArry = Value as double[];
					// An empty or missing array writes an empty string, which ReadValue turns back
					// into an empty array. Otherwise the values are comma-joined, so {1.5, 2}
					// becomes "1.5,2".
					if (doubleArry==null || doubleArry.Length<1) { return String.Empty; }
					StringBuilder doubleStr = new StringBuilder(XmlConvert.ToString(doubleArry[0]));
                    for ( int idx=1; idx<doubleArry.Length; idx++)
                    {
                        doubleStr.Append(',');
                        doubleStr.Append(XmlConvert.ToString(doubleArry[idx]));
                    }
                    return doubleStr.ToString();

				case CyConfigValueType.SystemInt32Array:
                    int[] intArry = Value as int[];
					// Same layout as the double array: {3, 4} becomes "3,4" and an empty array
					// becomes an empty string.
					if (intArry==null || intArry.Length<1) { return String.Empty; }
					StringBuilder intStr = new StringBuilder(XmlConvert.ToString(intArry[0]));
					for ( int idx=1; idx<intArry.Length; idx++)
					{
						intStr.Append(',');
						intStr.Append(XmlConvert.ToString(intArry[idx]));
					}
					return intStr.ToString();

                case CyConfigValueType.CyConfigValueProvider:
                    ICyConfigValueProvider configValueProvider = Value as ICyConfigValueProvider;
                    if (configValueProvider == null) { return String.Empty; }
                    // The type description and the provider's own text are joined by ';'.
                    // ReadValue splits on ';' and needs exactly two parts, so provider text that
                    // contains ';' is read back as null.
                    string providerType = Serialization.Util.GetSmartTypeDescription(Value.GetType());
                    string providerValue = configValueProvider.ValuesToString();
                    return providerType + ";" + providerValue;

				case CyConfigValueType.NullReference:
					return null;

				default:
					return String.Empty;
			}
		}

		/// <summary>
		/// Turns stored text back into an object according to the current ValueType, as the inverse
		/// of WriteValueToInnerText. Malformed numbers make XmlConvert throw. Those exceptions
		/// leave this method, except in the PointF and RectangleF cases, which log the error and
		/// retry with the type converter.
		/// </summary>
		private object ReadValue(string data)
		{
			switch (ValueType)
			{
				case CyConfigValueType.SystemBoolean:     return XmlConvert.ToBoolean(data);
				case CyConfigValueType.SystemByte:        return XmlConvert.ToByte(data);
				case CyConfigValueType.SystemChar:        return XmlConvert.ToChar(data);
				case CyConfigValueType.SystemDateTime:    return XmlConvert.ToDateTime(data, XmlDateTimeSerializationMode.Unspecified);
				case CyConfigValueType.SystemDecimal:     return XmlConvert.ToDecimal(data);
				case CyConfigValueType.SystemDouble:      return XmlConvert.ToDouble(data);
				
				case CyConfigValueType.SystemDrawingColor:
					// One part is taken as a color name such as "Red", three parts as R, G, B and
					// four as A, R, G, B. Any other count goes to the Color type converter.
					string[] colors = data.Split(';');
					if (colors.Length == 1)      { return Color.FromName(data); }
					else if (colors.Length == 3) { return Color.FromArgb(XmlConvert.ToInt32(colors[0]), XmlConvert.ToInt32(colors[1]), XmlConvert.ToInt32(colors[2])); }
					else if (colors.Length == 4) { return Color.FromArgb(XmlConvert.ToInt32(colors[0]), XmlConvert.ToInt32(colors[1]), XmlConvert.ToInt32(colors[2]), XmlConvert.ToInt32(colors[3])); }
					return (TypeDescriptor.GetConverter(typeof(Color))).ConvertFromString(data);
				
				case CyConfigValueType.SystemDrawingPoint:
					string[] points = data.Split(';');
					// Two ';'-separated integers give the point directly; other text is left to
					// the Point type converter.
					if (points.Length == 2) { return new Point(XmlConvert.ToInt32(points[0]), XmlConvert.ToInt32(points[1])); }
					return (TypeDescriptor.GetConverter(typeof(Point))).ConvertFromString(data);
				
				case CyConfigValueType.SystemDrawingPointF:
					try
					{
						int xPos = data.IndexOf("X=");
						int yPos = data.IndexOf(", Y=");
						if ((xPos >= 0) && (yPos >= 0))
						{
							// The offsets skip the "X=" marker and drop the final character of
							// the text. The same applies to "Y=" through "Height=" below.
							// Only text framed by one opening and one closing
							// character, such as "{X=1.5, Y=2}", yields clean numbers. A parse
							// failure is logged, and the type converter is tried on the whole
							// text.
							string xval = data.Substring(xPos + 2, yPos - 2 - xPos);
							string yval = data.Substring(yPos + 4, (data.Length - 1) - 4 - yPos);
							return new PointF(XmlConvert.ToSingle(xval), XmlConvert.ToSingle(yval));
						}
					}
					catch (Exception e1)
					{
						Logging.Log(this, "CyConfigOption.PointF error", e1, LoggingType.ExceptionCaught);
					}
					return (TypeDescriptor.GetConverter(typeof(PointF))).ConvertFromString(data);
				
				case CyConfigValueType.SystemDrawingRectangle:
					string[] recti = data.Split(';');
					if (recti.Length == 4) { return new Rectangle(XmlConvert.ToInt32(recti[0]), XmlConvert.ToInt32(recti[1]), XmlConvert.ToInt32(recti[2]), XmlConvert.ToInt32(recti[3])); }
					return (TypeDescriptor.GetConverter(typeof(Rectangle))).ConvertFromString(data);
				
				case CyConfigValueType.SystemDrawingRectangleF:
					try
					{
						int xPos  = data.IndexOf("X=");
						int yPos  = data.IndexOf(", Y=");
						int wPos  = data.IndexOf(", Width=");
						int hPos  = data.IndexOf(", Height=");
						if ( (xPos >= 0) && (yPos >= 0) && (wPos >= 0) && (hPos >= 0) )
						{
							// For "{X=1, Y=2, Width=3, Height=4}", xPos is 1, yPos 4, wPos 9 and
							// hPos 18. The substrings therefore start at 3, 8, 17 and 27, each one
							// character long, and give 1, 2, 3 and 4.
							string  xVal = data.Substring(xPos + 2, yPos - 2 - xPos);
							string  yVal = data.Substring(yPos + 4, wPos - 4 - yPos);
							string  wVal = data.Substring(wPos + 8, hPos - 8 - wPos);
							string  hVal = data.Substring(hPos + 9, (data.Length - 1) - 9 - hPos);
							RectangleF rectf =new RectangleF(XmlConvert.ToSingle(xVal),XmlConvert.ToSingle(yVal),XmlConvert.ToSingle(wVal),XmlConvert.ToSingle(hVal));
							return rectf;
						}
					}
					catch (Exception e2)
					{
						Logging.Log(this, "CyConfigOption.PointF error", e2, LoggingType.ExceptionCaught);
					}
					// Reached when a marker is missing or a parse failed. The type converter gets
					// the whole text and may itself throw.
					return (TypeDescriptor.GetConverter(typeof(RectangleF))).ConvertFromString(data);
				
				case CyConfigValueType.SystemDrawingSize:
					string[] sizes = data.Split(';');
					// Two ';'-separated integers give width and height; other text goes to the
					// Size type converter.
					if (sizes.Length == 2) { return new Size(XmlConvert.ToInt32(sizes[0]), XmlConvert.ToInt32(sizes[1])); }
					return (TypeDescriptor.GetConverter(typeof(Size))).ConvertFromString(data);
				
				case CyConfigValueType.SystemDrawingSizeF:
					string[] sizeFs = data.Split(';');
					if (sizeFs.Length == 2) { return new SizeF(XmlConvert.ToSingle(sizeFs[0]), XmlConvert.ToSingle(sizeFs[1])); }
					return (TypeDescriptor.GetConverter(typeof(SizeF))).ConvertFromString(data);
				
				case CyConfigValueType.SystemEnum:
					string[] fields = data.Split(CyConfig.EnumValueSeparator);
					// Exactly two fields are required, and any other count gives null rather than
					// an exception. Type.GetType is told not to throw and to match case, so an
					// unresolvable type name also yields null, while an unknown member name makes
					// Enum.Parse throw.
					if (fields.Length != 2) { return null; }
					Type enumType = Type.GetType(fields[0], false, false);
					if (enumType != null) { return Enum.Parse(enumType, fields[1]); }
					return null;
				
				case CyConfigValueType.SystemGuid:
					return XmlConvert.ToGuid(data);
				
				case CyConfigValueType.SystemInt16: return XmlConvert.ToInt16(data);
				case CyConfigValueType.SystemInt32: return XmlConvert.ToInt32(data);
				case CyConfigValueType.SystemInt64: return XmlConvert.ToInt64(data);
				case CyConfigValueType.SystemSByte: return XmlConvert.ToSByte(data);
				case CyConfigValueType.SystemSingle: return XmlConvert.ToSingle(data);
				case CyConfigValueType.SystemString: return data;
				case CyConfigValueType.SystemUInt16: return XmlConvert.ToUInt16(data);
				case CyConfigValueType.SystemUInt32: return XmlConvert.ToUInt32(data);
				case CyConfigValueType.SystemUInt64: return XmlConvert.ToUInt64(data);
				
				case CyConfigValueType.SystemDrawingDrawing2DMatrix:
					// Always six elements. A shorter list leaves the missing ones at zero, and
					// more than six items throws IndexOutOfRangeException. "1,0,0,1,0,0" gives the
					// identity matrix.
					float[] elements = new float[6];
					string[] paramStrings = data.Split(',');
                    for (int idx = 0; idx < paramStrings.Length; idx++)
                    {
                        elements[idx] = XmlConvert.ToSingle(paramStrings[idx]);
                    }
                    return new Matrix(elements[0],elements[1],elements[2],elements[3],elements[4],elements[5]);
				
				case CyConfigValueType.SystemDoubleArray:
					// An empty string is read back as an empty array. The length check here
					// only guards against a zero-length split
					// result.
					if (data.Length == 0) { return new double[0]; }
					// Each comma-separated item must parse as a double, so "1.5,2" gives {1.5, 2},
					// and a trailing comma makes XmlConvert throw on the empty item.
					string[] doubleStrings = data.Split(',');
					if(doubleStrings.Length!=0)
					{
						double[] doubleVal=new double[doubleStrings.Length];
						for (int idx = 0; idx < doubleStrings.Length; idx++)
						{
							doubleVal[idx]=XmlConvert.ToDouble(doubleStrings[idx]);
						}
						return doubleVal;
					}
					return null;

				case CyConfigValueType.SystemInt32Array: 
					if (data.Length == 0) { return new int[0]; }
					// Same rules as the double array: "3,4" gives {3, 4}.
					string[] intStrings = data.Split(',');
					if(intStrings.Length!=0)
					{
						int[] ints=new int[intStrings.Length];
						for (int idx = 0; idx < intStrings.Length; idx++)
						{
							ints[idx]=XmlConvert.ToInt32(intStrings[idx]);
						}
						return ints;
					}
					return null;

                case CyConfigValueType.CyConfigValueProvider:
                    // Expects the type description and the provider text separated by a single
                    // ';'. The type must resolve and implement ICyConfigValueProvider.
                    // Activator.CreateInstance then needs a public parameterless constructor
                    // before InitializeWithString restores the provider's state.
                    string[] cfgStrings = data.Split(';');
                    if (cfgStrings.Length != 2) { return null; }
                    Type cfgType = Type.GetType(cfgStrings[0]);
                    if (cfgType == null || !typeof(ICyConfigValueProvider).IsAssignableFrom(cfgType)) { return null; }
                    object cfgValue = Activator.CreateInstance(cfgType);
                    ICyConfigValueProvider cfgVP = cfgValue as ICyConfigValueProvider;
                    if ((cfgVP != null))
                    {
                        cfgVP.InitializeWithString(cfgStrings[1]);
                    }
                    return cfgValue;

				// Both cases yield null, so ReadOption's assignment to Value retypes the option as
				// NullReference.
				case CyConfigValueType.SystemTimeSpan:
				case CyConfigValueType.NullReference:
					return null;

				default:
					return null;
			}
		}


		/// <summary>
		/// Returns a full profile path.
		/// </summary>
		public override string FullPath
		{
			get
			{
				// Without a parent, the base path is used as it is. With one, the parent's path
				// and a '/' are prefixed, so a parent path "Display" and a base path "Width" give
				// "Display/Width". A null parent path also falls back to the base path alone.
				if ( _parent == null) { return base.FullPath; }
				string  pathPart = _parent.FullPath;
				pathPart = ( pathPart != null ) ? pathPart + "/" + base.FullPath : base.FullPath;
				return pathPart;
			}
		}

		/// <summary>
		/// Returns the CyConfig found up the path from this element, else returns null.
		/// </summary>
		public override CyConfig Configuration
		{
			// When a parent collection is set, it is asked instead of the base class, so the
			// lookup follows the collection chain upward.
			get { return this._parent == null ? base.Configuration : _parent.Configuration;  }
		}

		/// <summary>
		/// Return a clone of this option.
		/// </summary>
		/// <returns></returns>
		public override object Clone()
		{
			// The copy constructor copies the value and type but no Parent. ResetChanged is called
			// only on the copy and leaves this option's own state alone.
			CyConfigOption clone = new CyConfigOption(this);
			clone.ResetChanged();
			return clone;
		}
	} // class CyConfigOption
} // namespace Brivelin.CyUtil.Configuration
