namespace Brivelin.CyAEC.Elements
{
    /// <summary>Sub-type of a window's property set (the properties are made with sub-type 0).</summary>
    public enum BWindowSubType
    {
        DefaultWindow = 0
    }

    /// <summary>Sub-type of an opening's text property set (sill texts are made with sub-type 0).</summary>
    public enum BTextSubType
    {
        DefaultText = 0
    }

    /// <summary>Sub-types of property sets a switch over BaseObjectSubType compares (a floor's are made with 0).</summary>
    public static class BaseObjectSubType
    {
        public const int BaseFloorProps = 0;
    }
}
