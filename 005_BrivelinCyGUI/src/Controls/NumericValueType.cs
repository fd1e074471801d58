namespace Brivelin.CyGUI.Controls
{
	/// <summary>
	/// Selects the unit kind a numeric control shows and converts.
	/// </summary>
	public enum NumericValueType
	{
        Common,
        Length,
        Angle,
        Percentage,
        Density,
        WeightDensity,
        ThermalConductivity,
        ThermalCapacity,
        Stress,
        Ratio,
        Area,
        Volume,   
        CustomHatchDistance,
        // names of other versions the 013 files use: same-meaning values, the rest added at the end.
        InputUnitsOnly,
        // names of another version
        Distance = Length,
        AbsoluteLength = Length,
        // names of another version 010 uses
        DOUBLE = Common,
        Double = Common,
        Float = Common,
        Metric = Length,
        Meter = Length,
        Lambda = ThermalConductivity,
        IndicatorMax,
        // names of another version 024 uses
        Base = Common,
        LENGTH = Length,
        Lenght = Length,
        Metrisch = Length,
        Width = Length,
        HeatTransmittanceCoefficient,
        ReadOnly,
        Factor = Common,
        MentionedToMinValue = Common,
        Scaled = Length
	}
}
