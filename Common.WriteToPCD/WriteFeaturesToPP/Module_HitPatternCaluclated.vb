Imports System.Math
Imports Common.Math.WAI
Imports Common.ProcessINSFile.ProcessINSFile

Namespace WriteFeaturesToPP
''' <summary>
''' Builds the nominal measuring points of one hole or standard-part feature in CAD coordinates and
''' stores them in a new hit pattern on the feature. For enum values in the first listed group, the
''' feature's MP object computes the points. For every other feature, a Select Case on the strategy
''' name fills base-point lists around m_FeatureCenter, turning m_FeatureOrientVector to the needed
''' angles with Get_RotatedVectorInCADRefernce. Later loops project these base points along
''' TestCenter onto the calculation, depth, top and flipped planes and wrap them as hits, so the
''' strategy cases must run first and keep the hit order that the projection branches index by.
''' Get_RotatedVectorInCADRefernce turns one shared DmisMatrix and turns it back on each call,
''' reading the module field m_FeaturePCDLevelAxis for the axis. Both functions report exceptions
''' and then return Nothing or a new default Vektor3.
''' </summary>
Module Module_HitPatternCaluclated
    ''' <summary>
    ''' This builds the surface, feature, approach, alignment and top-plane hits for one feature in
    ''' CAD coordinates. It replaces curCSVFeature.Hitpattern and fills the lists of that hit
    ''' pattern in place.
    ''' </summary>
    Public Function Berechne_AlleVWLochPunkteInCADReference(curCSVFeature As Common.ProcessINSFile.ProcessINSFile.ClsCSVFeature, Cmd As PCDLRN.Command) As Common.ProcessINSFile.VWLochmessung.ClsVWLochMessung
        ' If an exception is caught the function returns Nothing, so callers must test the result.
        Berechne_AlleVWLochPunkteInCADReference = Nothing

        ' Everything below runs inside one Try, so a failed CType of Var1 or Var2, a missing
        ' standard part or a list index out of range all end in the Catch. By then the hit pattern
        ' assigned on the next line has already replaced the old one and keeps whatever lists were
        ' filled before the failure.
        Try
            ' A new hit pattern replaces the feature's previous one on every call, and every list
            ' filled below is taken from this new object.
            curCSVFeature.Hitpattern = New Common.ProcessINSFile.VWLochmessung.clsHitPattern(curCSVFeature)
            Dim VWLochMessung = curCSVFeature.Hitpattern.VWLochMessung

            ' The feature's enum value is tested first. Only features outside the listed group get
            ' past this point, and for them the string strategy name read further down picks the
            ' geometry.
            Select Case curCSVFeature.EnumVWMP
                Case ENUM_VWMP.TELRILIN_AA, ENUM_VWMP.TELRILIN_AB, ENUM_VWMP.TELRILIN_AC, ENUM_VWMP.TELRILIN_AD, ENUM_VWMP.TELRILIN_AE, ENUM_VWMP.TELRILIN_AF,
                                    ENUM_VWMP.TELRILIN_AG, ENUM_VWMP.TELRILIN_AH, ENUM_VWMP.TELRILIN_AI, ENUM_VWMP.TELRILIN_BA, ENUM_VWMP.TELRILIN_BB,
                                    ENUM_VWMP.TELRILIN_BC, ENUM_VWMP.TELRILIN_BD, ENUM_VWMP.TELRILIN_BE, ENUM_VWMP.TELRILIN_BF, ENUM_VWMP.TELRILIN_GA,
                                    ENUM_VWMP.TELRILIN_GB, ENUM_VWMP.TELRILIN_AC_TMW

                    ' These strategies are computed by the MP object. The result is taken from MP,
                    ' and none of the steps below run.
                    Call VWLochMessung.MP.BerechneMesspunkte()
                    Call VWLochMessung.MP.BerechneMoves()
                    ' This path returns MP.VWLochmessung, while the other path returns
                    ' curCSVFeature.Hitpattern.VWLochMessung, so callers receive whichever object
                    ' the chosen path yields.
                    Return VWLochMessung.MP.VWLochmessung
                Case Else
                    'Berechnung der TeilepunkteKS
                    'Spiralhit und Lagebestimmung
                    Dim VapBP = VWLochMessung.VapBP
                    ' The names ending in BP are lists of base points (VectorPoint) that the
                    ' strategy cases fill around m_FeatureCenter. The group that starts a few
                    ' lines down holds the finished hits that the projection loops build from
                    ' them.
                    Dim LagebestHitsBP = VWLochMessung.LagebestHitsBP
                    Dim PlaneOnTopBP = VWLochMessung.PlaneOnTopBP
                    Dim SurfHitsBP = VWLochMessung.SurfHitsBP
                    Dim FeatHitsBP = VWLochMessung.FeatHitsBP
                    Dim AlignHitsBP = VWLochMessung.AlignHitsBP

                    ' These lists receive clsVWHit objects. SurfHits is a clsVWSurfaceHits, which
                    ' also provides the VerifyPlaneHitsDirection call made after the surface loop.
                    Dim VapHits As Common.ProcessINSFile.VWLochmessung.clsVWHits = VWLochMessung.VapHits
                    Dim LagebestHits As Common.ProcessINSFile.VWLochmessung.clsVWHits = VWLochMessung.LagebestHits
                    Dim PlaneOnTopHits As Common.ProcessINSFile.VWLochmessung.clsVWHits = VWLochMessung.PlaneOnTopHits
                    Dim SurfHits As Common.ProcessINSFile.VWLochmessung.clsVWSurfaceHits = VWLochMessung.SurfHits
                    Dim FeatHits As Common.ProcessINSFile.VWLochmessung.clsVWHits = VWLochMessung.FeatHits
                    ' FeatureHitsAtMeasureDepth and its Center are filled only in the branch for
                    ' features with no standard part, or with a part of type BND or UNBEKANNT, and
                    ' there not for TELRILIN_LC.
                    Dim FeatureHitsAtMeasureDepth As Common.ProcessINSFile.VWLochmessung.clsVWHits = VWLochMessung.FeatureHitsAtMeasureDepth
                    Dim AlignHits As Common.ProcessINSFile.VWLochmessung.clsVWHits = VWLochMessung.AlignHits

                    ' Both values come from the current command and must be read before the
                    ' strategy cases. m_TheoProbeRad feeds the cap nut spacer and the rectangle
                    ' offsets.
                    m_TheoProbeRad = Schreibe_DMISLikeToPP.GetCurrentTheoProbeRad(Cmd)
                    m_Prehit = Schreibe_DMISLikeToPP.GetCurrentPrehit(Cmd)

                    ' BerechnungsEbene is the calculation plane that most hits are first projected
                    ' onto. messEbene is the top plane for the PlaneOnTop hits, MeasureDepthEbene
                    ' is the depth plane for FeatureHitsAtMeasureDepth, and HitMeasureDepth is the
                    ' matching plane for the search depth.
                    Dim BerechnungsEbene As Plane
                    Dim messEbene As Plane
                    Dim HitMeasureDepth As Plane
                    Dim MeasureDepthEbene As Plane
                    'Das ist die Ebene in der die Berechnung stattfindet
                    curCSVFeature.MeasureDepth_LageErkennung = curCSVFeature.LochSuchlauftiefe 'Die Tiefe die an "SchruppSchlichten" übergeben wurde
                    ' BerechnungsEbene is chosen next, but the standard-part branches further down
                    ' can replace it with a plane at their own height. That replacement is the
                    ' plane the position and alignment hits then use.
                    BerechnungsEbene = New Plane()
                    messEbene = New Plane()
                    ' Every later Select Case compares this string with literal names. A name that
                    ' matches none of them reaches each Case Else and gets no base points from the
                    ' strategy cases.
                    Dim StrategyName As String = curCSVFeature.GetMessStrategyName
                    Select Case StrategyName

                        Case "TELRILIN_CD", "TELRILIN_DI", "TELRILIN_EI", "TELRILIN_GD", "TELRILIN_HD", "TELRILIN_II",
                        "TELRILIN_CK", "TELRILIN_DK", "TELRILIN_EK", "TELRILIN_GK", "TELRILIN_HK", "TELRILIN_IK"
                            ' For these strategies the calculation plane is perpendicular to the
                            ' feature normal, and SurfPlaneFlipped is not set here. The surface
                            ' and approach loops below still intersect with whatever
                            ' SurfPlaneFlipped the hit pattern carries.
                            BerechnungsEbene = New Plane(m_FeatureCenter, m_FeatureNormalVector)
                        Case Else
                            ' This plane is normal to m_PlaneNormalVector rather than
                            ' m_FeatureNormalVector. When the two differ, the projection lines
                            ' along TestCenter meet a plane parallel to the one SurfPlaneFlipped
                            ' uses.
                            BerechnungsEbene = New Plane(m_FeatureCenter, m_PlaneNormalVector)
                            'Die bei der Lagebestimmung berechneten Punkte an der Oberseite einer gespalteten Norm
                            'werden um die Materialdicke der Normen weiter nach unten verschoben
                            VWLochMessung.SurfPlaneFlipped = New Plane(m_FeatureCenter - curCSVFeature.PlaneVector * curCSVFeature.dThick, m_PlaneNormalVector)
                            ' The flipped plane's reference point is moved to where the line from
                            ' m_FeatureCenter along m_FeatureNormalVector cuts it. The point then
                            ' lies on the feature axis instead of straight below the center along
                            ' PlaneVector, while the plane itself stays the same.
                            Dim testline = New Line(m_FeatureCenter, m_FeatureNormalVector)
                            VWLochMessung.SurfPlaneFlipped.Point = Structures.Point3.IntersectLinePlane(testline, VWLochMessung.SurfPlaneFlipped)
                    End Select
                    ' TestCenter is the direction of every projection line built below. Several
                    ' strategy cases assign m_FeatureNormalVector to it again, which is the same
                    ' value.
                    Dim TestCenter As New Vektor3()
                    TestCenter = m_FeatureNormalVector
                    Structures.Vektor3.WinkelZwischen(m_PlaneNormalVector, TestCenter) '0 bedeutet TestCenter.z ist oben 180.0 es zeigt nach unten
                    ' Every rotation angle below is measured in the local frame returned by
                    ' Create_InternalDMISMatrix. That frame is built from TestCenter, the feature
                    ' center, the orient vector and the PCD level and rotate axes, and it replaces
                    ' the object created on this line.
                    Dim localKS As PCDLRN.DmisMatrix = CType(CreateObject("PCDLRN.DmisMatrix", ""), PCDLRN.DmisMatrix)
                    ' One local coordinate system is shared by every rotation below.
                    ' Get_RotatedVectorInCADRefernce rotates it and rotates it back on each call.
                    localKS = Module_DMISMatrix.Create_InternalDMISMatrix(TestCenter, m_FeatureCenter, m_FeatureOrientVector, m_FeaturePCDLevelAxis, m_FeaturePCDRotateAxis)
                    Dim ZAxisCenter = curCSVFeature.MathAttibutesMTA.PlaneVektorCAD
                    ' Example: PlaneVector (0,0,1) and MeasureDepth 3 give a plane 3 below the CAD
                    ' center. A flipped feature with dThick 2 and depth 0.5 uses 2 - 0.5 = 1.5
                    ' instead.
                    MeasureDepthEbene = New Plane(curCSVFeature.MathAttibutesMTA.FeatureCenterCAD - curCSVFeature.PlaneVector * curCSVFeature.MeasureDepth, curCSVFeature.PlaneVector)
                    ' HitMeasureDepth and MeasureDepthEbene are built here from the values as they
                    ' stand now. The sign flip of MeasureDepth and the later overrides of
                    ' MeasureDepth_LageErkennung do not move these two planes. Those changes only
                    ' reach the shifts applied further down.
                    HitMeasureDepth = New Plane(curCSVFeature.MathAttibutesMTA.FeatureCenterCAD - curCSVFeature.PlaneVector * curCSVFeature.MeasureDepth_LageErkennung, curCSVFeature.PlaneVector)

                    ' For features marked for flipping, the depth is counted from the far side of
                    ' the material. Both planes move to dThick minus the depth below
                    ' FeatureCenterCAD and replace the planes just built.
                    If curCSVFeature.IsMarkedForFlipVector Then
                        MeasureDepthEbene = New Plane(curCSVFeature.MathAttibutesMTA.FeatureCenterCAD - curCSVFeature.PlaneVector * (curCSVFeature.dThick - curCSVFeature.MeasureDepth), curCSVFeature.PlaneVector)
                        HitMeasureDepth = New Plane(curCSVFeature.MathAttibutesMTA.FeatureCenterCAD - curCSVFeature.PlaneVector * (curCSVFeature.dThick - curCSVFeature.MeasureDepth_LageErkennung), curCSVFeature.PlaneVector)
                    End If
                    'Jedem Feature mit Messrichtung oben oder unten wird sein richtiger MeasureDepth zugewiesen
                    Select Case StrategyName
                        ' For these strategies the sign test gives the same result either way. A
                        ' flipped feature gets MeasureDepth negated, for example 2 becomes -2, and
                        ' the search depth copies it. An unflipped feature keeps its MeasureDepth,
                        ' and the search depth is set equal to it.
                        Case "TELRILIN_HA", "TELRILIN_HB",
                                                        "TELRILIN_HD",
                                                        "TELRILIN_IG",
                                                        "TELRILIN_IH",
                                                        "TELRILIN_II",
                         "TELRILIN_HK", "TELRILIN_IK"
                            If curCSVFeature.MeasureDepth > 0 Then
                                If curCSVFeature.IsMarkedForFlipVector Then

                                    ' Negating MeasureDepth reverses the later shifts written as
                                    ' point minus MeasureDepth times TestCenter. Feature and
                                    ' alignment hits of a flipped feature therefore move along
                                    ' TestCenter rather than against it.
                                    curCSVFeature.MeasureDepth *= -1.0
                                    curCSVFeature.MeasureDepth_LageErkennung = curCSVFeature.MeasureDepth
                                Else

                                    curCSVFeature.MeasureDepth_LageErkennung = curCSVFeature.MeasureDepth
                                End If
                            Else
                                If curCSVFeature.IsMarkedForFlipVector Then

                                    curCSVFeature.MeasureDepth *= -1.0
                                    curCSVFeature.MeasureDepth_LageErkennung = curCSVFeature.MeasureDepth
                                Else

                                    curCSVFeature.MeasureDepth_LageErkennung = curCSVFeature.MeasureDepth
                                End If
                            End If
                        ' Every other strategy keeps MeasureDepth as read. Its search depth stays
                        ' the LochSuchlauftiefe copied at the start unless a later case resets it.
                        Case Else
                    End Select
                    ' This is the main geometry switch. Each case fills some of the BP lists
                    ' around m_FeatureCenter, and a case that leaves a list empty gets no hits of
                    ' that type from the loops after it.
                    Select Case StrategyName
                        ' The diameter comes from Var1 through CType, so empty or non-numeric text
                        ' throws and the method returns Nothing. There is no fallback here like
                        ' the one in the next case.
                        Case "TELRILIN_GA", "TELRILIN_GB", "TELRILIN_GD"
                            'Die Vektoren werden von der eingehaltenen Mitte zu den Lochrändern zeigen.
                            Dim Durchmesser As Double = CType(curCSVFeature.Var1, Double)
                            Dim Normal30 As New Vektor3, Normal90 As New Vektor3, Normal150 As New Vektor3
                            Dim Normal210 As New Vektor3, Normal270 As New Vektor3, Normal330 As New Vektor3
                            ' Each angle is negated before the call, so the six directions are the
                            ' orient vector turned by -30, -90 and so on to -330 in the sense of
                            ' LocalKS.RotateByAngle, one every 60 degrees.
                            Normal30 = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, -30)
                            Normal90 = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, -90)
                            Normal150 = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, -150)
                            Normal210 = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, -210)
                            Normal270 = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, -270)
                            Normal330 = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, -330)
                            ' Surface hits sit on the diameter at 30, 150 and 270 degrees, every
                            ' second one of the six directions, with vectors pointing away from
                            ' the center.
                            SurfHitsBP.Add(New VectorPoint(m_FeatureCenter + Durchmesser / 2 * Normal30, Normal30))
                            SurfHitsBP.Add(New VectorPoint(m_FeatureCenter + Durchmesser / 2 * Normal150, Normal150))
                            SurfHitsBP.Add(New VectorPoint(m_FeatureCenter + Durchmesser / 2 * Normal270, Normal270))

                            ' There are six feature hits, 60 degrees apart starting at 30, with
                            ' vectors pointing inward. The three surface hits at 30, 150 and 270
                            ' point outward.
                            FeatHitsBP.Add(New VectorPoint(m_FeatureCenter + Durchmesser / 2 * Normal30, -Normal30))
                            FeatHitsBP.Add(New VectorPoint(m_FeatureCenter + Durchmesser / 2 * Normal90, -Normal90))
                            FeatHitsBP.Add(New VectorPoint(m_FeatureCenter + Durchmesser / 2 * Normal150, -Normal150))
                            FeatHitsBP.Add(New VectorPoint(m_FeatureCenter + Durchmesser / 2 * Normal210, -Normal210))
                            FeatHitsBP.Add(New VectorPoint(m_FeatureCenter + Durchmesser / 2 * Normal270, -Normal270))
                            FeatHitsBP.Add(New VectorPoint(m_FeatureCenter + Durchmesser / 2 * Normal330, -Normal330))

                            Dim NormVector As New Vektor3
                            NormVector = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, -30)
                            ' The approach point uses the same 30-degree direction and radius as
                            ' the first surface hit, so both start from the same point before
                            ' their spacers are applied.
                            VapBP.Add(New VectorPoint(m_FeatureCenter + Durchmesser / 2 * NormVector, NormVector))
                            ' At a diameter of 10 or more the three surface hits are reused with
                            ' reversed vectors. Below 10, four hits are placed at 0, 90, 180 and
                            ' 270 degrees.
                            If Durchmesser >= 10 Then
                                For Each third In SurfHitsBP
                                    LagebestHitsBP.Add(New VectorPoint(third.Point, -third.Vector))
                                Next

                            Else 'Durchmesser < 10
                                Dim Normal0 As New Vektor3, Normal270B As New Vektor3
                                Dim Normal180 As New Vektor3, Normal90B As New Vektor3
                                Normal0 = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, 0)
                                Normal270B = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, -270)
                                Normal180 = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, -180)
                                Normal90B = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, -90)
                                Dim Rad As Double = Durchmesser / 2
                                ' The 90 and 270 degree hits use d/√3 instead of d/2. Example: d 8
                                ' gives 4 on the 0/180 axis and about 4.62 on the 90/270 axis.
                                Dim RadZ As Double = Durchmesser / Sqrt(3)
                                LagebestHitsBP.Add(New VectorPoint(m_FeatureCenter + Rad * Normal0, -Normal0))
                                LagebestHitsBP.Add(New VectorPoint(m_FeatureCenter + RadZ * Normal270B, -Normal270B))
                                LagebestHitsBP.Add(New VectorPoint(m_FeatureCenter + Rad * Normal180, -Normal180))
                                LagebestHitsBP.Add(New VectorPoint(m_FeatureCenter + RadZ * Normal90B, -Normal90B))

                            End If

                        ' This group tolerates an empty Var1. Durchmesser stays 0 unless
                        ' TELRILIN_LE finds a TELRILIN_DIAMETER parameter in MST, and with 0 every
                        ' point collapses onto m_FeatureCenter. A non-empty but non-numeric Var1
                        ' still throws in CType.
                        Case "TELRILIN_CA", "TELRILIN_CB", "TELRILIN_CD", "TELRILIN_CK", "TELRILIN_HA", "TELRILIN_HB", "TELRILIN_HD", "TELRILIN_LE"

                            Dim Durchmesser As Double
                            'Berechnung der eingehaltenen Mitte
                            If String.IsNullOrEmpty(curCSVFeature.Var1) Then
                                If StrategyName = "TELRILIN_LE" AndAlso curCSVFeature.MST IsNot Nothing Then
                                    ' FindParamValueByRolename looks the value up by role name. A
                                    ' Nothing or empty result leaves Durchmesser at 0, while text
                                    ' that is not a number throws in CType.
                                    Dim DiaTextDI As String = curCSVFeature.MST.FindParamValueByRolename("TELRILIN_DIAMETER")

                                    If Not String.IsNullOrEmpty(DiaTextDI) Then
                                        Durchmesser = CType(DiaTextDI, Double)
                                    End If

                                End If

                            Else
                                Durchmesser = CType(curCSVFeature.Var1, Double)
                            End If
                            ' The three surface hits lie every 120 degrees, at 0, 120 and 240, and
                            ' point away from the center. The four feature hits added next use a
                            ' different set, 0, 90, 180 and 270, and point toward the center.
                            Dim Normal0 As New Vektor3, Normal120 As New Vektor3, Normal240 As New Vektor3
                            Normal0 = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, 0)
                            Normal120 = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, -120)
                            Normal240 = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, -240)
                            SurfHitsBP.Add(New VectorPoint(m_FeatureCenter + Durchmesser / 2 * Normal0, Normal0))
                            SurfHitsBP.Add(New VectorPoint(m_FeatureCenter + Durchmesser / 2 * Normal120, Normal120))
                            SurfHitsBP.Add(New VectorPoint(m_FeatureCenter + Durchmesser / 2 * Normal240, Normal240))

                            Dim Normal0_1 As New Vektor3, Normal90_1 As New Vektor3, Normal180_1 As New Vektor3
                            Dim Normal270_1 As New Vektor3
                            Normal0_1 = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, 0)
                            Normal90_1 = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, -90)
                            Normal180_1 = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, -180)
                            Normal270_1 = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, -270)
                            FeatHitsBP.Add(New VectorPoint(m_FeatureCenter + Durchmesser / 2 * Normal0_1, -Normal0_1))
                            FeatHitsBP.Add(New VectorPoint(m_FeatureCenter + Durchmesser / 2 * Normal90_1, -Normal90_1))
                            FeatHitsBP.Add(New VectorPoint(m_FeatureCenter + Durchmesser / 2 * Normal180_1, -Normal180_1))
                            FeatHitsBP.Add(New VectorPoint(m_FeatureCenter + Durchmesser / 2 * Normal270_1, -Normal270_1))

                            Dim Normal30_130 As New Vektor3
                            Normal30_130 = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, 0)
                            ' The approach point uses the 0-degree direction, so it starts at the
                            ' same spot as the first surface hit and the first feature hit.
                            VapBP.Add(New VectorPoint(m_FeatureCenter + Durchmesser / 2 * Normal30_130, Normal30_130))
                            ' These strategies always take the inward feature hits as position
                            ' hits, whatever the diameter.
                            If StrategyName = "TELRILIN_HD" Or StrategyName = "TELRILIN_CD" Or
                               StrategyName = "TELRILIN_HB" Or StrategyName = "TELRILIN_LE" Or
                               StrategyName = "TELRILIN_CK" Then
                                For Each third In FeatHitsBP
                                    LagebestHitsBP.Add(New VectorPoint(third.Point, third.Vector))
                                Next
                            Else
                                ' Only TELRILIN_CA, TELRILIN_CB and TELRILIN_HA reach this test.
                                ' Example: diameter 12 takes the three surface hits reversed and
                                ' sets IsDurchmesserGGZehn, while diameter 8 takes the four
                                ' feature hits unchanged.
                                If Durchmesser >= 10 Then
                                    ' The flag is only ever set to True here, never reset.
                                    curCSVFeature.IsDurchmesserGGZehn = True
                                    For Each third In SurfHitsBP
                                        LagebestHitsBP.Add(New VectorPoint(third.Point, -third.Vector))
                                    Next
                                Else
                                    For Each third In FeatHitsBP
                                        LagebestHitsBP.Add(New VectorPoint(third.Point, third.Vector))
                                    Next

                                End If
                            End If

                        ' Durchmesser stays 0 when Var1 is empty and no ball part is attached,
                        ' which puts every point on m_FeatureCenter.
                        Case "TELRILIN_LC"
                            Dim Durchmesser As Double
                            If Not String.IsNullOrEmpty(curCSVFeature.Var1) Then
                                Durchmesser = CType(curCSVFeature.Var1, Double)
                            End If
                            If curCSVFeature.Normteil IsNot Nothing AndAlso curCSVFeature.Normteil.Kugel IsNot Nothing Then
                                ' A ball part's diameter overrides Var1.
                                Durchmesser = curCSVFeature.Normteil.Kugel.D
                            End If

                            'Auch bei Zentriergruppe K muss die eingehaltene Mitte richtig berechnet werden
                            TestCenter = m_FeatureNormalVector
                            ' The surface hits here cover a half circle at +90, 0 and -90,
                            ' pointing away from the center, rather than being spread over the
                            ' full circle as in the hole cases.
                            Dim Normal90 As New Vektor3, Normal0 As New Vektor3, Normal_90 As New Vektor3
                            Normal90 = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, 90)
                            Normal0 = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, 0)
                            Normal_90 = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, -90)
                            SurfHitsBP.Add(New VectorPoint(m_FeatureCenter + Durchmesser / 2 * Normal90, Normal90))
                            SurfHitsBP.Add(New VectorPoint(m_FeatureCenter + Durchmesser / 2 * Normal0, Normal0))
                            SurfHitsBP.Add(New VectorPoint(m_FeatureCenter + Durchmesser / 2 * Normal_90, Normal_90))

                            ' This is 90 minus twice asin(1/3) in degrees, because 360/PI is two
                            ' times 180/PI. asin(1/3) is about 19.47 degrees, so newAngle is about
                            ' 90 - 38.94 = 51.06 degrees.
                            Dim newAngle As Double = 90 - Asin(1 / 3) * 360 / PI
                            Dim normLabFeDivDurch360 As New Vektor3
                            ' The orient vector is first turned about m_FeatureVector by newAngle.
                            ' The four feature directions are then this tilted vector turned by 0,
                            ' -90, -180 and -270 in LocalKS, so all four share the same tilt.
                            normLabFeDivDurch360 = Structures.Vektor3.RotateVectorAboutVector(m_FeatureOrientVector, m_FeatureVector, newAngle)

                            Dim NormalAchse As New Vektor3, NormalR0 As New Vektor3, NormalR90 As New Vektor3, NormalR180 As New Vektor3, NormalR270 As New Vektor3
                            ' A rotation by 0 turns the matrix by nothing, so NormalAchse is
                            ' TestCenter carried forward and back through the same LocalKS.
                            NormalAchse = Get_RotatedVectorInCADRefernce(localKS, TestCenter, 0)
                            NormalR0 = Get_RotatedVectorInCADRefernce(localKS, normLabFeDivDurch360, 0)
                            NormalR90 = Get_RotatedVectorInCADRefernce(localKS, normLabFeDivDurch360, -90)
                            NormalR180 = Get_RotatedVectorInCADRefernce(localKS, normLabFeDivDurch360, -180)
                            NormalR270 = Get_RotatedVectorInCADRefernce(localKS, normLabFeDivDurch360, -270)

                            ' None of the four ball hits is negated, so their vectors point away
                            ' from the center. TELRILIN_LC fills neither the approach nor the
                            ' position list, so it gets no approach or position hits.
                            FeatHitsBP.Add(New VectorPoint(m_FeatureCenter + Durchmesser / 2 * NormalR0, NormalR0))
                            FeatHitsBP.Add(New VectorPoint(m_FeatureCenter + Durchmesser / 2 * NormalR90, NormalR90))
                            FeatHitsBP.Add(New VectorPoint(m_FeatureCenter + Durchmesser / 2 * NormalR180, NormalR180))
                            FeatHitsBP.Add(New VectorPoint(m_FeatureCenter + Durchmesser / 2 * NormalR270, NormalR270))
                            ' The fifth hit lies on the feature axis at half the diameter from the
                            ' center.
                            FeatHitsBP.Add(New VectorPoint(m_FeatureCenter + Durchmesser / 2 * NormalAchse, NormalAchse))
                            ' MeasureDepth is cleared after MeasureDepthEbene was built, so that
                            ' plane still uses the old depth.
                            curCSVFeature.MeasureDepth = 0

                        Case "TELRILIN_LD"
                            TestCenter = m_FeatureNormalVector
                            ' The thread-pin part is read without a null check. A missing part
                            ' ends in the Catch below, and the method returns Nothing.
                            Dim GewindeTiefe As Double = curCSVFeature.Normteil.Gewindestift.T
                            Dim GewindeHoehe As Double = curCSVFeature.Normteil.Gewindestift.H
                            Dim GewindeDurchmesser As Double = curCSVFeature.Normteil.Gewindestift.D
                            Dim AuflageDurchmesser As Double = curCSVFeature.Normteil.Gewindestift.DA
                            ' Example: a seat diameter of 12 gives a spacer of 6 + 5 = 11.
                            curCSVFeature.MeasureSpacer = AuflageDurchmesser / 2 + 5
                            ' The surface hits lie on the thread diameter D at +90, 0 and -90 with
                            ' outward vectors. The seat diameter DA only sets the spacer and the
                            ' approach point.
                            Dim NormalS90 As New Vektor3, NormalS0 As New Vektor3, NormalS_90 As New Vektor3
                            NormalS90 = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, 90)
                            NormalS0 = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, 0)
                            NormalS_90 = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, -90)
                            SurfHitsBP.Add(New VectorPoint(m_FeatureCenter + GewindeDurchmesser / 2 * NormalS90, NormalS90))
                            SurfHitsBP.Add(New VectorPoint(m_FeatureCenter + GewindeDurchmesser / 2 * NormalS0, NormalS0))
                            SurfHitsBP.Add(New VectorPoint(m_FeatureCenter + GewindeDurchmesser / 2 * NormalS_90, NormalS_90))

                            ' The nine feature directions form three groups of three: 70, 0, -70,
                            ' then -70, 0, 70, then 70, 0, -70. All lie on the thread diameter
                            ' with outward vectors, and each group is later sent to its own
                            ' height.
                            Dim NormalG70_1 As New Vektor3, NormalG0_1 As New Vektor3, NormalG_70_1 As New Vektor3
                            Dim NormalG_70_2 As New Vektor3, NormalG0_2 As New Vektor3, NormalG70_2 As New Vektor3
                            Dim NormalG70_3 As New Vektor3, NormalG0_3 As New Vektor3, NormalG_70_3 As New Vektor3
                            NormalG70_1 = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, 70)
                            NormalG0_1 = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, 0)
                            NormalG_70_1 = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, -70)
                            NormalG_70_2 = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, -70)
                            NormalG0_2 = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, 0)
                            NormalG70_2 = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, 70)
                            NormalG70_3 = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, 70)
                            NormalG0_3 = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, 0)
                            NormalG_70_3 = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, -70)
                            FeatHitsBP.Add(New VectorPoint(m_FeatureCenter + GewindeDurchmesser / 2 * NormalG70_1, NormalG70_1))
                            FeatHitsBP.Add(New VectorPoint(m_FeatureCenter + GewindeDurchmesser / 2 * NormalG0_1, NormalG0_1))
                            FeatHitsBP.Add(New VectorPoint(m_FeatureCenter + GewindeDurchmesser / 2 * NormalG_70_1, NormalG_70_1))
                            FeatHitsBP.Add(New VectorPoint(m_FeatureCenter + GewindeDurchmesser / 2 * NormalG_70_2, NormalG_70_2))
                            FeatHitsBP.Add(New VectorPoint(m_FeatureCenter + GewindeDurchmesser / 2 * NormalG0_2, NormalG0_2))
                            FeatHitsBP.Add(New VectorPoint(m_FeatureCenter + GewindeDurchmesser / 2 * NormalG70_2, NormalG70_2))
                            FeatHitsBP.Add(New VectorPoint(m_FeatureCenter + GewindeDurchmesser / 2 * NormalG70_3, NormalG70_3))
                            FeatHitsBP.Add(New VectorPoint(m_FeatureCenter + GewindeDurchmesser / 2 * NormalG0_3, NormalG0_3))
                            FeatHitsBP.Add(New VectorPoint(m_FeatureCenter + GewindeDurchmesser / 2 * NormalG_70_3, NormalG_70_3))

                            Dim NormalVapLD As New Vektor3
                            NormalVapLD = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, 0)
                            ' With no seat diameter the approach point falls back to the thread
                            ' diameter.
                            If AuflageDurchmesser = 0 Then
                                VapBP.Add(New VectorPoint(m_FeatureCenter + GewindeDurchmesser / 2 * NormalVapLD, NormalVapLD))
                            Else
                                VapBP.Add(New VectorPoint(m_FeatureCenter + AuflageDurchmesser / 2 * NormalVapLD, NormalVapLD))
                            End If
                            ' The position hits copy the three surface hits with their outward
                            ' vectors unchanged, before the surface loop projects the surface base
                            ' points.
                            For Each third In SurfHitsBP
                                LagebestHitsBP.Add(New VectorPoint(third.Point, third.Vector))
                            Next
                            ' With the search depth reset, TELRILIN_LD position hits get no depth
                            ' shift. Their height comes from abstandVonBase in the position loop
                            ' instead.
                            curCSVFeature.MeasureDepth_LageErkennung = 0

                        Case "TELRILIN_HM"
                            TestCenter = m_FeatureNormalVector
                            ' As with the thread pin, Hutmutter is read without a null check. A
                            ' feature with this strategy but no cap nut part ends in the Catch,
                            ' and the method returns Nothing.
                            Dim AuflageDurchmesser As Double = curCSVFeature.Normteil.Hutmutter.DA
                            Dim KopfDurchmesser1 As Double = curCSVFeature.Normteil.Hutmutter.D1
                            Dim KopfDurchmesser2 As Double = curCSVFeature.Normteil.Hutmutter.D2
                            Dim NormalH70 As New Vektor3, NormalH0 As New Vektor3, NormalH_70 As New Vektor3
                            NormalH70 = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, 70)
                            NormalH0 = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, 0)
                            NormalH_70 = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, -70)
                            ' The surface hits sit on the seat diameter DA at 70, 0 and -70, all
                            ' on one side of the center, with outward vectors.
                            SurfHitsBP.Add(New VectorPoint(m_FeatureCenter + AuflageDurchmesser / 2 * NormalH70, NormalH70))
                            SurfHitsBP.Add(New VectorPoint(m_FeatureCenter + AuflageDurchmesser / 2 * NormalH0, NormalH0))
                            SurfHitsBP.Add(New VectorPoint(m_FeatureCenter + AuflageDurchmesser / 2 * NormalH_70, NormalH_70))

                            Dim NormalK70_1 As New Vektor3, NormalK0_1 As New Vektor3, NormalK_70_1 As New Vektor3
                            Dim NormalK_70_2 As New Vektor3, NormalK0_2 As New Vektor3, NormalK70_2 As New Vektor3
                            NormalK70_1 = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, 70)
                            NormalK0_1 = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, 0)
                            NormalK_70_1 = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, -70)
                            NormalK_70_2 = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, -70)
                            NormalK0_2 = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, 0)
                            NormalK70_2 = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, 70)
                            ' Hits 0-2 use D2 and hits 3-5 use D1. The cap nut projection branch
                            ' sends hits 0-2 to height H2 and hits 3-5 to H1, so each diameter is
                            ' measured at its own height.
                            FeatHitsBP.Add(New VectorPoint(m_FeatureCenter + KopfDurchmesser2 / 2 * NormalK70_1, NormalK70_1))
                            FeatHitsBP.Add(New VectorPoint(m_FeatureCenter + KopfDurchmesser2 / 2 * NormalK0_1, NormalK0_1))
                            FeatHitsBP.Add(New VectorPoint(m_FeatureCenter + KopfDurchmesser2 / 2 * NormalK_70_1, NormalK_70_1))
                            FeatHitsBP.Add(New VectorPoint(m_FeatureCenter + KopfDurchmesser1 / 2 * NormalK_70_2, NormalK_70_2))
                            FeatHitsBP.Add(New VectorPoint(m_FeatureCenter + KopfDurchmesser1 / 2 * NormalK0_2, NormalK0_2))
                            FeatHitsBP.Add(New VectorPoint(m_FeatureCenter + KopfDurchmesser1 / 2 * NormalK70_2, NormalK70_2))

                            Dim NormalVapHM As New Vektor3
                            NormalVapHM = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, 0)
                            ' The approach point uses the 0-degree direction on the seat diameter,
                            ' the same spot as the middle surface hit.
                            VapBP.Add(New VectorPoint(m_FeatureCenter + AuflageDurchmesser / 2 * NormalVapHM, NormalVapHM))

                            Dim NormalL90 As New Vektor3, NormalL0 As New Vektor3, NormalL_90 As New Vektor3
                            NormalL90 = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, 90)
                            NormalL0 = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, 0)
                            NormalL_90 = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, -90)
                            ' The position hits use D2 at +90, 0 and -90 with outward vectors. The
                            ' cap nut branch later leaves BerechnungsEbene at the H2 plane, the
                            ' height of the D2 feature hits.
                            LagebestHitsBP.Add(New VectorPoint(m_FeatureCenter + KopfDurchmesser2 / 2 * NormalL90, NormalL90))
                            LagebestHitsBP.Add(New VectorPoint(m_FeatureCenter + KopfDurchmesser2 / 2 * NormalL0, NormalL0))
                            LagebestHitsBP.Add(New VectorPoint(m_FeatureCenter + KopfDurchmesser2 / 2 * NormalL_90, NormalL_90))
                            ' The spacer for cap nuts grows with the theoretical probe radius read
                            ' from the command.
                            curCSVFeature.MeasureSpacer = 3 + m_TheoProbeRad

                        Case "TELRILIN_LB", "TELRILIN_LG"
                            TestCenter = m_FeatureNormalVector
                            Dim Innendurchmesser As Double
                            Dim Hoehe As Double
                            Dim MeasureBasePlaceDiameter As Double = 0
                            ' Zylinder is read without a null check, so a missing cylinder part
                            ' ends in the Catch. MeasureBasePlaceDiameter takes the same D when
                            ' IsMeasureBasePlane is set and stays 0 otherwise, which switches the
                            ' surface hits on or off.
                            Innendurchmesser = curCSVFeature.Normteil.Zylinder.D
                            Hoehe = curCSVFeature.Normteil.Zylinder.H
                            If curCSVFeature.Normteil.Zylinder.IsMeasureBasePlane Then
                                MeasureBasePlaceDiameter = curCSVFeature.Normteil.Zylinder.D
                            End If

                            ' The top plane lies one cylinder height H above the center along the
                            ' plane normal. The top-plane hits are placed at 2/3 of the radius,
                            ' 120 degrees apart. Example: D 9 gives radius 3.
                            messEbene = New Plane(m_FeatureCenter + Hoehe * m_PlaneNormalVector, m_PlaneNormalVector)
                            ' The cylinder spacer is fixed at 3 and is used by the surface loop.
                            ' The approach loop uses a fixed 5 for TELRILIN_LB instead.
                            curCSVFeature.MeasureSpacer = 3.0
                            If MeasureBasePlaceDiameter > 0 Then
                                Dim NormalvIA1 As New Vektor3, NormalvIA2 As New Vektor3, NormalvIA3 As New Vektor3

                                NormalvIA1 = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, -70)
                                NormalvIA2 = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, 0)
                                NormalvIA3 = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, 70)
                                SurfHitsBP.Add(New VectorPoint(m_FeatureCenter + MeasureBasePlaceDiameter / 2 * NormalvIA1, NormalvIA1))
                                SurfHitsBP.Add(New VectorPoint(m_FeatureCenter + MeasureBasePlaceDiameter / 2 * NormalvIA2, NormalvIA2))
                                SurfHitsBP.Add(New VectorPoint(m_FeatureCenter + MeasureBasePlaceDiameter / 2 * NormalvIA3, NormalvIA3))
                            End If

                            ' Six feature hits sit on the inner diameter in two groups, 70, 0, -70
                            ' and then -70, 0, 70, with outward vectors. The cylinder branch later
                            ' sends the groups to two heights by index.
                            Dim Normal70_AIB1 As New Vektor3, Normal0_AIB2 As New Vektor3, Normal_70_AIB3 As New Vektor3
                            Dim Normal_70_AIC1 As New Vektor3, Normal0_AIC2 As New Vektor3, Normal70_AIC3 As New Vektor3

                            Normal70_AIB1 = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, 70)
                            Normal0_AIB2 = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, 0)
                            Normal_70_AIB3 = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, -70)
                            Normal_70_AIC1 = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, -70)
                            Normal0_AIC2 = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, 0)
                            Normal70_AIC3 = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, 70)
                            FeatHitsBP.Add(New VectorPoint(m_FeatureCenter + Innendurchmesser / 2 * Normal70_AIB1, Normal70_AIB1))
                            FeatHitsBP.Add(New VectorPoint(m_FeatureCenter + Innendurchmesser / 2 * Normal0_AIB2, Normal0_AIB2))
                            FeatHitsBP.Add(New VectorPoint(m_FeatureCenter + Innendurchmesser / 2 * Normal_70_AIB3, Normal_70_AIB3))
                            FeatHitsBP.Add(New VectorPoint(m_FeatureCenter + Innendurchmesser / 2 * Normal_70_AIC1, Normal_70_AIC1))
                            FeatHitsBP.Add(New VectorPoint(m_FeatureCenter + Innendurchmesser / 2 * Normal0_AIC2, Normal0_AIC2))
                            FeatHitsBP.Add(New VectorPoint(m_FeatureCenter + Innendurchmesser / 2 * Normal70_AIC3, Normal70_AIC3))
                            ' Only TELRILIN_LB gets an approach hit. TELRILIN_LG leaves VapBP
                            ' empty.
                            If StrategyName = "TELRILIN_LB" Then
                                Dim Normal0_30BLI As New Vektor3
                                Normal0_30BLI = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, 0)
                                ' When IsMeasureBasePlane is false, MeasureBasePlaceDiameter is 0
                                ' and the approach point sits on the feature center.
                                VapBP.Add(New VectorPoint(m_FeatureCenter + MeasureBasePlaceDiameter / 2 * Normal0_30BLI, Normal0_30BLI))
                            End If

                            Dim Normal70_AIF1 As New Vektor3, Normal0_AIF2 As New Vektor3, Normal_70_AIF3 As New Vektor3
                            Normal70_AIF1 = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, 70)
                            Normal0_AIF2 = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, 0)
                            Normal_70_AIF3 = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, -70)
                            ' The position hits reuse the feature directions 70, 0 and -70 on the
                            ' inner diameter. They end at the 2/3 height, because the cylinder
                            ' branch later makes that plane the calculation plane.
                            LagebestHitsBP.Add(New VectorPoint(m_FeatureCenter + Innendurchmesser / 2 * Normal70_AIF1, Normal70_AIF1))
                            LagebestHitsBP.Add(New VectorPoint(m_FeatureCenter + Innendurchmesser / 2 * Normal0_AIF2, Normal0_AIF2))
                            LagebestHitsBP.Add(New VectorPoint(m_FeatureCenter + Innendurchmesser / 2 * Normal_70_AIF3, Normal_70_AIF3))
                            ' No depth shift is applied to the cylinder's position hits, since
                            ' they already sit on the 2/3 plane once it replaces BerechnungsEbene.
                            curCSVFeature.MeasureDepth_LageErkennung = 0
                            Dim Normal120_B1 As New Vektor3, Normal0_B As New Vektor3, Normal_120_B3 As New Vektor3
                            Normal120_B1 = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, 120)
                            Normal0_B = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, 0)
                            Normal_120_B3 = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, -120)
                            PlaneOnTopBP.Add(New VectorPoint(m_FeatureCenter + (Innendurchmesser / 2) * (2 / 3) * Normal120_B1, Normal120_B1))
                            PlaneOnTopBP.Add(New VectorPoint(m_FeatureCenter + (Innendurchmesser / 2) * (2 / 3) * Normal0_B, Normal0_B))
                            PlaneOnTopBP.Add(New VectorPoint(m_FeatureCenter + (Innendurchmesser / 2) * (2 / 3) * Normal_120_B3, Normal_120_B3))

                        Case "TELRILIN_LA", "TELRILIN_LF"
                            TestCenter = m_FeatureNormalVector
                            ' Kegel is read without a null check, so a missing cone part ends in
                            ' the Catch. D1, D2, DA and H feed the cone angle, the two measuring
                            ' diameters, and the top and surface hits below.
                            Dim durchmesser As Double = curCSVFeature.Normteil.Kegel.D1
                            Dim durchmesserKeg2 As Double = curCSVFeature.Normteil.Kegel.D2
                            Dim DurchmesserAI As Double = curCSVFeature.Normteil.Kegel.DA
                            Dim HoeheKeg As Double = curCSVFeature.Normteil.Kegel.H
                            ' This is the half cone angle in degrees. Example: D1 10, D2 14, H 40
                            ' gives atan(2/40), about 2.862 degrees.
                            Dim winkelMess = Atan((durchmesserKeg2 / 2 - durchmesser / 2) / HoeheKeg) * 180 / PI
                            Dim normalVectorX As New Vektor3
                            ' The orient vector is tilted about the feature vector by the cone
                            ' angle, so the feature and position hits are taken along the cone
                            ' wall.
                            normalVectorX = Structures.Vektor3.RotateVectorAboutVector(m_FeatureOrientVector, m_FeatureVector, winkelMess)
                            ' These are the two measuring heights at 25/40 and 32.5/40 of the cone
                            ' height, 25 and 32.5 for H 40. The same fractions are computed again
                            ' where the feature hits are projected, and the two places must agree.
                            Dim zweiFunfundzwanzig = curCSVFeature.Normteil.Kegel.H * 25 / 40
                            Dim zweiZweiEinhalb = curCSVFeature.Normteil.Kegel.H * 32.5 / 40
                            ' This is the cone diameter at each measuring height. With D1 10, D2
                            ' 14 and H 40: 10 + 30 * sin(2.862°) is about 11.50, and 10 + 15 *
                            ' sin(2.862°) is about 10.75.
                            Dim innsteFlaecheKleinDurch = durchmesser + (2 * (HoeheKeg - zweiFunfundzwanzig)) * Sin(winkelMess * PI / 180)
                            Dim innereFlächeGroßerDurch = durchmesser + (2 * (HoeheKeg - zweiZweiEinhalb)) * Sin(winkelMess * PI / 180)
                            ' The cone's top plane lies one cone height H along the plane normal
                            ' from the center, like the cylinder's.
                            messEbene = New Plane(m_FeatureCenter + HoeheKeg * m_PlaneNormalVector, m_PlaneNormalVector)
                            curCSVFeature.MeasureSpacer = 3.0
                            ' Surface hits are added only when a seat diameter is given, but they
                            ' are placed on the large cone diameter D2, not on DA.
                            If DurchmesserAI > 0 Then
                                Dim NormalKegelvIC1 As New Vektor3, NormalKegelvIC2 As New Vektor3, NormalKegelvIC3 As New Vektor3
                                NormalKegelvIC1 = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, -70)
                                NormalKegelvIC2 = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, 0)
                                NormalKegelvIC3 = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, 70)
                                SurfHitsBP.Add(New VectorPoint(m_FeatureCenter + durchmesserKeg2 / 2 * NormalKegelvIC1, NormalKegelvIC1))
                                SurfHitsBP.Add(New VectorPoint(m_FeatureCenter + durchmesserKeg2 / 2 * NormalKegelvIC2, NormalKegelvIC2))
                                SurfHitsBP.Add(New VectorPoint(m_FeatureCenter + durchmesserKeg2 / 2 * NormalKegelvIC3, NormalKegelvIC3))
                            End If
                            Dim Normal70 As New Vektor3, Normal0KV As New Vektor3, Normal_70 As New Vektor3
                            Dim Normal_70Kreis1 As New Vektor3, Normal0Kreis2 As New Vektor3, Normal70Kreis3 As New Vektor3

                            ' The six feature directions are built from normalVectorX, the orient
                            ' vector tilted by the cone angle. The surface, approach and top-plane
                            ' directions keep the untilted m_FeatureOrientVector.
                            Normal70 = Get_RotatedVectorInCADRefernce(localKS, normalVectorX, 70)
                            Normal0KV = Get_RotatedVectorInCADRefernce(localKS, normalVectorX, 0)
                            Normal_70 = Get_RotatedVectorInCADRefernce(localKS, normalVectorX, -70)
                            Normal_70Kreis1 = Get_RotatedVectorInCADRefernce(localKS, normalVectorX, -70)
                            Normal0Kreis2 = Get_RotatedVectorInCADRefernce(localKS, normalVectorX, 0)
                            Normal70Kreis3 = Get_RotatedVectorInCADRefernce(localKS, normalVectorX, 70)
                            ' Hits 0-2 lie on the diameter for the 25/40 height and hits 3-5 on
                            ' the diameter for 32.5/40. The cone projection branch moves them to
                            ' exactly those heights by index.
                            FeatHitsBP.Add(New VectorPoint(m_FeatureCenter + innsteFlaecheKleinDurch / 2 * Normal70, Normal70))
                            FeatHitsBP.Add(New VectorPoint(m_FeatureCenter + innsteFlaecheKleinDurch / 2 * Normal0KV, Normal0KV))
                            FeatHitsBP.Add(New VectorPoint(m_FeatureCenter + innsteFlaecheKleinDurch / 2 * Normal_70, Normal_70))
                            FeatHitsBP.Add(New VectorPoint(m_FeatureCenter + innereFlächeGroßerDurch / 2 * Normal_70Kreis1, Normal_70Kreis1))
                            FeatHitsBP.Add(New VectorPoint(m_FeatureCenter + innereFlächeGroßerDurch / 2 * Normal0Kreis2, Normal0Kreis2))
                            FeatHitsBP.Add(New VectorPoint(m_FeatureCenter + innereFlächeGroßerDurch / 2 * Normal70Kreis3, Normal70Kreis3))

                            ' Only TELRILIN_LA gets an approach hit. TELRILIN_LF leaves VapBP empty.
                            If StrategyName = "TELRILIN_LA" Then

                                Dim Normal0KegeZwei As New Vektor3
                                Normal0KegeZwei = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, 0)
                                ' The cone's approach point lies on D2 at 0 degrees along the
                                ' untilted orient vector, the same spot as the middle surface hit
                                ' when DA is given.
                                VapBP.Add(New VectorPoint(m_FeatureCenter + durchmesserKeg2 / 2 * Normal0KegeZwei, Normal0KegeZwei))
                            End If
                            Dim NormalVor90 As New Vektor3, NormalVor0 As New Vektor3, NormalVor_90 As New Vektor3
                            NormalVor90 = Get_RotatedVectorInCADRefernce(localKS, normalVectorX, 90)
                            NormalVor0 = Get_RotatedVectorInCADRefernce(localKS, normalVectorX, 0)
                            NormalVor_90 = Get_RotatedVectorInCADRefernce(localKS, normalVectorX, -90)
                            ' The position hits sit on the 32.5/40 diameter at +90, 0 and -90
                            ' along the tilted direction. The cone branch later makes the 32.5/40
                            ' plane the calculation plane, so they end at the height their
                            ' diameter belongs to.
                            LagebestHitsBP.Add(New VectorPoint(m_FeatureCenter + innereFlächeGroßerDurch / 2 * NormalVor90, NormalVor90))
                            LagebestHitsBP.Add(New VectorPoint(m_FeatureCenter + innereFlächeGroßerDurch / 2 * NormalVor0, NormalVor0))
                            LagebestHitsBP.Add(New VectorPoint(m_FeatureCenter + innereFlächeGroßerDurch / 2 * NormalVor_90, NormalVor_90))
                            ' As for cylinders, the search depth is reset so that the position
                            ' hits stay on that plane without a further depth shift.
                            curCSVFeature.MeasureDepth_LageErkennung = 0

                            Dim NormalTasterKugel120 As New Vektor3, NormalTasterKugel0 As New Vektor3, NormalTasterKugel_120 As New Vektor3
                            NormalTasterKugel120 = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, 120)
                            NormalTasterKugel0 = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, 0)
                            NormalTasterKugel_120 = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, -120)
                            ' The top-plane hits use two thirds of half of D1, 120 degrees apart,
                            ' and are projected onto messEbene at height H.
                            PlaneOnTopBP.Add(New VectorPoint(m_FeatureCenter + (durchmesser / 2) * (2 / 3) * NormalTasterKugel120, NormalTasterKugel120))
                            PlaneOnTopBP.Add(New VectorPoint(m_FeatureCenter + (durchmesser / 2) * (2 / 3) * NormalTasterKugel0, NormalTasterKugel0))
                            PlaneOnTopBP.Add(New VectorPoint(m_FeatureCenter + (durchmesser / 2) * (2 / 3) * NormalTasterKugel_120, NormalTasterKugel_120))

                        Case "TELRILIN_DH", "TELRILIN_DG", "TELRILIN_DI", "TELRILIN_IG", "TELRILIN_IH", "TELRILIN_II"
                            ' Var1 gives Breite1 and Var2 gives Breite2, both through CType, so an
                            ' empty or non-numeric value throws. Example: Breite1 8 and Breite2 20
                            ' put P1 and P5 10 out along 0 and 180 degrees, and P2 and P6 4 out
                            ' along -90 and -270.
                            Dim Breite1 As Double = CType(curCSVFeature.Var1, Double)
                            Dim Breite2 As Double = CType(curCSVFeature.Var2, Double)
                            Dim Normal0, Normal90, Normal180, Normal270 As New Vektor3
                            Normal0 = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, 0)
                            Normal90 = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, -90)
                            Normal180 = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, -180)
                            Normal270 = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, -270)
                            Dim P1 = New VectorPoint(m_FeatureCenter + (Breite2 / 2) * Normal0, Normal0)
                            Dim P2 = New VectorPoint(m_FeatureCenter + (Breite1 / 2) * Normal90, Normal90)
                            Dim P5 = New VectorPoint(m_FeatureCenter + (Breite2 / 2) * Normal180, Normal180)
                            Dim P6 = New VectorPoint(m_FeatureCenter + (Breite1 / 2) * Normal270, Normal270)

                            SurfHitsBP.Add(P1)
                            SurfHitsBP.Add(P2)
                            SurfHitsBP.Add(P5)
                            SurfHitsBP.Add(P6)
                            Dim Spitz As Double
                            ' Spitz is the distance from the slot center to each end-arc center.
                            ' Example: width 8 and length 20 gives 6. Three feature hits are
                            ' placed on each arc at radius width/2, with vectors pointing inward.
                            Spitz = (Breite2 - Breite1) / 2
                            ' The arc at +Spitz along the orient vector gets directions -70, 0 and
                            ' 70. The arc at -Spitz gets -250, -180 and -110, which are 110, 180
                            ' and 250 degrees, the mirror image centered on 180.
                            Dim NormalGoße1_70, NormalGrooßeO_70, Normal70 As New Vektor3
                            Dim NormalSpitz250, NormalSpitz180, NormalSpitz110 As New Vektor3
                            ' NormalGoße1_70 holds the -70 direction and NormalGrooßeO_70 holds
                            ' the 0 direction.
                            NormalGoße1_70 = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, -70)
                            NormalGrooßeO_70 = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, 0)
                            Normal70 = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, 70)
                            NormalSpitz250 = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, -250)
                            NormalSpitz180 = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, -180)

                            NormalSpitz110 = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, -110)
                            ' Each arc hit is the arc center, Spitz along the orient vector from
                            ' m_FeatureCenter, plus half the width in its direction. The negated
                            ' vector makes it point back toward that arc center.
                            FeatHitsBP.Add(New VectorPoint(m_FeatureCenter - Spitz * m_FeatureOrientVector + Breite1 / 2 * NormalSpitz250, -NormalSpitz250))
                            FeatHitsBP.Add(New VectorPoint(m_FeatureCenter - Spitz * m_FeatureOrientVector + Breite1 / 2 * NormalSpitz180, -NormalSpitz180))
                            FeatHitsBP.Add(New VectorPoint(m_FeatureCenter - Spitz * m_FeatureOrientVector + Breite1 / 2 * NormalSpitz110, -NormalSpitz110))
                            FeatHitsBP.Add(New VectorPoint(m_FeatureCenter + Spitz * m_FeatureOrientVector + Breite1 / 2 * NormalGoße1_70, -NormalGoße1_70))
                            FeatHitsBP.Add(New VectorPoint(m_FeatureCenter + Spitz * m_FeatureOrientVector + Breite1 / 2 * NormalGrooßeO_70, -NormalGrooßeO_70))
                            FeatHitsBP.Add(New VectorPoint(m_FeatureCenter + Spitz * m_FeatureOrientVector + Breite1 / 2 * Normal70, -Normal70))

                            Dim Normal0_Rechteck As New Vektor3
                            ' The approach point uses +90 degrees at half the width, which is
                            ' where P6, built at -270, also sits.
                            Normal0_Rechteck = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, 90)
                            If curCSVFeature.EnumVWMP = ENUM_VWMP.TELRILIN_AE Then
                                VapBP.Add(New VectorPoint(m_FeatureCenter + (Breite1 / 2) * Normal0_Rechteck, Normal0_Rechteck))
                            Else
                                VapBP.Add(New VectorPoint(m_FeatureCenter + (Breite1 / 2) * Normal0_Rechteck, Normal0_Rechteck))
                            End If

                            ' The position hits are the four surface hits reversed, so they point
                            ' toward the center. They are added in the order P6, P5, P2, P1.
                            LagebestHitsBP.Add(New VectorPoint(P6.Point, -P6.Vector))
                            LagebestHitsBP.Add(New VectorPoint(P5.Point, -P5.Vector))
                            LagebestHitsBP.Add(New VectorPoint(P2.Point, -P2.Vector))
                            LagebestHitsBP.Add(New VectorPoint(P1.Point, -P1.Vector))
                            ' The flag is reset before the test, so a feature judged long in an
                            ' earlier call is judged again from scratch.
                            curCSVFeature.IsLangesLangloch = False
                            ' UnterschiedBreiten is Breite2 minus Breite1, twice Spitz. With width
                            ' 8 and length 20 it is 12.
                            Dim UnterschiedBreiten As Double = Breite2 - Breite1
                            ' A slot counts as long if the length difference exceeds the width, or
                            ' is at least 7 for widths below 10, or at least 12 for widths of 10
                            ' and more. Example: width 8 and length 14 (difference 6) is short,
                            ' while length 15 (difference 7) is long.
                            If UnterschiedBreiten > Breite1 Then ' Langloch ist um mehr als Durchmesser größer => lang
                                curCSVFeature.IsLangesLangloch = True
                            ElseIf UnterschiedBreiten >= 7 AndAlso Breite1 < 10 Then
                                ' Nach der Tabelle für Durchmesser < 10 reicht es lang zu sein, wenn Längendifferenz >= 7 ist
                                curCSVFeature.IsLangesLangloch = True
                            ElseIf UnterschiedBreiten >= 12 AndAlso Breite1 >= 10 Then
                                ' Nach der Tabelle für Durchmesser >= 10 reicht es schon lang zu sein, wenn Längendifferenz >= 12 ist
                                curCSVFeature.IsLangesLangloch = True
                            End If

                            If curCSVFeature.IsLangesLangloch Then
                                ' For width 8 and length 20 the offset is 20 - 8 = 12, halved to
                                ' 6, minus 1, which gives 5. The two extra hits then sit 5 either
                                ' side of the center on the +m_FeatureVector wall.
                                Dim zusaetzlicherVersatz As Double = (Breite2 - Breite1) / 2 - 1 ' die -1 ist Sicherheitsabstand aus Erfahrung
                                AlignHitsBP.Add(New VectorPoint(m_FeatureCenter + zusaetzlicherVersatz * m_FeatureOrientVector + Breite1 / 2 * m_FeatureVector, -m_FeatureVector))
                                AlignHitsBP.Add(New VectorPoint(m_FeatureCenter - zusaetzlicherVersatz * m_FeatureOrientVector + Breite1 / 2 * m_FeatureVector, -m_FeatureVector))
                                ' The two remaining alignment hits are the end hits P5 and P1,
                                ' reversed to point inward.
                                AlignHitsBP.Add(New VectorPoint(P5.Point, -P5.Vector))
                                AlignHitsBP.Add(New VectorPoint(P1.Point, -P1.Vector))
                            End If
                            If StrategyName = "TELRILIN_IG" OrElse StrategyName = "TELRILIN_IH" OrElse StrategyName = "TELRILIN_II" Then

                            End If
                        Case "TELRILIN_EG", "TELRILIN_EH", "TELRILIN_EI"
                            ' The rectangle takes its width from Var1 and its length from Var2
                            ' through CType, which throws on empty or non-numeric text.
                            Dim Breite1 As Double = CType(curCSVFeature.Var1, Double)
                            Dim Breite2 As Double = CType(curCSVFeature.Var2, Double)

                            Dim unterschied = Breite2 - Breite1
                            ' As for slots, the flag is reset before the test, so a value from an
                            ' earlier call does not carry over.
                            curCSVFeature.IsLangesRechteckloch = False
                            ' Rectangles use a strict "greater than 7", while slots use "7 or
                            ' more".
                            If unterschied > 7 Then
                                curCSVFeature.IsLangesRechteckloch = True
                            End If
                            ' The surface hits are placed directly along ±m_FeatureVector at half
                            ' the width and ±m_FeatureOrientVector at half the length, with
                            ' outward vectors. No LocalKS rotation is used for them.
                            SurfHitsBP.Add(New VectorPoint(m_FeatureCenter + (Breite1 / 2) * m_FeatureVector, +m_FeatureVector))
                            SurfHitsBP.Add(New VectorPoint(m_FeatureCenter - (Breite2 / 2) * m_FeatureOrientVector, -m_FeatureOrientVector))
                            SurfHitsBP.Add(New VectorPoint(m_FeatureCenter - (Breite1 / 2) * m_FeatureVector, -m_FeatureVector))
                            SurfHitsBP.Add(New VectorPoint(m_FeatureCenter + (Breite2 / 2) * m_FeatureOrientVector, m_FeatureOrientVector))
                            ' Offsets keep the wall hits 1 plus the probe radius away from the
                            ' corners. Example: width 10, length 20 and probe radius 1.5 give 2.5
                            ' and 7.5.
                            Dim Versatz As Double = (Breite1 / 2) - 1 - m_TheoProbeRad
                            Dim VersatzBreite2 As Double = (Breite2 / 2) - 1 - m_TheoProbeRad
                            ' A long rectangle gets ten inward-pointing feature hits. Two are on
                            ' the +m_FeatureVector wall at ±VersatzBreite2, three on the -orient
                            ' end wall at 0 and ±Versatz, two on the -m_FeatureVector wall, and
                            ' three on the +orient end wall.
                            If curCSVFeature.IsLangesRechteckloch Then
                                FeatHitsBP.Add(New VectorPoint(m_FeatureCenter + VersatzBreite2 * m_FeatureOrientVector + Breite1 / 2 * m_FeatureVector, -m_FeatureVector))
                                FeatHitsBP.Add(New VectorPoint(m_FeatureCenter - VersatzBreite2 * m_FeatureOrientVector + Breite1 / 2 * m_FeatureVector, -m_FeatureVector))
                                FeatHitsBP.Add(New VectorPoint(m_FeatureCenter - (Breite2 / 2) * m_FeatureOrientVector + Versatz * m_FeatureVector, m_FeatureOrientVector))
                                FeatHitsBP.Add(New VectorPoint(m_FeatureCenter - (Breite2 / 2) * m_FeatureOrientVector, m_FeatureOrientVector))
                                FeatHitsBP.Add(New VectorPoint(m_FeatureCenter - (Breite2 / 2) * m_FeatureOrientVector - Versatz * m_FeatureVector, m_FeatureOrientVector))

                                ' The hits on the -m_FeatureVector wall mirror those on the
                                ' opposite wall and take +m_FeatureVector as their inward vector.
                                FeatHitsBP.Add(New VectorPoint(m_FeatureCenter - VersatzBreite2 * m_FeatureOrientVector - Breite1 / 2 * m_FeatureVector, +m_FeatureVector))
                                FeatHitsBP.Add(New VectorPoint(m_FeatureCenter + VersatzBreite2 * m_FeatureOrientVector - Breite1 / 2 * m_FeatureVector, +m_FeatureVector))
                                FeatHitsBP.Add(New VectorPoint(m_FeatureCenter + (Breite2 / 2) * m_FeatureOrientVector - Versatz * m_FeatureVector, -m_FeatureOrientVector))
                                FeatHitsBP.Add(New VectorPoint(m_FeatureCenter + (Breite2 / 2) * m_FeatureOrientVector, -m_FeatureOrientVector))
                                FeatHitsBP.Add(New VectorPoint(m_FeatureCenter + (Breite2 / 2) * m_FeatureOrientVector + Versatz * m_FeatureVector, -m_FeatureOrientVector))
                            Else
                                ' A short rectangle gets four inward-pointing feature hits, one in
                                ' the middle of each wall.
                                FeatHitsBP.Add(New VectorPoint(m_FeatureCenter + (Breite2 / 2) * m_FeatureOrientVector, -m_FeatureOrientVector))
                                FeatHitsBP.Add(New VectorPoint(m_FeatureCenter - (Breite2 / 2) * m_FeatureOrientVector, +m_FeatureOrientVector))
                                FeatHitsBP.Add(New VectorPoint(m_FeatureCenter + (Breite1 / 2) * m_FeatureVector, -m_FeatureVector))
                                FeatHitsBP.Add(New VectorPoint(m_FeatureCenter - (Breite1 / 2) * m_FeatureVector, m_FeatureVector))
                            End If


                            If curCSVFeature.IsLangesRechteckloch Then
                                Dim Normal0_TMW1 As New Vektor3
                                Normal0_TMW1 = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, 90)
                                ' The approach point uses +90 degrees in LocalKS at half the
                                ' width, the same as in the short-rectangle branch below.
                                VapBP.Add(New VectorPoint(m_FeatureCenter + (Breite1 / 2) * Normal0_TMW1, Normal0_TMW1))
                                Dim NormalVor_90E, NormalVor_270E, NormalVor_270F, NormalVor_90F As New Vektor3
                                Dim NormalVor_180E, NormalVor0E As New Vektor3
                                NormalVor_90E = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, -90)
                                NormalVor_270E = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, -270)
                                ' NormalVor_270F and NormalVor_90F repeat the -270 and -90
                                ' directions for the two hits placed 2 along the negative orient
                                ' vector.
                                NormalVor_270F = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, -270)
                                NormalVor_90F = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, -90)
                                NormalVor_180E = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, -180)
                                NormalVor0E = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, 0)
                                ' Four of these hits sit 2 off the center along the orient vector,
                                ' two on each long wall. The last two are at the ends, half the
                                ' length out, all with reversed vectors.
                                LagebestHitsBP.Add(New VectorPoint(m_FeatureCenter + (2 * m_FeatureOrientVector) + (Breite1 / 2) * NormalVor_90E, -NormalVor_90E))
                                LagebestHitsBP.Add(New VectorPoint(m_FeatureCenter + (2 * m_FeatureOrientVector) + (Breite1 / 2) * NormalVor_270E, -NormalVor_270E))
                                LagebestHitsBP.Add(New VectorPoint(m_FeatureCenter - (2 * m_FeatureOrientVector) + (Breite1 / 2) * NormalVor_270F, -NormalVor_270F))
                                LagebestHitsBP.Add(New VectorPoint(m_FeatureCenter - (2 * m_FeatureOrientVector) + (Breite1 / 2) * NormalVor_90F, -NormalVor_90F))
                                LagebestHitsBP.Add(New VectorPoint(m_FeatureCenter + (Breite2 / 2) * NormalVor_180E, -NormalVor_180E))
                                LagebestHitsBP.Add(New VectorPoint(m_FeatureCenter + (Breite2 / 2) * NormalVor0E, -NormalVor0E))
                            Else 'kein langloch
                                Dim Normal0_TMW2 As New Vektor3
                                Normal0_TMW2 = Get_RotatedVectorInCADRefernce(localKS, m_FeatureOrientVector, 90)
                                VapBP.Add(New VectorPoint(m_FeatureCenter + (Breite1 / 2) * Normal0_TMW2, Normal0_TMW2))
                                ' A short rectangle uses the four surface hits reversed, pointing
                                ' inward, as its position hits.
                                For Each third In SurfHitsBP
                                    LagebestHitsBP.Add(New VectorPoint(third.Point, -third.Vector))
                                Next
                            End If

                        ' Any other strategy name adds no base points here. The loops below then
                        ' have nothing to project, except where a standard-part branch reads
                        ' FeatHitsBP by index.
                        Case Else
                    End Select

                    For Each FeatHitBP As VectorPoint In FeatHitsBP
                        ' These copies are taken before the projections below move the feature
                        ' points. FeatHitsCALC therefore holds the points as built around the
                        ' feature center.
                        VWLochMessung.FeatHitsCALC.Add(FeatHitBP.Clone())
                    Next

                    ' Each surface base point produces one hit on BerechnungsEbene and one on
                    ' SurfPlaneFlipped, so SurfHits and IstEbene1HitsFlipped grow in step and
                    ' share their indices.
                    For Each SurfHitBP As VectorPoint In SurfHitsBP
                        ' The spacer line starts MeasureSpacer out along the hit vector and runs
                        ' parallel to the feature axis. Its cut with BerechnungsEbene is the
                        ' surface hit, while the base point itself is moved onto that plane.
                        Dim SpacerLine As New Line(SurfHitBP.Point + curCSVFeature.MeasureSpacer * SurfHitBP.Vector, TestCenter)
                        ' SurfHitLine runs through the unspaced base point. Cutting it with
                        ' BerechnungsEbene gives the projected base point from which the
                        ' base-point vector is later computed.
                        Dim SurfHitLine As New Line(SurfHitBP.Point, TestCenter)
                        ' The base point in SurfHitsBP is overwritten with its projection.
                        ' Position hits copied from it earlier were made as new VectorPoints and
                        ' keep the unprojected coordinates.
                        SurfHitBP.Point = SurfHitLine.Intersect(BerechnungsEbene)
                        Dim SurfHit As New Common.ProcessINSFile.VWLochmessung.clsVWHit
                        SurfHit.VP.Point = SpacerLine.Intersect(BerechnungsEbene)
                        ' Every surface hit carries m_PlaneNormalVector as its vector, whatever
                        ' direction its base point had.
                        SurfHit.VP.Vector = m_PlaneNormalVector
                        SurfHits.Add(SurfHit)
                        ' The stored vector points from the spaced surface hit back to the
                        ' projected base point. With MeasureSpacer 0 both points coincide and this
                        ' direction has zero length.
                        SurfHitBP.Vector = (SurfHitBP.Point - SurfHit.VP.Point).ToVector().Normalize()
                        Dim SurfHitFlipped As New Common.ProcessINSFile.VWLochmessung.clsVWHit
                        ' The same spaced line is cut with SurfPlaneFlipped to give the matching
                        ' hit on the other side of the material. Its normal is reversed.
                        SurfHitFlipped.VP.Point = SpacerLine.Intersect(VWLochMessung.SurfPlaneFlipped)
                        SurfHitFlipped.VP.Vector = -m_PlaneNormalVector
                        VWLochMessung.IstEbene1HitsFlipped.Add(SurfHitFlipped)
                    Next
                    ' The direction check runs only when the feature has a measured plane.
                    If curCSVFeature.HasMeasuredPlane Then
                        SurfHits.VerifyPlaneHitsDirection()
                    End If

                    ' Only the cylinder and cone cases fill PlaneOnTopBP, and only they set
                    ' messEbene. Every other strategy leaves this loop without iterations.
                    For Each PlaneOnTopHitBP As VectorPoint In PlaneOnTopBP
                        ' Each top-plane point is projected along TestCenter onto messEbene and
                        ' gets m_PlaneNormalVector as its vector.
                        Dim PlaneOnTopLine As New Line(PlaneOnTopHitBP.Point, TestCenter)
                        Dim PlaneOnTopHit As New Common.ProcessINSFile.VWLochmessung.clsVWHit
                        PlaneOnTopHit.VP.Point = PlaneOnTopLine.Intersect(messEbene)
                        PlaneOnTopHit.VP.Vector = m_PlaneNormalVector
                        PlaneOnTopHits.Add(PlaneOnTopHit)
                    Next

                    'Bestimmung der Spiralhitposition
                    For Each VapHitBP As VectorPoint In VapBP
                        Dim VapSpacer As Double = curCSVFeature.MeasureSpacer
                        ' The approach spacer is decided first by the enum value and then by the
                        ' strategy name. The MeasureSpacer value assigned on the line above is
                        ' replaced in every branch.
                        Select Case curCSVFeature.EnumVWMP
                            Case ENUM_VWMP.TELRILIN_AB, ENUM_VWMP.TELRILIN_AC, ENUM_VWMP.TELRILIN_AE
                                VapSpacer = 5.0
                            Case Else
                                ' Standard-part strategies approach 5 away from their seat
                                ' diameter. All others use the spacer plus 2, for example 3 + 2 =
                                ' 5.
                                If StrategyName = "TELRILIN_LB" OrElse StrategyName = "TELRILIN_LA" OrElse StrategyName = "TELRILIN_HM" OrElse StrategyName = "TELRILIN_LD" Then
                                    VapSpacer = 5.0
                                Else
                                    VapSpacer = curCSVFeature.MeasureSpacer + 2.0
                                End If
                        End Select
                        ' The spacer line starts VapSpacer out along the approach vector and runs
                        ' along TestCenter. Cutting it with BerechnungsEbene gives the approach
                        ' hit, while VapHitBP itself is moved onto the plane without the spacer.
                        Dim VapSpacerLine As New Line(VapHitBP.Point + VapSpacer * VapHitBP.Vector, TestCenter)
                        Dim VapHitLine As New Line(VapHitBP.Point, TestCenter)
                        ' VapHitBP is overwritten with its unspaced projection on
                        ' BerechnungsEbene, just like the surface base points.
                        VapHitBP.Point = VapHitLine.Intersect(BerechnungsEbene)
                        Dim VapHitLineProjected As New Line(VapHitBP.Point, TestCenter)
                        Dim VapHit As New Common.ProcessINSFile.VWLochmessung.clsVWHit
                        VapHit.VP.Point = VapSpacerLine.Intersect(BerechnungsEbene)
                        ' Approach hits use curCSVFeature.PlaneVector, while surface hits use
                        ' m_PlaneNormalVector.
                        VapHit.VP.Vector = curCSVFeature.PlaneVector
                        ' VapHits and VapHitsFlipped receive one entry per approach base point, in
                        ' the same order. Most strategy cases add one approach point, and
                        ' TELRILIN_LC, TELRILIN_LG and TELRILIN_LF add none.
                        VapHits.Add(VapHit)
                        ' The stored base vector points from the spaced hit back to the projected
                        ' base point, as for the surface hits.
                        VapHitBP.Vector = (VapHitBP.Point - VapHit.VP.Point).ToVector().Normalize()
                        Dim VapHitFlipped As New Common.ProcessINSFile.VWLochmessung.clsVWHit
                        ' The flipped approach hit cuts the same spaced line with SurfPlaneFlipped
                        ' and gets the reversed PlaneVector as its vector.
                        VapHitFlipped.VP.Point = VapSpacerLine.Intersect(VWLochMessung.SurfPlaneFlipped)
                        VapHitFlipped.VP.Vector = -curCSVFeature.PlaneVector
                        VWLochMessung.VapHitsFlipped.Add(VapHitFlipped)
                    Next

                    ' NeueBerechnungsEbene is set only by the TELRILIN_LD, cylinder, cone and cap
                    ' nut projection branches, and each of them also replaces BerechnungsEbene.
                    Dim NeueBerechnungsEbene As Plane = Nothing
                    ' This branch handles features without a known standard part. Parts with
                    ' another type fall through to the per-part branches, which project by hit
                    ' index and use fixed heights instead of MeasureDepth.
                    If curCSVFeature.Normteil Is Nothing _
                    OrElse curCSVFeature.Normteil.Typ = NORMTEILTYP.BND _
                    OrElse curCSVFeature.Normteil.Typ = NORMTEILTYP.UNBEKANNT Then
                        Select Case StrategyName
                            ' TELRILIN_LC hits are stored as built, without projection or depth shift.
                            ' A feature that carries a ball part never reaches this branch, and no
                            ' feature hits are added for it below.
                            Case "TELRILIN_LC"
                                For Each FeatHit As VectorPoint In FeatHitsBP
                                    Dim HitGG As New Common.ProcessINSFile.VWLochmessung.clsVWHit
                                    HitGG.VP.Point = FeatHit.Point
                                    HitGG.VP.Vector = FeatHit.Vector
                                    FeatHits.Add(HitGG)
                                Next
                            Case Else
                                ' Each feature base point yields a FeatHitCAD on BerechnungsEbene,
                                ' shifted by MeasureDepth along TestCenter, and a second hit where
                                ' its line meets MeasureDepthEbene. The two can differ, because
                                ' MeasureDepthEbene was built from FeatureCenterCAD along
                                ' PlaneVector.
                                For Each FeatHit As VectorPoint In FeatHitsBP

                                    Dim FeatHitCAD As New Common.ProcessINSFile.VWLochmessung.clsVWHit
                                    FeatHitCAD.VP.Point = FeatHit.Point
                                    FeatHitCAD.VP.Vector = FeatHit.Vector
                                    Dim FeatHitLine As New Line(FeatHit.Point, TestCenter)
                                    FeatHit.Point = Structures.Point3.IntersectLinePlane(FeatHitLine, BerechnungsEbene)
                                    ' The hit is moved MeasureDepth against the feature axis from
                                    ' the calculation plane. Example: depth 2 places it 2 below
                                    ' the plane, and a negated depth moves it the other way.
                                    FeatHitCAD.VP.Point = FeatHit.Point - curCSVFeature.MeasureDepth * TestCenter


                                    Dim FeatHitAtMeasureDepth As New Common.ProcessINSFile.VWLochmessung.clsVWHit
                                    ' The ID carries the hit's position in FeatHitsBP, so IDs
                                    ' follow the order in which the strategy added the hits.
                                    FeatHitAtMeasureDepth.ID = "VWHitAtMeasureDepth_" & CStr(FeatHitsBP.IndexOf(FeatHit))
                                    ' FeatHitLine was built before the base point was overwritten
                                    ' and still runs through the unprojected point, so the
                                    ' depth-plane hit does not depend on BerechnungsEbene.
                                    FeatHitAtMeasureDepth.VP.Point = Structures.Point3.IntersectLinePlane(FeatHitLine, MeasureDepthEbene)
                                    FeatHitAtMeasureDepth.VP.Vector = FeatHit.Vector
                                    FeatureHitsAtMeasureDepth.Add(FeatHitAtMeasureDepth)

                                    ' FeatHits and FeatureHitsAtMeasureDepth grow in step, one
                                    ' entry each per base point, so their indices match.
                                    FeatHits.Add(FeatHitCAD)
                                Next
                                Dim CenterLine = New Line(curCSVFeature.Center, TestCenter)
                                ' The center is intersected with the same depth plane as the hits,
                                ' so it stays consistent with FeatureHitsAtMeasureDepth.
                                FeatureHitsAtMeasureDepth.Center = Structures.Point3.IntersectLinePlane(CenterLine, MeasureDepthEbene)
                        End Select
                    Else
                        ' With a cylinder or thread-pin part, only TELRILIN_LD, TELRILIN_LB and
                        ' TELRILIN_LG add feature hits here. Any other strategy reaches Case Else,
                        ' and FeatHits stays empty.
                        If curCSVFeature.Normteil.Zylinder IsNot Nothing OrElse
                            curCSVFeature.Normteil.Gewindestift IsNot Nothing Then
                            'Punkte auf die Ebenen projizieren

                            Select Case StrategyName
                                Case "TELRILIN_LD"
                                    ' Unterkante lies T + 3 along TestCenter from m_FeatureCenter,
                                    ' and the pitch planes count from there. GewindeMitte, H - 3,
                                    ' is the room that the test below compares the pitches with.
                                    Dim Unterkante As Double = curCSVFeature.Normteil.Gewindestift.T + 3.0
                                    Dim Unterkante1PalneDepth As Double = 0
                                    Dim Unterkante2PalneDepth As Double = 0
                                    Dim GewindeMitte As Double = curCSVFeature.Normteil.Gewindestift.H - 3.0

                                    ' Pick the largest of 6, 4 or 2 pitches that still fits in H -
                                    ' 3. Example: T 5, H 15, pitch 1.5 gives Unterkante 8 and room
                                    ' 12. Six pitches is 9, which fits, so the planes lie at 8 +
                                    ' 4.5 = 12.5 and 8 + 9 = 17.
                                    If 6 * curCSVFeature.Normteil.Gewindestift.Pitch <= GewindeMitte Then
                                        Unterkante1PalneDepth = Unterkante + 3 * curCSVFeature.Normteil.Gewindestift.Pitch
                                        Unterkante2PalneDepth = Unterkante + 6 * curCSVFeature.Normteil.Gewindestift.Pitch

                                    ElseIf 4 * curCSVFeature.Normteil.Gewindestift.Pitch <= GewindeMitte Then
                                        Unterkante1PalneDepth = Unterkante + 2 * curCSVFeature.Normteil.Gewindestift.Pitch
                                        Unterkante2PalneDepth = Unterkante + 4 * curCSVFeature.Normteil.Gewindestift.Pitch

                                    ElseIf 2 * curCSVFeature.Normteil.Gewindestift.Pitch <= GewindeMitte Then
                                        Unterkante1PalneDepth = Unterkante + 1 * curCSVFeature.Normteil.Gewindestift.Pitch
                                        Unterkante2PalneDepth = Unterkante + 2 * curCSVFeature.Normteil.Gewindestift.Pitch

                                    Else
                                        ' Here only the first extra plane is set and
                                        ' Unterkante2PalneDepth stays 0. In that case hits 6 to 8
                                        ' are skipped and FeatHits gets six hits, not nine.
                                        Unterkante1PalneDepth = Unterkante + GewindeMitte - 1

                                    End If

                                    ' Hits are projected by index: 0-2 go to the Unterkante plane,
                                    ' 3-5 to the first pitch plane, 6-8 to the second. The nine
                                    ' hits built for TELRILIN_LD must stay in exactly this order and
                                    ' count, or Item() throws or picks the wrong level.
                                    For iH = 0 To 2
                                        ' The plane is rebuilt on each pass with the same values.
                                        ' After the loop it stays in NeueBerechnungsEbene and
                                        ' later becomes BerechnungsEbene for the position hits.
                                        NeueBerechnungsEbene = New Plane(m_FeatureCenter + Unterkante * TestCenter, TestCenter)
                                        ' Each finished hit takes the base vector unchanged and
                                        ' the point where the line through the base point along
                                        ' TestCenter meets the plane of its level. The same steps
                                        ' repeat for every level and part type below.
                                        Dim FeatHit = New Common.ProcessINSFile.VWLochmessung.clsVWHit
                                        Dim FeatHitBP = New VectorPoint
                                        FeatHitBP = FeatHitsBP.Item(iH)
                                        FeatHit.VP.Point = FeatHitBP.Point
                                        FeatHit.VP.Vector = FeatHitBP.Vector
                                        Dim FeatHitLine As New Line(FeatHitBP.Point, TestCenter)

                                        FeatHitBP.Point = Structures.Point3.IntersectLinePlane(FeatHitLine, NeueBerechnungsEbene)
                                        FeatHit.VP.Point = FeatHitBP.Point
                                        FeatHits.Add(FeatHit)
                                    Next
                                    For ivap = 3 To 5
                                        'Hits mit Unterkante1PalneDepth
                                        Dim Ebene1 As New Plane(m_FeatureCenter + Unterkante1PalneDepth * TestCenter, TestCenter)
                                        Dim FeatHit = New Common.ProcessINSFile.VWLochmessung.clsVWHit
                                        Dim FeatHitBP = New VectorPoint
                                        FeatHitBP = FeatHitsBP.Item(ivap)
                                        FeatHit.VP.Point = FeatHitBP.Point
                                        FeatHit.VP.Vector = FeatHitBP.Vector
                                        Dim FeatHitLine As New Line(FeatHitBP.Point, TestCenter)
                                        FeatHitBP.Point = Structures.Point3.IntersectLinePlane(FeatHitLine, Ebene1)
                                        FeatHit.VP.Point = FeatHitBP.Point
                                        FeatHits.Add(FeatHit)
                                    Next
                                    ' Zero serves as the marker for no second plane, which the
                                    ' last fallback above leaves in place.
                                    If Unterkante2PalneDepth <> 0 Then
                                        For iv As Integer = 6 To 8  'Hits mit Unterkante2PalneDepth
                                            Dim Ebene2 As New Plane(m_FeatureCenter + Unterkante2PalneDepth * TestCenter, TestCenter)
                                            Dim FeatHit = New Common.ProcessINSFile.VWLochmessung.clsVWHit
                                            Dim FeatHitBP = New VectorPoint
                                            FeatHitBP = FeatHitsBP.Item(iv)
                                            FeatHit.VP.Point = FeatHitBP.Point
                                            FeatHit.VP.Vector = FeatHitBP.Vector
                                            Dim FeatHitLine As New Line(FeatHitBP.Point, TestCenter)
                                            FeatHitBP.Point = Structures.Point3.IntersectLinePlane(FeatHitLine, Ebene2)
                                            FeatHit.VP.Point = FeatHitBP.Point
                                            FeatHits.Add(FeatHit)
                                        Next
                                    End If
                                    ' Replacing BerechnungsEbene here affects only the position
                                    ' and alignment hits below. Surface and approach hits were
                                    ' already projected onto the earlier plane.
                                    BerechnungsEbene = NeueBerechnungsEbene
                                Case "TELRILIN_LB", "TELRILIN_LG"
                                    ' Hits 0-2 go to one third of the cylinder height and hits 3-5
                                    ' to two thirds. The cylinder case must therefore keep its six
                                    ' feature hits in that order.
                                    Dim DV As Double = curCSVFeature.Normteil.Zylinder.H * 1 / 3 'Die Zylinderhöhe in 1/3 und 2/3
                                    Dim DVz As Double = curCSVFeature.Normteil.Zylinder.H * 2 / 3

                                    NeueBerechnungsEbene = New Plane(m_FeatureCenter + DV * TestCenter, TestCenter)
                                    For ivap = 0 To 2

                                        Dim FeatHit = New Common.ProcessINSFile.VWLochmessung.clsVWHit
                                        Dim FeatHitBP = New VectorPoint
                                        FeatHitBP = FeatHitsBP.Item(ivap)
                                        FeatHit.VP.Point = FeatHitBP.Point
                                        FeatHit.VP.Vector = FeatHitBP.Vector
                                        Dim FeatHitLine As New Line(FeatHitBP.Point, TestCenter)
                                        FeatHitBP.Point = Structures.Point3.IntersectLinePlane(FeatHitLine, NeueBerechnungsEbene)
                                        FeatHit.VP.Point = FeatHitBP.Point
                                        FeatHits.Add(FeatHit)
                                    Next
                                    Dim ZweiteEbene As New Plane(m_FeatureCenter + DVz * TestCenter, TestCenter)
                                    For ivap = 3 To 5
                                        Dim FeatHit = New Common.ProcessINSFile.VWLochmessung.clsVWHit
                                        Dim FeatHitBP = New VectorPoint
                                        FeatHitBP = FeatHitsBP.Item(ivap)
                                        FeatHit.VP.Point = FeatHitBP.Point
                                        FeatHit.VP.Vector = FeatHitBP.Vector
                                        Dim FeatHitLine As New Line(FeatHitBP.Point, TestCenter)
                                        FeatHitBP.Point = Structures.Point3.IntersectLinePlane(FeatHitLine, ZweiteEbene)
                                        FeatHit.VP.Point = FeatHitBP.Point
                                        FeatHits.Add(FeatHit)
                                    Next
                                    ' Cylinders continue with the 2/3 plane and cones with their
                                    ' second plane, while the other standard parts keep their
                                    ' first plane. Example: H 12 gives
                                    ' hits at 4 and 8, and the position hits use 8.
                                    BerechnungsEbene = ZweiteEbene
                                Case Else
                            End Select
                        ElseIf curCSVFeature.Normteil.Kegel IsNot Nothing Then
                            ' A cone part with any other strategy adds no feature hits and keeps
                            ' BerechnungsEbene as chosen at the start.
                            If StrategyName = "TELRILIN_LA" OrElse StrategyName = "TELRILIN_LF" Then

                                Dim zweiFunfundzwanzig = curCSVFeature.Normteil.Kegel.H * 25 / 40
                                Dim zweiZweiEinhalb = curCSVFeature.Normteil.Kegel.H * 32.5 / 40

                                ' Hits 0-2 (small-circle diameter) go to H*25/40 and hits 3-5 go
                                ' to H*32.5/40. This matches the order in which the cone case
                                ' added them.
                                NeueBerechnungsEbene = New Plane(m_FeatureCenter + (zweiFunfundzwanzig) * TestCenter, TestCenter)
                                For ivap = 0 To 2
                                    Dim FeatHit = New Common.ProcessINSFile.VWLochmessung.clsVWHit
                                    Dim FeatHitBP = New VectorPoint
                                    FeatHitBP = FeatHitsBP.Item(ivap)
                                    FeatHit.VP.Point = FeatHitBP.Point
                                    FeatHit.VP.Vector = FeatHitBP.Vector
                                    Dim FeatHitLine As New Line(FeatHitBP.Point, TestCenter)
                                    FeatHitBP.Point = Structures.Point3.IntersectLinePlane(FeatHitLine, NeueBerechnungsEbene)
                                    FeatHit.VP.Point = FeatHitBP.Point
                                    FeatHits.Add(FeatHit)
                                Next
                                Dim ZweiteEbene As New Plane(m_FeatureCenter + (zweiZweiEinhalb) * TestCenter, TestCenter)
                                For ivap = 3 To 5
                                    Dim FeatHit = New Common.ProcessINSFile.VWLochmessung.clsVWHit
                                    Dim FeatHitBP = New VectorPoint
                                    FeatHitBP = FeatHitsBP.Item(ivap)
                                    FeatHit.VP.Point = FeatHitBP.Point
                                    FeatHit.VP.Vector = FeatHitBP.Vector
                                    Dim FeatHitLine As New Line(FeatHitBP.Point, TestCenter)
                                    FeatHitBP.Point = Structures.Point3.IntersectLinePlane(FeatHitLine, ZweiteEbene)
                                    FeatHit.VP.Point = FeatHitBP.Point
                                    FeatHits.Add(FeatHit)
                                Next
                                BerechnungsEbene = ZweiteEbene
                            End If
                        ElseIf curCSVFeature.Normteil.Kugel IsNot Nothing Then

                        Else

                            If curCSVFeature.Normteil.Hutmutter IsNot Nothing Then
                                'Die Berechnung wird auf zwei Ebenen aufgeteilt:
                                'auf Höhe von Kopf D1 und Kopf D2
                                Dim hoeheTeilI As Double = curCSVFeature.Normteil.Hutmutter.H2
                                ' hoeheTeilI reads H2 and hoeheTeilII reads H1. This matches D2
                                ' for hits 0-2 and D1 for hits 3-5.
                                Dim hoeheTeilII As Double = curCSVFeature.Normteil.Hutmutter.H1
                                NeueBerechnungsEbene = New Plane(m_FeatureCenter + hoeheTeilI * TestCenter, TestCenter)
                                For ivap = 0 To 2
                                    Dim FeatHit = New Common.ProcessINSFile.VWLochmessung.clsVWHit
                                    Dim FeatHitBP = New VectorPoint
                                    FeatHitBP = FeatHitsBP.Item(ivap)
                                    FeatHit.VP.Point = FeatHitBP.Point
                                    FeatHit.VP.Vector = FeatHitBP.Vector
                                    Dim FeatHitLine As New Line(FeatHitBP.Point, TestCenter)
                                    FeatHitBP.Point = Structures.Point3.IntersectLinePlane(FeatHitLine, NeueBerechnungsEbene)
                                    FeatHit.VP.Point = FeatHitBP.Point
                                    FeatHits.Add(FeatHit)
                                Next
                                Dim ZweiteEbene As New Plane(m_FeatureCenter + hoeheTeilII * TestCenter, TestCenter)
                                For ivap = 3 To 5
                                    Dim FeatHit = New Common.ProcessINSFile.VWLochmessung.clsVWHit
                                    Dim FeatHitBP = New VectorPoint
                                    FeatHitBP = FeatHitsBP.Item(ivap)
                                    FeatHit.VP.Point = FeatHitBP.Point
                                    FeatHit.VP.Vector = FeatHitBP.Vector
                                    Dim FeatHitLine As New Line(FeatHitBP.Point, TestCenter)
                                    FeatHitBP.Point = Structures.Point3.IntersectLinePlane(FeatHitLine, ZweiteEbene)
                                    FeatHit.VP.Point = FeatHitBP.Point
                                    FeatHits.Add(FeatHit)
                                Next
                                ' The cap nut keeps its first plane, at H2, as the calculation
                                ' plane for the position hits, which were also built on D2.
                                BerechnungsEbene = NeueBerechnungsEbene

                            ElseIf curCSVFeature.Normteil.Typ = NORMTEILTYP.SPA Then
                                'Spannhülse
                                For Each FeatHit As VectorPoint In FeatHitsBP

                                    Dim FeatHitCAD As New Common.ProcessINSFile.VWLochmessung.clsVWHit
                                    FeatHitCAD.VP.Point = FeatHit.Point
                                    FeatHitCAD.VP.Vector = FeatHit.Vector
                                    Dim FeatHitLine As New Line(FeatHit.Point, TestCenter)
                                    FeatHit.Point = Structures.Point3.IntersectLinePlane(FeatHitLine, BerechnungsEbene)
                                    ' A part of type SPA gets the same projection and MeasureDepth
                                    ' shift as a feature without a standard part, but no hits on
                                    ' MeasureDepthEbene.
                                    FeatHitCAD.VP.Point = FeatHit.Point - curCSVFeature.MeasureDepth * TestCenter
                                    FeatHits.Add(FeatHitCAD)
                                Next
                            End If
                        End If


                    End If

                    ' This value is read only now, after the strategy cases may have reset it to
                    ' 0. A cap nut part forces 0 as well.
                    Dim BerechnungsEbeneMeasureDepthLaffett As Double = curCSVFeature.MeasureDepth_LageErkennung
                    'Für Hutmutter geht die Lageerkennung in der Tiefe nicht
                    If Not curCSVFeature.Normteil Is Nothing Then
                        If Not curCSVFeature.Normteil.Hutmutter Is Nothing Then
                            BerechnungsEbeneMeasureDepthLaffett = 0
                        End If
                    End If


                    ' Each position base point is copied, projected and shifted once, so
                    ' LagebestHitsCALC and LagebestHits end with the same count and order as
                    ' LagebestHitsBP.
                    For Each LageBestHit As VectorPoint In LagebestHitsBP
                        ' The copy is taken before this hit is projected and shifted.
                        VWLochMessung.LagebestHitsCALC.Add(LageBestHit.Clone())
                        Dim LageBestHitCAD As New Common.ProcessINSFile.VWLochmessung.clsVWHit
                        LageBestHitCAD.VP = LageBestHit
                        Dim LageBestHitLine As New Line(LageBestHit.Point, TestCenter)
                        Dim ptLageBest As Common.Math.WAI.Point = New Common.Math.WAI.Point
                        Select Case curCSVFeature.EnumVWMP
                            Case ENUM_VWMP.TELRILIN_AA, ENUM_VWMP.TELRILIN_AB, ENUM_VWMP.TELRILIN_AE, ENUM_VWMP.TELRILIN_AG
                                LageBestHitCAD.VP.Point = Structures.Point3.IntersectLinePlane(LageBestHitLine, HitMeasureDepth)
                                LagebestHits.Add(LageBestHitCAD)
                                If LagebestHitsBP.IndexOf(LageBestHit) = 0 Then
                                    Dim CenterLine = New Line(curCSVFeature.Center, TestCenter)
                                    LagebestHits.Center = Structures.Point3.IntersectLinePlane(CenterLine, HitMeasureDepth)
                                End If
                            Case Else
                                ' For TELRILIN_LD the position hits ignore where BerechnungsEbene
                                ' lies. They use a plane through their own base point, offset by
                                ' abstandVonBase.
                                If StrategyName = "TELRILIN_LD" Then
                                    Dim abstandVonBase As Double = 0
                                    If Not curCSVFeature.Normteil Is Nothing Then
                                        ' The position hits for TELRILIN_LD lie at (H - T)/2 + T above
                                        ' their own point along the plane normal. Example: H 15
                                        ' and T 5 give 10.
                                        If Not curCSVFeature.Normteil.Gewindestift Is Nothing Then abstandVonBase = (curCSVFeature.Normteil.Gewindestift.H - curCSVFeature.Normteil.Gewindestift.T) / 2 + curCSVFeature.Normteil.Gewindestift.T
                                    End If
                                    ' The offset runs along BerechnungsEbene.Vector, which for
                                    ' TELRILIN_LD is TestCenter, since the Unterkante plane was
                                    ' built with that normal.
                                    Dim PlaneD As New Plane(LageBestHit.Point + (abstandVonBase * BerechnungsEbene.Vector).ToPoint, BerechnungsEbene.Vector)
                                    ptLageBest = Structures.Point3.IntersectLinePlane(LageBestHitLine, PlaneD)
                                Else
                                    ' For all other strategies the position hits use the current
                                    ' BerechnungsEbene: the plane a standard-part branch left, or
                                    ' the one chosen at the start.
                                    ptLageBest = Structures.Point3.IntersectLinePlane(LageBestHitLine, BerechnungsEbene)
                                End If
                                ' The position hits are shifted against the feature axis by the
                                ' search depth. With depth 3 they end up 3 below their projected
                                ' point.
                                LageBestHitCAD.VP.Point = ptLageBest - BerechnungsEbeneMeasureDepthLaffett * TestCenter
                                LagebestHits.Add(LageBestHitCAD)

                        End Select
                    Next

                    ' Alignment hits are added in the order the long-slot case built them: the two
                    ' extra wall hits first, then P5 and P1.
                    For Each AlignHit As VectorPoint In AlignHitsBP
                        Dim AlignHitCAD As New Common.ProcessINSFile.VWLochmessung.clsVWHit
                        AlignHitCAD.VP = AlignHit
                        Dim AlignHitLine As New Line(AlignHit.Point, TestCenter)
                        AlignHit.Point = Structures.Point3.IntersectLinePlane(AlignHitLine, BerechnungsEbene)
                        ' Alignment hits exist only for long slots, which are the only case that
                        ' fills AlignHitsBP. They are shifted by MeasureDepth, not by the search
                        ' depth.
                        AlignHitCAD.VP.Point = AlignHitCAD.VP.Point - curCSVFeature.MeasureDepth * TestCenter
                        AlignHits.Add(AlignHitCAD)
                    Next

                    ' This is the same object whose lists were filled above.
                    Return curCSVFeature.Hitpattern.VWLochMessung
            End Select
        Catch ex As Exception
            ' After reporting, the function ends with the Nothing assigned at its start, not with
            ' the partly filled hit pattern that remains on curCSVFeature.
            Schreibe_DMISLikeToPP.GenericExeptionMessage(ex, "Berechne_AlleVWLochPunkteInCADReference")
        End Try

    End Function
    'Der Vektor wird im lokalen Koordinatensystem um den angegebenen Winkel gedreht
    Public Function Get_RotatedVectorInCADRefernce(LocalKS As PCDLRN.DmisMatrix, VectorToRotate As Vektor3, Angle As Double) As Vektor3
        ' Rotates VectorToRotate by Angle about the LocalKS axis picked from
        ' m_FeaturePCDLevelAxis. The matrix is turned, the vector is transformed forward into it,
        ' the matrix is turned back, and the result is transformed backward to CAD.
        Get_RotatedVectorInCADRefernce = New Vektor3()
        Try
            ' Level axis values 1 and 4 are swapped when converted to the plane type. Values 0, 2,
            ' 3 and 5 keep their number, and any other value leaves 0.
            Dim PCDLEVELAXIS As PCDLRN.ENUM_PLANE_TYPE = CType(0, PCDLRN.ENUM_PLANE_TYPE)
            Select Case m_FeaturePCDLevelAxis
                Case CType(1, PCDLRN.ENUM_AXIS_TYPE)
                    PCDLEVELAXIS = CType(4, PCDLRN.ENUM_PLANE_TYPE)
                Case CType(4, PCDLRN.ENUM_AXIS_TYPE)
                    PCDLEVELAXIS = CType(1, PCDLRN.ENUM_PLANE_TYPE)
                Case CType(2, PCDLRN.ENUM_AXIS_TYPE)
                    PCDLEVELAXIS = CType(2, PCDLRN.ENUM_PLANE_TYPE)
                Case CType(5, PCDLRN.ENUM_AXIS_TYPE)
                    PCDLEVELAXIS = CType(5, PCDLRN.ENUM_PLANE_TYPE)
                Case CType(0, PCDLRN.ENUM_AXIS_TYPE)
                    PCDLEVELAXIS = CType(0, PCDLRN.ENUM_PLANE_TYPE)
                Case CType(3, PCDLRN.ENUM_AXIS_TYPE)
                    PCDLEVELAXIS = CType(3, PCDLRN.ENUM_PLANE_TYPE)

            End Select
            ' The rotation is applied before the forward transform, so VectorRotate holds the
            ' input's components in the turned frame.
            LocalKS.RotateByAngle(Angle, PCDLEVELAXIS)
            Dim VectorRotate As New Vektor3
            VectorRotate = Schreibe_DMISLikeToPP.Transform_VectorForward_CADToPart(LocalKS, VectorToRotate)
            ' This reverse rotation must not be skipped. Every later call assumes LocalKS starts
            ' unrotated, and an exception after the first rotation leaves the matrix turned.
            LocalKS.RotateByAngle(-Angle, PCDLEVELAXIS)
            ' The backward transform uses the restored matrix, so the components from the turned
            ' frame are read back in the unturned frame. The result is the input vector turned
            ' about the chosen axis, in CAD coordinates.
            Return Schreibe_DMISLikeToPP.Transform_VectorBackward_CADToPart(LocalKS, VectorRotate)


        Catch ex As Exception
            ' On an exception the caller gets the new Vektor3 created at the top of the function.
            Schreibe_DMISLikeToPP.GenericExeptionMessage(ex, "Get_RotatedVectorInCADRefernce()")
        End Try

    End Function
End Module
End Namespace
