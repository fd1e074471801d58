namespace A
{
    /// <summary>
    /// Kind of a 3D boundary face, numbered as eIFemBoundaryType and as the type codes of the
    /// boundary files: none, fixed temperature, heat flux or convection through a surface
    /// coefficient to an ambient temperature.
    /// </summary>
    enum FemBoundaryKind
    {
        None = 0,
        FixedTemperature = 1,
        HeatFlux = 2,
        Convection = 3,
    }
}
