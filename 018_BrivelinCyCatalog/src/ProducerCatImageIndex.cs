/*
 * Consecutive zero-based indexes for category, company, internet, information and product images.
 */
namespace Brivelin.CyCatalog
{
	internal enum ProducerCatImageIndex
	{
		Category		= 0,
		Company			= 1,
		Internet		= 2,
		Information		= 3,
		Product			= 4
	}
}
