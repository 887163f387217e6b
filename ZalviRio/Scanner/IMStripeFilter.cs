namespace ZalviRio.Scanner
{
  /// <summary>
  /// Removes unreliable points from a stripe using the thresholds and MOptions bits given to Init.
  /// </summary>
  public interface IMStripeFilter : IWrapper
  {
    // iMinNumberOfConsecutivePoints = 10
    // iHoleSize = 0.0 if none
    // iAngleSlopeChange = 20.0
    // iAngleScanDir = 60.0 Ignored if infinite
    // iHalfLifeLength = 0 if no smoothing
    // iMaxDist = +1e30 if unknown (mandatory when iSmallRadius > 0)
    //
    // iOptionMask: MOptions.None
    //             or combination |:
    //             IsEdgePtMov = normal points where the slope changes too much 
    //             IsGradientLength = points due to gradient from very long to very short distances
    //             IsGradientEnd = out of sensor distance readings within the valid measurement range
    //             IsRandomized = randomly choose occupant point: iSmallRadius MUST NOT be equal to zero
    //             IsLaserPoint = the laser point is shot not only at the camera, but also in the scanning direction.
    //             IsMechanical = the mechanical filter is applied
    //             MakeSharpEdge = when the scan angle is small and the sensor nose reaches an edge, the edge distance must be dilated
    void Init(double iHoleSize, uint iMinNumberOfConsecutivePoints, double iAngleSlopeChange, double iAngleScanDir, double iHalfLifeLength, double iDeviation, double iMaxDist, uint iOptionMask, double iMinLen = 0.0, double iSmallRadius = 0.0);

    /// <summary>
    /// Flat double arrays, three coordinates per point presumably; iNbPoint counts points. The
    /// filtered count and edge-point count come back through the ref arguments.
    /// </summary>
    short FilterStripe(double[] iStripePoints, uint iNbPoint, double[] oFilteredPoints, ref uint oNbFilteredPoints, short[] oPacketPtIndx, ref uint oNbEdgPnt, double[] iScanningDirection);

    bool ShootingLaserPointOptionGet();

    /// <summary>
    /// Same setting as the IsLaserPoint bit of the Init option mask.
    /// </summary>
    void ShootingLaserPointOptionSet(bool ShootingLaserPointOption);

    /// <summary>
    /// Object form of FilterStripe; the result is written into OutputStripe.
    /// </summary>
    short FilterStripe(IMStripeData InputStripe, IMStripeData OutputStripe);
  }

  // ReSharper disable once InconsistentNaming
  public interface IMStripeFilterStatic
  {
    /// <summary>
    /// Converts a signed index, as stored in the short packet index array, to its unsigned form.
    /// </summary>
    uint GetUnsignedIndex(int SignedIndex);
  }
} // namespace
