/*
 * Decides whether an object's runtime type passes an ignore list and an include list. Matches
 * checks the ignore list first, so a type found in both lists is rejected. A non-empty include
 * list then requires a match, while a missing or empty one accepts everything. CheckBaseTypes
 * chooses between exact type matches and matches that also accept subclasses.
 */
using System;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.V2D;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Controls;
using Brivelin.MeltaBex;
using Brivelin.MeltaBex.Collections;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath.Geo2D;
using Brivelin.PrilaZo;

namespace Brivelin.CyCore
{
	public class ObjectTypeFilter
	{
		#region Fields (3) 

		private TypeList included;
		private TypeList ignored;

		/// <summary>
		/// True by default, so a listed type also covers its subclasses.
		/// </summary>
		private bool checkBaseTypes = true;

		#endregion Fields 

		#region Constructors (3) 

		public ObjectTypeFilter()
		{
		}

		public ObjectTypeFilter(Type includeType)
		{
			included = new TypeList(1);
			included.Add(includeType);
		}

		public ObjectTypeFilter(TypeList includeTypes)
		{
			included = includeTypes;
		}

		#endregion Constructors 

		#region Properties (5) 

		public TypeList IncludeTypes
		{
			get
			{
				if (included == null)
				{
					included = new TypeList();
				}
				return included;
			}
		}

		/// <summary>
		/// True once the list exists, even when it is empty.
		/// </summary>
		public bool HasIncludeTypes
		{
			get
			{
				return included != null;
			}
		}

		public TypeList IgnoreTypes
		{
			get
			{
				if (ignored == null)
				{
					ignored = new TypeList();
				}
				return ignored;
			}
		}

		public bool HasIgnoreTypes
		{
			get
			{
				return ignored != null;
			}
		}

		public bool CheckBaseTypes
		{
			get
			{
				return checkBaseTypes;
			}
			set
			{
				checkBaseTypes = value;
			}
		}

		#endregion Properties 

		#region Methods (2) 

		public bool Matches(BaseObject baseObject)
		{
            if (baseObject == null)
            {
                return false;
            }

			Type baseObjectType = baseObject.GetType();

			if (ignored != null)
			{
				foreach (Type ignoredType in ignored)
				{
					if (Equals(baseObjectType, ignoredType))
					{
						return false;
					}
				}
			}

			if (included != null)
			{
				int includedTypesCount = included.Count;

				if (includedTypesCount > 0)
				{
					foreach (Type includedType in included)
					{
						if (Equals(baseObjectType, includedType))
						{
							return true;
						}
					}

					return false;
				}
			}

			return true;
		}

		/// <summary>
		/// Example: with Y derived from X and X listed, Y matches when checkBaseTypes is true and
		/// does not match when it is false.
		/// </summary>
		private bool Equals(Type type, Type baseType)
		{
			if (checkBaseTypes)
			{
				return (type == baseType) ||
					type.IsSubclassOf(baseType);
			}
			return !(type != baseType);
		}


		#endregion Methods 
	}
}
