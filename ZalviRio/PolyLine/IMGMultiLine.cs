/*
 * Declares the contract for a polyline object that extends IMGComp. It covers editing its ordered
 * points (insert, remove, close, reverse, cut) and queries against planes, length, area and
 * bounding box. It also covers rigid transforms, resampling, smoothing and filtering, and
 * attaching vectors to point indices. Many members return an int or short code, and results other
 * than that code come back through ref or out parameters. Point indices are uint throughout.
 */
using System;
using System.Collections.Generic;
using ZalviRio.Cloud;
using ZalviRio.Feature;
using ZalviRio.General;
using ZalviRio.Math;
using ZalviRio.Mesh;
using ZalviRio.Point;

namespace ZalviRio.PolyLine
{
  public interface IMGMultiLine : IMGComp
  {
    void Clear();

    MULongIndex GetCloud(IMGCloud oCloud);

    void Swap(IMGMultiLine GMultiLineToSwap);

    /// <summary>
    /// InsertFirst and InsertLast each take one point plus an optional AbsoluteAccuracy that is
    /// 0.0f when the caller omits it; Insert takes two points with the same optional accuracy.
    /// </summary>
    int InsertFirst(MGPointT<double> Point_To_Copy, float AbsoluteAccuracy = 0.0f);

    int InsertLast(MGPointT<double> Point_To_Copy, float AbsoluteAccuracy = 0.0f);

    int Insert(MGPointT<double> P1_To_Copy, MGPointT<double> P2_To_Copy, float AbsoluteAccuracy = 0.0f);

    void RemoveLast();

    void RemoveFirst();

    void Close();

    bool InSamePlane(MGVectorT<double> iVector);

    bool InSamePlane(IMGFeature other);

    bool InSamePlane(IMGMultiLine iLine);

    /// <summary>
    /// GetPoint and VectorGet return nullable values, so callers have to handle the case where no
    /// value comes back; FirstPt and LastPt return a non-nullable point.
    /// </summary>
    MGPointT<double>? GetPoint(uint Index);

    void Translate(MGVectorT<double> VectorToAdd);

    void Transform(IMMatrix3x4 MatToMult);

    uint GetNumber();

    MGPointT<double> FirstPt();

    MGPointT<double> LastPt();

    /// <summary>
    /// Both the normal and a point on the plane are written into the caller's variables through
    /// ref, in addition to the int result.
    /// </summary>
    int GetNormal(ref MGVectorT<double> TheNormal, ref MGPointT<double> PtPlane);

    short IsPlanar();

    bool IsClosed();

    int SaveAscLine(string AscFileName);

    void Reverse();

    int Cut(MGPointT<double> iPoint, int iOption);

    int RemoveIdenticalSegments(IList<IMGMultiLine> oSeparateMult);

    int Projection(MGPointT<double> Ptplan, MGVectorT<double> NormalPlan, MGVectorT<double>? ProjDir);

    short GetAllSectionsOnPoly(IMGPolyhedron ProjPoly, MGVectorT<double> ProjDir, IMGMultiLine oMultiline);

    double GetPerimeter();

    double GetLength();

    double GetPerim2D();

    double GetArea(MGVectorT<double> ProjDir);

    int IsInside(MGPointT<double> PointToTest, MGVectorT<double> ProjDir, short TurningWay);

    void ChangeStart(uint IndexNumber);

    int GetBoundingBox(ref MGPointT<double> TheLowerPoint, ref MGPointT<double> TheUpperPoint);

    /// <summary>
    /// Besides its short result, Smoothing hands back text through the out ExceptionMessage
    /// parameter, which the caller must receive.
    /// </summary>
    short Smoothing(float Para1, int SmoothIntens, int SmoothingType, float MaxiDeviation, out string ExceptionMessage);

    /// <summary>
    /// On an IMGMultiLine reference, GetType() binds to this int-returning member rather than
    /// System.Object.GetType, so callers wanting the runtime type must cast to object first.
    /// </summary>
    int GetType();

    int GetGradientRange(ref float ValMin, ref float ValMax);

    int VectorAttach(uint Ind, MGVectorT<double> Vector);

    int VectorDetach(uint Ind);

    MGVectorT<double>? VectorGet(uint Ind);

    int GetTangentMean(ref MGVectorT<double> TheTangent, uint IndexSeg, double Coef, bool InterpolateOnSegments = true);

    int CurvilinearPoint(double CurvilinearDistance, uint StartingIndex, ref MGPointT<double> PointResult, ref uint IndexSeg, ref double Coef);

    int CircleExtract(MGPointT<double> PtClicked, ref MGPointT<double> CircleCenter, ref double CircleRadius, ref MGVectorT<double> CircleNormal, out string MessageError);

    int ReSample(uint NbPoint, bool iMustSmooth = true);

    int ReSampleMaxLength(float MaxLength);

    short RemovePoint(uint iIndex);

    short RemoveTabPoint(uint[] indexTable);

    uint RemoveNullSegments();

    /// <summary>
    /// ioNbPoint is passed by ref so the method can change the caller's count; when omitted, the
    /// callback is null, iMaxDeviation is double.MaxValue and iOption is 1U.
    /// </summary>
    int Reduce(ref uint ioNbPoint, ProgressDelegate iTheThermo = null, double iMaxDeviation = double.MaxValue, uint iOption = 1U);

    int Filter(float iSegmentMaxLength, float iCordalError);

    int Straighten90(float iThreshold);

    int BestRectangle(IMFSquareSlot oBestRectangle);

    int AdaptNumberOfPoint(IMGMultiLine iSecondLine, float iMinDistance);

    int FilterRadius(float Radius);

    short FilterDirection(MGVectorT<double> FiltVector, IMGMultiLine PointerToResult = null);

    int MedianLine(IList<IMGMultiLine> _iTableMulti, uint _iNbPt = 0);

  }
}
