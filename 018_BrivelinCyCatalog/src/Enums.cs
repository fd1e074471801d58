/*
 * Enumerations shared across the catalog namespaces: flag sets that combine with bitwise OR, and
 * integer-backed choices for active category, working status, postal-code search range, producer
 * filters, catalog filters and chunk-data operations.
 */
using System;

namespace Brivelin.CyCatalog
{
	[Flags]
	public enum SuppressedDialogFlags
	{
		None		= 0,
		Object		= 1,
		Material	= 2,
		Textures	= 4
	}

	public enum ActiveCategory : int
	{
		Catalog = 0,
		DataBase = 1,
		Addresses = 2
	}
}

namespace Brivelin.CyCatalog.Addresses
{
	public enum WorkingStatus : int
	{
		SelfEmployed = 0,
		Employed = 1,
		Unknown = 2
	};

	public enum PostalCodeSearchOption : int
	{
		All = 0,
		LowerLimit = 1,
		UpperLimit = 2,
		/// <summary>
		/// Numerically 3 equals LowerLimit (1) OR UpperLimit (2).
		/// </summary>
		LowerUpperLimit = 3
	}
}

namespace Brivelin.CyCatalog.ProducerCatalog
{
	public enum ProducerFilterType
	{
		TextPhrase = 1,
		LowerPostalCode = 2,
		UpperPostalCode = 4
	}
}

namespace Brivelin.CyCatalog.ChunkData
{
	public enum ChunkDataOperationType : int
	{
		None = 0,
		Add = 1,
		AddReplace = 2,
		Replace = 3,
		Remove = 4
	}
}

namespace Brivelin.CyCatalog.ProducerCatalog
{
	public enum CatalogFilter : int
	{
		Textphrase = 0,
		MaxPrice = 1,
		MinPrice = 2
	}

	/// <summary>
	/// Textphrase is 1 here but 0 in CatalogFilter, so casting between the two by value does not
	/// match names.
	/// </summary>
	public enum CatalogFilterEnum : int
	{
		None = 0,
		Textphrase = 1,
		Category = 2,
		Producer = 3,
		Product = 4
	}
}
