Imports System.IO
Imports IppDMSServiceLibraryNS.IppDmsNS
Imports IppDMSServiceLibraryNS.IppDMSwh
Imports Xunit

' An inspection plan (Plan.xml, hand-written) read through 012's XML model: the elements,
' tolerances and QCs come back as the subclasses their xsi:type names.
Public Class InspectionPlanTests
    ''' <summary>
    ''' Plan.xml is looked up beside the test assembly, so it must be copied to the build output.
    ''' </summary>
    Private Shared ReadOnly PlanFile As String = Path.Combine(Path.GetDirectoryName(GetType(InspectionPlanTests).Assembly.Location), "Plan.xml")

    ''' <summary>
    ''' CheckPlan holds the expected content for loading, round trip and IPlan. Every path is judged
    ''' by the same values, in document order.
    ''' </summary>
    Private Shared Sub CheckPlan(plan As InspectionPlan)
        Assert.Equal("PLAN_1", plan.name)
        ' The indexes used below depend on these five elements keeping their order in the file.
        Assert.Equal(5, plan.IPE.Length)

        Dim hole = Assert.IsType(Of IPE_RoundHole)(plan.IPE(0))
        Assert.Equal("ipe-h1", hole.SystemID.uuid)
        Assert.Equal("round hole", hole.Description)
        Assert.Equal(8.5, hole.Diameter)
        Assert.Equal(30.0, hole.Origin.z)
        Assert.Equal(1.0, hole.MainAxis.z)

        ' A threaded hole is a round hole: its diameter is read through IPE_RoundHole.
        Dim threaded = Assert.IsType(Of IPE_ThreadedHole)(plan.IPE(1))
        ' The casts show that Diameter and MainAxis are reached through the base types.
        Assert.Equal(6.0, DirectCast(threaded, IPE_RoundHole).Diameter)
        Assert.Equal(-1.0, DirectCast(threaded, IPE_Hole).MainAxis.z)

        Dim line = Assert.IsType(Of IPE_Line)(plan.IPE(2))
        Assert.True(line.Use_Left)
        Assert.False(line.Use_Right)
        Assert.Equal(1.0, line.MainAxis.x)

        Dim dist = Assert.IsType(Of IPE_Distance)(plan.IPE(3))
        Assert.True(dist.CalculatedElement)
        Dim calc = Assert.Single(dist.Calculation_NominalElement)
        Assert.Equal("IPP_DISTANCE", calc.Operation)
        ' The first IPE_Geometric_ref of each operand is taken in order, so the operands must stay
        ' in file order.
        Assert.Equal({"ipe-h1", "ipe-h2"}, calc.Operand.Select(Function(o) o.IPE_Geometric_ref(0).uuid).ToArray())

        Dim group = Assert.IsType(Of IPE_Group)(plan.IPE(4))
        Assert.Equal(2, group.IPE_ref.Length)

        Dim tolD = Assert.IsType(Of Tol_Diameter)(plan.Tolerance(0))
        Assert.Equal(-0.1D, tolD.Criterion.LowerToleranceValue)
        Assert.Equal(0.2D, tolD.Criterion.UpperToleranceValue)
        ' QCSingle reads the limits of every axis position through Tol_AxisPos.
        Dim tolX = Assert.IsAssignableFrom(Of Tol_AxisPos)(plan.Tolerance(1))
        ' IsAssignableFrom accepts any subclass, and IsType then pins the exact one.
        Assert.IsType(Of Tol_AxisPos_X)(tolX)
        Assert.Equal(0.5D, tolX.Criterion.UpperToleranceValue)
        ' ... and of every form tolerance through Tol_Form.
        Dim tolC = Assert.IsAssignableFrom(Of Tol_Form)(plan.Tolerance(2))
        Assert.IsType(Of Tol_Circularity)(tolC)
        Assert.Equal(0.05D, tolC.Criterion.ToleranceValue)
        Assert.Equal("MAX", tolC.Criterion.MinMax)

        Dim qc = Assert.IsType(Of QC_Single)(plan.QC(0))
        Assert.Equal("tol-d", qc.Tolerance_ref.uuid)
        Assert.Equal("D", qc.GeoObjectDetail(0))
        Assert.IsType(Of QC_Group)(plan.QC(1))
    End Sub

    <Fact>
    Public Sub LoadsThePlanWithTypedElements()
        Dim plan As InspectionPlan = Nothing
        Dim ex As Exception = Nothing
        ' This overload returns False and hands back the exception instead of throwing. The
        ' exception text becomes the failure message.
        Assert.True(InspectionPlan.LoadFromFile(PlanFile, plan, ex), If(ex Is Nothing, "", ex.ToString()))
        CheckPlan(plan)
    End Sub

    <Fact>
    Public Sub SavedPlanLoadsAgain()
        Dim saved As String = Path.Combine(Path.GetTempPath(), "IppDmsPlan_" & Guid.NewGuid().ToString("N") & ".xml")
        Try
            InspectionPlan.LoadFromFile(PlanFile).SaveToFile(saved)
            Dim text As String = File.ReadAllText(saved)
            ' Subclasses must be saved with their xsi:type. Without it, a reload would give base
            ' types and the IsType checks would fail.
            Assert.Contains("xsi:type=""IPE_ThreadedHole""", text)
            Assert.Contains("xsi:type=""Tol_AxisPos_X""", text)
            ' Reading from a string and reading from a file are both checked against the same
            ' expectations.
            CheckPlan(InspectionPlan.Deserialize(text))
            CheckPlan(InspectionPlan.LoadFromFile(saved))
        Finally
            ' Finally removes the temporary file even when an assertion fails.
            File.Delete(saved)
        End Try
    End Sub

    <Fact>
    Public Sub AnotherDocumentIsNoPlan()
        Dim plan As InspectionPlan = Nothing
        Dim ex As Exception = Nothing
        ' A serialized IPE_Line is not a plan. Deserialize reports this with False, a plan of
        ' Nothing and an InvalidOperationException.
        Assert.False(InspectionPlan.Deserialize(New IPE_Line().Serialize(), plan, ex))
        Assert.Null(plan)
        Assert.IsType(Of InvalidOperationException)(ex)
    End Sub

    ' The reader of the plan (006's ClsEinlesenIppDMS) takes IPlan.InspectionPlan and adds to the
    ' dictionaries, so they exist and are empty after loading.
    <Fact>
    Public Sub IPlanHoldsTheLoadedPlan()
        Dim iplan As IPlan = IPlan.LoadFromFile(PlanFile)
        CheckPlan(iplan.InspectionPlan)
        ' Casting to the non-generic ICollection lets dictionaries of different types share one
        ' loop. A dictionary that is Nothing would throw at Count, so the check also shows that
        ' each dictionary exists.
        For Each d As ICollection In New ICollection() {iplan.ToleranceDict, iplan.QCDict, iplan.QCSingleDict, iplan.QCGroupDict, iplan.IPEGeometricDict, iplan.IPEGroupDict}
            Assert.Equal(0, d.Count)
        Next
    End Sub
End Class
