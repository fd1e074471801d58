/*
 * Product and company names, each with a link and link text, plus raw PDF bytes, all settable.
 */
namespace Brivelin.CyGUI.Controls
{
    public interface IProductDetails
    {
        string Product { get; set; }
        string ProductLink { get; set; }
        string ProductLinkText { get; set; }
        string Company { get; set; }
        string CompanyLink { get; set; }
        string CompanyLinkText { get; set; }
        byte[] PdfData { get; set; }
    }
}
