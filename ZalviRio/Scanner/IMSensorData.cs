using System;
using ZalviRio.Math;
using ZalviRio.Point;

namespace ZalviRio.Scanner
{
  #region enum

  // ReSharper disable once InconsistentNaming
  public enum MSensorDataTypeEnum
  {
    /// <summary>
    /// Marks whether this packet ends the acquisition and, if so, why.
    /// </summary>
    IsNotLast = 0,
    IsLastBecauseRelease = 1,
    IsLastBecauseValidate = 2
  }

  #endregion

  public interface IMSensorData : IWrapper
  {
    void SetSensorDataType(MSensorDataTypeEnum iSensorDataType);

    // Use these function to know if the data corresponds whether 
    // to the laser center (normal case) or during the validate
    // (special case when another call to GetXXXX with restart from
    // the beginning will result in being given a NULL pointer)
    MSensorDataTypeEnum GetSensorDataType();

    /// <summary>
    /// Shortcut for GetSensorDataType() == IsLastBecauseValidate.
    /// </summary>
    bool GetIsLastBecauseValidate();

    bool GetIsLastBecauseRelease();

    // Index of the stored data packet since the beginning of the acquisition
    void SetDataIndex(uint DataIndex);

    uint GetDataIndex();

    /// <summary>
    /// Position and direction are nullable so a packet may carry no sensor pose.
    /// </summary>
    void SetSensorPosition(MGPointT<double>? SensorPosition);

    MGPointT<double>? GetSensorPosition();

    /// <summary>
    /// The direction is expected to be normalized already.
    /// </summary>
    void SetSensorDirection(MGVectorT<double>? NormalizedVectorSensorDir);

    MGVectorT<double>? GetSensorDirection();

    // Rigid Body transform
    void Transform(IMMatrix3x4 MatToMult);
  }
} // namespace
