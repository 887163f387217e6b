' Builds fixed sample measurement objects from hard-coded coordinates, normals, tolerances and
' text fields. Get_BA assembles a contour point holding four features, and Get_VWFeat reuses it by
' taking the first of them. Get_CA builds a separate hole-type object with its own settings. Each
' call creates new instances, so callers can change the results without affecting later calls.
Imports System.Windows
Imports Common.ProcessINSFile.INS_RULES
Imports Common.ProcessINSFile.ProcessINSFile

Namespace ProcessINSFile.DataProvider
    ''' <summary>
    ''' Holds only shared factory methods and no state.
    ''' </summary>
    Public Class DataProvider_VWMP

        ''' <summary>
        ''' Builds a whole contour point through Get_BA and returns only its DP1 feature.
        ''' </summary>
        Public Shared Function Get_VWFeat() As ClsVWFeature
            Dim _VWFeat As ClsVWFeature = Nothing

            ' Errors are swallowed here; if Get_BA returned Nothing, reading .DP1 throws, is
            ' caught, and the function returns Nothing.
            Try

                With Get_BA()
                    _VWFeat = .DP1
                End With

            Catch ex As Exception

            End Try

            Return _VWFeat
        End Function

        ''' <summary>
        ''' Returns a fully populated VW_CA, or Nothing after showing the exception message.
        ''' </summary>
        Public Shared Function Get_CA() As VW_CA
            Dim _CA As VW_CA = Nothing

            Try
                ' The object is built on a new default oCSVSettings, and the values below then
                ' overwrite its fields.
                Dim _NewCA As New VW_CA(New oCSVSettings())

                With _NewCA
                    .ID = "MLREF1103_OHCA"
                    ' Measured and theoretical diameters are equal, so the diameter deviation in
                    ' this sample is zero.
                    .MeasDiameter = 15.7
                    .TheoDiameter = 15.7

                    ' Long and short depth and spacer are given as two separate pairs: 4/3.1 and
                    ' 2/1.1.
                    .LongDepth = 4
                    .LongSpacer = 3.1
                    .ShortDepth = 2
                    .ShortSpacer = 1.1

                    ' Hole options: a safe distance of 10, a stamped check at 2.2 that shows an
                    ' error when it fails, and the SHANK search mode.
                    .SafeDistance = 10
                    .HOLE_CheckDistanceStamped = 2.2
                    .HOLE_CheckStamped = True
                    .HOLE_Search = oCSVSettings.ENUM_SUCHLAUF.SHANK
                    .HOLE_ShowErrorMessageIfNotStamped = True


                    ' The sweep runs from 30 to 90; CounterClockwise holds the string "CA_CCW",
                    ' not a Boolean.
                    .StartAngle = 30
                    .EndAngle = 90
                    .CounterClockwise = "CA_CCW"

                    ' The feature ID copies the object ID, and THEO equals ACTL with normal
                    ' (0,0,1), so every positional deviation is zero.
                    .Feature.ID = .ID
                    .Feature.THEO.X = 647.8
                    .Feature.THEO.Y = -356.5
                    .Feature.THEO.Z = 70
                    .Feature.THEO.I = 0
                    .Feature.THEO.J = 0
                    .Feature.THEO.K = 1
                    .Feature.ACTL.X = 647.8
                    .Feature.ACTL.Y = -356.5
                    .Feature.ACTL.Z = 70
                    .Feature.ACTL.I = 0
                    .Feature.ACTL.J = 0
                    .Feature.ACTL.K = 1
                    ' This report vector is not normalised: its length is sqrt(0.75), about 0.866.
                    .Feature.ReportVector.I = 0.5
                    .Feature.ReportVector.J = 0.5
                    .Feature.ReportVector.K = 0.5
                    .Feature.ActlThickness = 0.123
                    .Feature.DimensionID = "HELLO_CA"
                    ' The tolerances are symmetric and grow by 0.1 for each axis, from ±0.1 on X
                    ' to ±0.5 on D.
                    .Feature.DimAxis_X.LoTol = -0.1
                    .Feature.DimAxis_X.UpTol = 0.1
                    .Feature.DimAxis_Y.LoTol = -0.2
                    .Feature.DimAxis_Y.UpTol = 0.2
                    .Feature.DimAxis_Z.LoTol = -0.3
                    .Feature.DimAxis_Z.UpTol = 0.3
                    .Feature.DimAxis_RT.LoTol = -0.4
                    .Feature.DimAxis_RT.UpTol = 0.4
                    .Feature.DimAxis_D.LoTol = -0.5
                    .Feature.DimAxis_D.UpTol = 0.5
                    .Feature.ERule = "H"
                    .Feature.T1 = "CA T1"
                    .Feature.T2 = "CA T2"
                    .Feature.T3 = "CA T3"
                End With

                ' The result is assigned only after every setter has succeeded, so a half-filled
                ' object is never returned.
                _CA = _NewCA

            Catch ex As Exception
                MessageBox.Show(ex.Message, "Get_CA", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

            Return _CA

        End Function

        ''' <summary>
        ''' Builds contour point "MRREF1200_RVBA" with two control points (DP1, DP2) and two design
        ''' points (PPP1, PPP2).
        ''' </summary>
        Public Shared Function Get_BA() As VWContourPoint
            Dim _VWContourPoint As VWContourPoint = Nothing
            Dim _VWFeature As ClsVWFeature

            Try
                ' The first argument sets the type text "VWBA"; the second is passed as Nothing.
                Dim _NewContourPoint As New VWContourPoint("VWBA", Nothing)

                '1. Designpunkt MELLETOR-Kontrollpunkt
                _VWFeature = New ClsVWFeature


                With _NewContourPoint
                    .ID = "MRREF1200_RVBA"
                    ' DP1 has the same ID as the contour point itself.
                    _VWFeature.ID = "MRREF1200_RVBA"
                    _VWFeature.Skip = False
                    _VWFeature.ERule = "V"
                    _VWFeature.DimensionID = "DIM_DP1"
                    _VWFeature.ActlThickness = 0.0
                    _VWFeature.Distance = 1.0
                    _VWFeature.T1 = "FORM_PT1"
                    _VWFeature.T2 = "__E_,_"
                    _VWFeature.T3 = ""

                    With _VWFeature
                        .ACTL.X = 475.0
                        .ACTL.Y = 250.91
                        .ACTL.Z = 97.322
                        .ACTL.I = 0
                        ' (0, 0.9945219, -0.1045285) is a unit vector: 0.98907 + 0.01093 ≈ 1.
                        .ACTL.J = 0.9945219
                        .ACTL.K = -0.1045285

                        .THEO.X = 475.0
                        .THEO.Y = 250.91
                        .THEO.Z = 97.322
                        .THEO.I = 0
                        .THEO.J = 0.9945219
                        .THEO.K = -0.1045285

                        .ReportVector.I = 0
                        .ReportVector.J = 0.9945219
                        .ReportVector.K = -0.1045285

                        .DimAxis_X.LoTol = -0.1
                        .DimAxis_Y.LoTol = -0.2
                        .DimAxis_Z.LoTol = -0.3
                        .DimAxis_RT.LoTol = -0.4
                        .DimAxis_X.UpTol = 0.1
                        .DimAxis_Y.UpTol = 0.2
                        .DimAxis_Z.UpTol = 0.3
                        .DimAxis_RT.UpTol = 0.4
                    End With
                    ' DP1 is stored before _VWFeature is replaced, so each slot keeps its own
                    ' instance.
                    .DP1 = _VWFeature


                    ' A fresh ClsVWFeature for each slot keeps the four features from sharing one
                    ' object.
                    _VWFeature = New ClsVWFeature
                    _VWFeature.ID = "MRREF1201_OGBA"
                    _VWFeature.Skip = False
                    _VWFeature.ERule = "G"
                    _VWFeature.ActlThickness = 0.0
                    _VWFeature.Distance = 1.0
                    _VWFeature.DimensionID = "DIM_DP2"
                    _VWFeature.T1 = "FORM_PT2"
                    _VWFeature.T2 = "__E_,_"
                    _VWFeature.T3 = ""

                    With _VWFeature
                        .ACTL.X = 475.0
                        .ACTL.Y = 226.899
                        .ACTL.Z = 113.953
                        .ACTL.I = 0
                        ' (0, -0.44755, 0.8942589) is also a unit vector: 0.2003 + 0.7997 ≈ 1.
                        .ACTL.J = -0.44755
                        .ACTL.K = 0.8942589

                        .THEO.X = 475.0
                        .THEO.Y = 226.899
                        .THEO.Z = 113.953
                        .THEO.I = 0
                        .THEO.J = -0.44755
                        .THEO.K = 0.8942589

                        .ReportVector.I = 0
                        .ReportVector.J = -0.44755
                        .ReportVector.K = 0.8942589

                        .DimAxis_X.LoTol = -0.1
                        .DimAxis_Y.LoTol = -0.2
                        .DimAxis_Z.LoTol = -0.3
                        .DimAxis_RT.LoTol = -0.4
                        .DimAxis_X.UpTol = 0.1
                        .DimAxis_Y.UpTol = 0.2
                        .DimAxis_Z.UpTol = 0.3
                        .DimAxis_RT.UpTol = 0.4
                    End With
                    .DP2 = _VWFeature


                    'Designpunkte
                    _VWFeature = New ClsVWFeature
                    ' The design points use Distance 3.0 instead of 1.0 and set no axis
                    ' tolerances; PPP1 also carries a thickness of 0.123.
                    _VWFeature.ID = "MRREF1200_RVBA_01"
                    _VWFeature.Skip = False
                    _VWFeature.ERule = "_"
                    _VWFeature.DimensionID = "DIM_PPP1"
                    _VWFeature.ActlThickness = 0.123
                    _VWFeature.Distance = 3.0
                    _VWFeature.T1 = ""
                    _VWFeature.T2 = ""
                    _VWFeature.T3 = ""

                    With _VWFeature
                        .ACTL.X = 475.0
                        .ACTL.Y = 250.701
                        .ACTL.Z = 95.333
                        .ACTL.I = 0
                        .ACTL.J = 0.9945219
                        .ACTL.K = -0.1045285

                        .THEO.X = 475.0
                        .THEO.Y = 250.701
                        .THEO.Z = 95.333
                        .THEO.I = 0
                        .THEO.J = 0.9945219
                        .THEO.K = -0.1045285

                        .ReportVector.I = 0
                        .ReportVector.J = 0.9945219
                        .ReportVector.K = -0.1045285
                    End With
                    .PPP1 = _VWFeature


                    _VWFeature = New ClsVWFeature
                    _VWFeature.ID = "MRREF1200_RVBA_02"
                    _VWFeature.Skip = False
                    _VWFeature.ERule = "_"
                    _VWFeature.DimensionID = "DIM_PPP2"
                    _VWFeature.ActlThickness = 0.0
                    _VWFeature.Distance = 3.0
                    _VWFeature.T1 = ""
                    _VWFeature.T2 = ""
                    _VWFeature.T3 = ""

                    With _VWFeature
                        .ACTL.X = 475.0
                        .ACTL.Y = 225.11
                        .ACTL.Z = 113.058
                        .ACTL.I = 0
                        .ACTL.J = -0.44755
                        .ACTL.K = 0.8942589

                        .THEO.X = 475.0
                        .THEO.Y = 225.11
                        .THEO.Z = 113.058
                        .THEO.I = 0
                        .THEO.J = -0.44755
                        .THEO.K = 0.8942589

                        .ReportVector.I = 0
                        ' PPP2's report vector is the negation of its THEO and ACTL normal, while
                        ' the other three features repeat their normal.
                        .ReportVector.J = 0.44755
                        .ReportVector.K = -0.8942589
                    End With
                    .PPP2 = _VWFeature


                End With

                ' Assigned only after the whole build succeeds; otherwise Nothing is returned
                ' after the message.
                _VWContourPoint = _NewContourPoint

            Catch ex As Exception
                MessageBox.Show(ex.Message, "Get_BA", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

            Return _VWContourPoint

        End Function

    End Class
End Namespace
