/*
 * Delegate signatures for catalog events, each taking the sender plus an event-args type for
 * visibility changes, files, address searches or producer searches.
 */
using Brivelin.CyCatalog.Addresses;
using Brivelin.CyCatalog.ProducerCatalog;

namespace Brivelin.CyCatalog
{
	public delegate void CatalogVisibilityEventHandler(object sender, CatalogVisibilityEventArgs e);
	public delegate void FileEventHandler(object sender, CatalogFileEventArgs e);
}

namespace Brivelin.CyCatalog.Addresses
{
	public delegate void AddressCatalogSearchHandler(object sender, AddressCatalogSearchEventArgs e);
}

namespace Brivelin.CyCatalog.ProducerCatalog
{
	public delegate void ProducerCatalogSearchHandler(object sender, ProducerCatalogSearchEventArgs e);
}
