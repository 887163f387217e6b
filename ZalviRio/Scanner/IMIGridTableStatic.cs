namespace ZalviRio.Scanner
{
  #region enum

  // ReSharper disable once InconsistentNaming
  public enum MOptions
  {
    /// <summary>
    /// Bit flags for IMStripeFilter.Init; combine them with "|".
    /// </summary>
    None = 0,
    IsEdgePtMov = 1 << 0,
    IsGradientLength = 1 << 1,
    IsGradientEnd = 1 << 2,
    IsRandomized = 1 << 3,
    IsLaserPoint = 1 << 4,
    IsMechanical = 1 << 5,
    MakeSharpEdge = 1 << 6,
    /// <summary>
    /// The three filter bits shifted up by 7: IsEdgePtMov becomes 1 &lt;&lt; 7, IsGradientLength 1
    /// &lt;&lt; 8, IsGradientEnd 1 &lt;&lt; 9.
    /// </summary>
    FilterOptions = (IsEdgePtMov | IsGradientLength | IsGradientEnd) << 7,
  }

  /// <summary>
  /// Bit flags passed to Create.
  /// </summary>
  public enum MGridOptionFlags
  {
    NoOption = 0,    
    /// <summary>
    /// Skipping merging allows grids that overlap and are invalid; iMaxMergingDistance then need
    /// not be &gt; 0.
    /// </summary>
    SkipMergingStep = 1 << 0,
  }
  #endregion

  /// <summary>
  /// Factory for grid tables; the Create arguments are the parameters used later by IsCompatible
  /// and ValidateCurrentGrid.
  /// </summary>
  public interface IMIGridTableStatic
  {
    //This creates grids which can then be populated by adding stripes. Only one stripe 
    //direction per grid is allowed. The grid size is specified by iGridSize, which is 
    //converted internally to a square area. Stripes are added to the grid by calling AddStripe.
    //When all compatible stripes have been added, any underpopulated 
    //grids are discarded by calling ValidateCurrentGrid.

    /// <summary> The size of a grid, which is specified by iGridSize, is converted internally to a square area</summary>
    /// <param name="iGridSize">size of the grid</param>
    /// <param name="iMaxTriangleAngle">maximum triangle angle</param>
    /// <param name="iMaxMergingDistance">1. The maximum distance for merging two grids around the same point. It must be > 0 unless iOptions contains MGridOptionFlags.SkipMergingStep.</param>
    /// <param name="iSmoothingFactor">1 The smoothing factor for the strip points.  0 means no smoothing, and the more &gt;0 is given, the more smoothing is applied.</param>
    /// <param name ="iExtendBorder">1</param>
    /// <param name="iOptions">MGridOptionFlags.NoOption. Several options can be combined with "|".
    ///    MGridOptionFlags.NoOption:        no option.
    ///    MGridOptionFlags.SkipMergingStep: allow for invalid overlapping grids.</param>
    /// <returns>the grid table if successful, null otherwise or if invalid parameters.</returns>
    IMIGridTable Create(double iGridSize, double iMaxTriangleAngle, double iMaxMergingDistance = 1.0, int iSmoothingFactor = 1, int iExtendBorder = 1, MGridOptionFlags iOptions = MGridOptionFlags.NoOption);
  }
} // namespace
