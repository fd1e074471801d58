/*
 * Holds a Type, a display name and a settable checked flag, and supports copying and custom
 * serialization. Clone goes through the copy constructor, so a clone starts with the same three
 * values. GetObjectData stores the type as a string from Util.GetSmartTypeDescription, and the
 * protected constructor turns it back into a Type with Type.GetType. That returns null when the
 * name cannot be resolved, and Equals and GetHashCode both handle a null type. Equality and the
 * hash code use only the type and the checked state, never the localized name, so toggling Checked
 * changes both.
 */
using System;
using System.Runtime.Serialization;
using Brivelin.PrilaZo.Serialization;

namespace Brivelin.PrilaZo
{
	[Serializable]
	public class CheckableType : ICloneable, ISerializable
	{
		private readonly Type type;
		private readonly string localizedTypeName;
		private bool checkedState;

		public CheckableType(Type type, string localizedTypeName)
			: this(type, localizedTypeName, true)
		{
		}
		public CheckableType(Type type, string localizedTypeName, bool checkedState)
		{
			this.type = type;
			this.localizedTypeName = localizedTypeName;
			this.checkedState = checkedState;
		}
		public CheckableType(CheckableType source)
		{
			this.type = source.type;
			this.localizedTypeName = source.localizedTypeName;
			this.checkedState = source.checkedState;
		}
		/// <summary>
		/// Reads the three keys that GetObjectData writes. A key renamed on only one side breaks
		/// the round trip.
		/// </summary>
		protected CheckableType(SerializationInfo info, StreamingContext context)
		{
			string typeName = (string) info.GetValue("Type", typeof (string));
			this.type = Type.GetType(typeName);
			this.localizedTypeName = info.GetString("LocalizedTypeName");
			this.checkedState = info.GetBoolean("Checked");
		}

		#region ICloneable Members

		public object Clone()
		{
			return new CheckableType(this);
		}

		#endregion

		#region ISerializable Members

		public virtual void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			info.AddValue("Type", Util.GetSmartTypeDescription(this.type));
			info.AddValue("LocalizedTypeName", this.localizedTypeName);
			info.AddValue("Checked", this.checkedState);
		}

		#endregion

		public Type Type
		{
			get { return this.type; }
		}
		public string LocalizedTypeName
		{
			get { return this.localizedTypeName; }
		}
		public bool Checked
		{
			get { return this.checkedState; }
			set { this.checkedState = value; }
		}

		#region Operators

		/// <summary>
		/// The reference check first makes two nulls equal. After that, exactly one null gives
		/// false, and only two non-null instances reach Equals.
		/// </summary>
		public static bool operator ==(CheckableType type1, CheckableType type2)
		{
			if(ReferenceEquals(type1, type2))
			{
				return true;
			}
			else if(ReferenceEquals(type1, null) || ReferenceEquals(type2, null))
			{
				return false;
			}
			else
			{
				return type1.Equals(type2);
			}
		}
		public static bool operator !=(CheckableType type1, CheckableType type2)
		{
			return !(type1 == type2);
		}
		public override bool Equals(object obj)
		{
			if(obj == null)
			{
				return false;
			}
			else
			{
				CheckableType type = obj as CheckableType;
				if(type != null)
				{
					// Compares the types null-safely, so an unresolved Type on either side is
					// allowed.
					if(object.Equals(type.type, this.type) && type.checkedState == this.checkedState)
					{
						return true;
					}
					else
					{
						return false;
					}
				}
				else
				{
					return false;
				}
			}
		}

		/// <summary>
		/// Matches Equals by hashing only the type and the flag. A null type contributes 0, so a
		/// null type with Checked false hashes to 0.
		/// </summary>
		public override int GetHashCode()
		{
			return (this.type == null ? 0 : this.type.GetHashCode()) ^ this.checkedState.GetHashCode();
		}
		#endregion
	}
}
