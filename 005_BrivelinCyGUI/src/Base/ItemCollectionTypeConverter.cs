/*
 * Expandable converter whose ConvertTo returns an empty string for every value and destination
 * type.
 */
using System;
using System.ComponentModel;
using System.Globalization;

namespace Brivelin.CyGUI.Base
{
	public class ItemCollectionTypeConverter : ExpandableObjectConverter
	{
		public ItemCollectionTypeConverter()
		{
		}
	
		public override Object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, Object value, Type destinationType)
		{
			return "";
		}
	}
}
