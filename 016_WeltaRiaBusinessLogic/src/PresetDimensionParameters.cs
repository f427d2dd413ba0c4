namespace WeltaRia.BusinessLogic {
  /// <summary>
  /// Dimensions to fill in ahead of time, with the role they go into and the measurement type they
  /// use.
  /// </summary>
  public class PresetDimensionParameters {
    // What role should the dimension(s) be filled into?
    public NomenclatureRoles Role { get; set; }
    public DimensionList ConfigurationDimensions { get; set; }
    public CommonLibrary.ManufacturerMeasurementTypes MeasurementType { get; set; }
  }
}
