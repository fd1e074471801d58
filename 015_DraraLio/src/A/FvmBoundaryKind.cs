namespace A
{
    /// <summary>
    /// Kind of an FVM boundary: adiabatic, fixed temperature, imposed heat flux or convection
    /// through a surface resistance.
    /// </summary>
    enum FvmBoundaryKind
    {
        Adiabatic = 0,
        FixedTemperature = 1,
        HeatFlux = 2,
        Convection = 3,
    }
}
