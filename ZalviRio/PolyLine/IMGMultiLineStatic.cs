/*
 * Declares polyline operations not tied to one instance. These include computing a neutral axis
 * and a help line over an IMGComp, and reading and writing lists of polylines as Mli or ASCII
 * files. They also include chaining lists, extracting an outer contour, dropping points far from a
 * given point, and relating two polylines. Results come back as polyline lists, numeric codes, or
 * values written through ref and out parameters.
 */
using System.Collections.Generic;
using ZalviRio.Cloud;
using ZalviRio.Feature;
using ZalviRio.General;
using ZalviRio.Math;
using ZalviRio.Point;

namespace ZalviRio.PolyLine
{
  public interface IMGMultiLineStatic
  {
    /// <summary>
    /// Takes the inputs of both ComputeHelpLineForNeutralAxis and ComputeNeutralAxis in one call;
    /// every argument after oNeutralAxis is optional, defaulting to zero, 0.0f or null.
    /// </summary>
    int ComputeNeutralAxisAndOrHelpLine(IMGComp iComp, IMGMultiLine oNeutralAxis, int iOption = 0, IMMFeature ioFeatureToCompute = null, IMGMultiLine iHelpLine = null, float iSectionPlaneThickness = 0.0f, int iNbSection = 0, float iDistFirstPoint = 0.0f, ProgressDelegate iThermo = null);

    /// <summary>
    /// ioApproximatedDiameter is passed by ref, so the caller's variable can be changed by the
    /// call.
    /// </summary>
    int ComputeHelpLineForNeutralAxis(IMGComp iComp, IMGMultiLine oHelpLine, bool iSmoothComputedHelpLine, bool iIsComplexShape, ref float ioApproximatedDiameter, ProgressDelegate iThermo = null);

    int ComputeNeutralAxis(IMGComp iComp, IMGMultiLine oNeutralAxis, IMGMultiLine iHelpLine, IMMFeature ioFeatureToCompute, bool iIsComplexShape = false, bool iApproximatedValuesAreAccurate = false, float iSectionPlaneThickness = 0.0f, int iNbSections = 0, float iDistFirstPoint = 0.0f, ProgressDelegate iThermo = null);

    int SaveMliTable(IList<IMGMultiLine> MultiTable, string MliFileName, ProgressDelegate TheThermo);

    IList<IMGMultiLine> LoadMliTable(string MliFileName, ProgressDelegate TheThermo = null);

    IList<IMGMultiLine> LoadAscii(string FileName, int Option);

    int SaveAscTable(IList<IMGMultiLine> MultiTable, string AscFileName, ProgressDelegate TheThermo);

    /// <summary>
    /// ViewDirection and PointOnPlane are nullable, and any error text is returned through the out
    /// ExceptionMessage parameter.
    /// </summary>
    IList<IMGMultiLine> ContourExtern(IList<IMGMultiLine> ThePolylines, MGVectorT<double>? ViewDirection, MGPointT<double>? PointOnPlane, short OutputType, ProgressDelegate TheThermo, out string ExceptionMessage);

    IList<IMGMultiLine> Chain(IList<IMGMultiLine> iMultiTable, double iAccuracy);

    int DeletePointFarAway(IList<IMGMultiLine> MultiTable, MGPointT<double> Pt, double maxDist);

    /// <summary>
    /// NearestIntersectionPt and MakePerpendicular both return uint and write a rotation point and
    /// an intersection point through ref.
    /// </summary>
    uint NearestIntersectionPt(IMGMultiLine _iFixedMulti, IMGMultiLine _iMoveMulti, ref MGPointT<double> _oRotatePt, ref MGPointT<double> _oIntersectionPt);

    uint MakePerpendicular(IMGMultiLine _iFixedMulti, IMGMultiLine _ioMoveMulti, ref MGPointT<double> _oRotatePt, ref MGPointT<double> _oIntersectionPt);

    bool IsEqual(IMGMultiLine iMult1, IMGMultiLine iMult2, float iAccuracy = 0.0f);
  }
}
