using System.Collections.Generic;
using ZalviRio.Cloud;
using ZalviRio.Math;
using ZalviRio.Mesh;

namespace ZalviRio.Scanner
{
   /// <summary>
   /// Result of testing a stripe against the grids already filled; only CompatibleStripe means it
   /// may be added.
   /// </summary>
   public enum MGridStripeInsertion
  {
    CompatibleStripe = 0, // Good

    IncompatibleEndingStripe = 1, // incompatible with already inserted grid stripes, because ending stripe
    IncompatibleStripeDirection = 2, // incompatible because scanning direction differs too much

    /// <summary>
    /// Third reason a stripe can be refused, besides an ending stripe and a scanning direction that
    /// differs too much.
    /// </summary>
    IncompatibleStripeMovement = 3,

    InvalidStripe = 255
  }

  // ReSharper disable once InconsistentNaming
  public interface IMIGridTable : IWrapper
  {    
    /// <summary>
    /// iMaxGridAngle limits how far the stripe direction may differ from the grid's direction.
    /// </summary>
    MGridStripeInsertion IsCompatible(IMStripeData iStripe, double iMaxGridAngle);

    bool AddStripe(IMStripeData iStripe);

    uint GetNumberOfGrids();

    double GetGridSize();

    int GetSmoothingFactor();

    double GetMaxMergingDist();

    /// <summary>
    /// Discards underpopulated grids once all compatible stripes are added; progress is reported as
    /// a percentage.
    /// </summary>
    void ValidateCurrentGrid(IMGCloud ioCloudToEvaluate = null, ProgressDelegate ipThermo = null /* send percentage done to ipThermo */);

    void MergeCurrentGrid();

    uint GetAllValidPolys(IList<IMGPolyhedron> oPolys, bool iAttachExtraDataOnVertices = false, ProgressDelegate ipThermo = null);

    /// <summary>
    /// iOnlyChanged restricts the output to polyhedra changed since the last call.
    /// </summary>
    uint GetAllPolys(IList<IMGPolyhedron> oPolys, bool iOnlyChanged, bool iAttachExtraDataOnVertices = false, ProgressDelegate ipThermo = null);

    uint GetAllValidClouds(IList<IMGCloud> oClouds, ProgressDelegate ipThermo = null);

    /// <summary>
    /// Pair with Undo to roll back stripe additions made after this call.
    /// </summary>
    void SaveUndo();

    void Undo();

    bool AreGridsValid();  // check whether the clouds are valid

    // detetect misaligned stripes, convenience function
    bool IsMisaligned(IMStripeData iStripe, double iMaxDistToGrid, double iMaxCosAngle);

  }
} // namespace
