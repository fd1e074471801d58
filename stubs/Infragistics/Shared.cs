// Stand-in for Infragistics.Shared: the base of the sub-objects the designer fills from resources.
namespace Infragistics.Shared
{
    public abstract class SubObjectBase
    {
        /// <summary>Names the sub-objects whose localized resources the designer applies; kept as given.</summary>
        public string ForceApplyResources { get; set; }
    }
}
