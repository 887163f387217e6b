Imports Common.Math.WAI
Imports PCDLRN
Namespace WriteFeaturesToPP
''' <summary>
''' Builds alignment matrices from direction vectors for the program.
''' </summary>
Module Module_DMISMatrix

    ''' <summary>
    ''' Jede Matrix wird durch drei Achsen aufgespannt. In DMIS sind dafür die Bezeichnungen Primary-, Secondary-, Tertiary- und Offset-Axis (als Achsen) anzutreffen.
    ''' Die Achsen stehen jeweils senkrecht aufeinander. Dies wird ausgenutzt, um bei gegebenen Richtungsvektoren (bzw. bei vorgegebener Geometrie) die dritte Achse zu berechnen.
    ''' In Anlehnung an obige DMIS-Bezeichnungen gibt es für diese Routine zwei Eingaberichtungsvektoren
    ''' 1. LevelVector bezieht sich immer auf die kleinste (oder starke Achse) 
    ''' 2. RotateVector bezieht sich auf die mittlere Achse ( bei Strategie BP die kurze Richtung) 
    ''' außerdem RotationAxis und LevelAxis um festzustellen, welcher Richtungsvektor zu welchem Vektor der Matrix zugeordnet werden soll.
    ''' Ergebnis als DmisMatrix. Nur die Lage der Vektoren ist entscheidend.
    ''' </summary>
    ''' <param name="LevelVector"></param>
    ''' <param name="Center">Immer zwingend </param>
    ''' <param name="RotateVector">Nur die Richtung des Vektors ist wichtig</param>
    ''' <param name="LevelAxis"></param>
    ''' <param name="RotateAxis"></param>
    ''' <returns></returns>
    Public Function Create_InternalDMISMatrix(LevelVector As Vektor3, Center As Point, RotateVector As Vektor3, LevelAxis As ENUM_AXIS_TYPE, RotateAxis As ENUM_AXIS_TYPE) As DmisMatrix
        ' Created before the Try, so a failure inside it still returns this matrix, holding only
        ' the axes assigned up to that point.
        Create_InternalDMISMatrix = CreateObject("PCDLRN.DmisMatrix")
        Try
            '  Die drei Matrixachsen stehen immer senkrecht aufeinander und enthalten jeweils die (normierte) Richtungsvektoren.
            Dim AxisData As POINTDATA = CreateObject("PCDLRN.POINTDATA")  'Erste Achse der Matrix (NormalVector)
            Dim AxisData2 As POINTDATA = CreateObject("PCDLRN.POINTDATA")   'Zweite Achse der Matrix (SecondaryAxisData)
            Dim AxisData3 As POINTDATA = CreateObject("PCDLRN.POINTDATA")  'Dritte Achse der Matrix (TernaryAxisData)
            Dim Center0 As POINTDATA = CreateObject("PCDLRN.POINTDATA")  'Ursprung der Matrix (Offset)
            Center0.XYZ(Center.X, Center.Y, Center.Z)

            ' Inputs are normalised, and RotateVector is made perpendicular to LevelVector, so the
            ' cross product of the two is a unit vector and the three axes are orthonormal.
            LevelVector = LevelVector.Normalize
            RotateVector = RotateVector.Normalize
            ' (L×R)×L = R - L(L·R) for a unit L: the part of RotateVector perpendicular to LevelVector.
            RotateVector = Structures.Vektor3.Cross(Structures.Vektor3.Cross(LevelVector, RotateVector), LevelVector).Normalize

            Dim dummyAchse3 As New Vektor3 'Wird gleich gefüllt. Lokale Routine
            Select Case LevelAxis
                ' A negative axis type reverses the vector, so the stored axis points the other
                ' way. For example, LevelVector (0,0,1) with ipNegativeZ becomes the Z axis
                ' (0,0,-1). This happens before the cross products, so they use the reversed
                ' vectors.
                Case ENUM_AXIS_TYPE.ipNegativeX, ENUM_AXIS_TYPE.ipNegativeY, ENUM_AXIS_TYPE.ipNegativeZ
                    LevelVector = LevelVector.Reverse
            End Select
            Select Case RotateAxis
                Case ENUM_AXIS_TYPE.ipNegativeX, ENUM_AXIS_TYPE.ipNegativeY, ENUM_AXIS_TYPE.ipNegativeZ
                    RotateVector = RotateVector.Reverse
            End Select

            ' If LevelAxis and RotateAxis name the same axis, no inner case matches, and two axes
            ' stay as created.
            Select Case LevelAxis
                Case PCDLRN.ENUM_AXIS_TYPE.ipNegativeX, PCDLRN.ENUM_AXIS_TYPE.ipPositiveX
                    AxisData.IJK(LevelVector.I, LevelVector.J, LevelVector.K)
                    Select Case RotateAxis
                        Case PCDLRN.ENUM_AXIS_TYPE.ipNegativeY, PCDLRN.ENUM_AXIS_TYPE.ipPositiveY
                            AxisData2.IJK(RotateVector.I, RotateVector.J, RotateVector.K)
                            ' Operand order in every branch follows X×Y=Z, Y×Z=X, Z×X=Y, so the
                            ' system stays right-handed. Swapping the operands flips the third
                            ' axis. For example, Level (1,0,0) on X and Rotate (0,1,0) on Y give Z
                            ' (0,0,1).
                            dummyAchse3 = Structures.Vektor3.Cross(LevelVector, RotateVector)
                            AxisData3.IJK(dummyAchse3.I, dummyAchse3.J, dummyAchse3.K)
                        Case PCDLRN.ENUM_AXIS_TYPE.ipNegativeZ, PCDLRN.ENUM_AXIS_TYPE.ipPositiveZ
                            AxisData3.IJK(RotateVector.I, RotateVector.J, RotateVector.K)
                            dummyAchse3 = Structures.Vektor3.Cross(RotateVector, LevelVector)
                            AxisData2.IJK(dummyAchse3.I, dummyAchse3.J, dummyAchse3.K)
                    End Select
                Case PCDLRN.ENUM_AXIS_TYPE.ipNegativeY, PCDLRN.ENUM_AXIS_TYPE.ipPositiveY
                    AxisData2.IJK(LevelVector.I, LevelVector.J, LevelVector.K)
                    Select Case RotateAxis
                        Case PCDLRN.ENUM_AXIS_TYPE.ipNegativeX, PCDLRN.ENUM_AXIS_TYPE.ipPositiveX
                            AxisData.IJK(RotateVector.I, RotateVector.J, RotateVector.K)
                            dummyAchse3 = Structures.Vektor3.Cross(RotateVector, LevelVector)
                            AxisData3.IJK(dummyAchse3.I, dummyAchse3.J, dummyAchse3.K)
                        Case PCDLRN.ENUM_AXIS_TYPE.ipNegativeZ, PCDLRN.ENUM_AXIS_TYPE.ipPositiveZ
                            AxisData3.IJK(RotateVector.I, RotateVector.J, RotateVector.K)
                            dummyAchse3 = Structures.Vektor3.Cross(LevelVector, RotateVector)
                            AxisData.IJK(dummyAchse3.I, dummyAchse3.J, dummyAchse3.K)
                    End Select
                Case PCDLRN.ENUM_AXIS_TYPE.ipNegativeZ, PCDLRN.ENUM_AXIS_TYPE.ipPositiveZ
                    AxisData3.IJK(LevelVector.I, LevelVector.J, LevelVector.K)
                    Select Case RotateAxis
                        Case PCDLRN.ENUM_AXIS_TYPE.ipNegativeX, PCDLRN.ENUM_AXIS_TYPE.ipPositiveX
                            AxisData.IJK(RotateVector.I, RotateVector.J, RotateVector.K)
                            ' Level (0,0,1) on Z and Rotate (1,0,0) on X give Z×X = (0,1,0) as the
                            ' Y axis.
                            dummyAchse3 = Structures.Vektor3.Cross(LevelVector, RotateVector)
                            AxisData2.IJK(dummyAchse3.I, dummyAchse3.J, dummyAchse3.K)
                        Case PCDLRN.ENUM_AXIS_TYPE.ipNegativeY, PCDLRN.ENUM_AXIS_TYPE.ipPositiveY
                            AxisData2.IJK(RotateVector.I, RotateVector.J, RotateVector.K)
                            dummyAchse3 = Structures.Vektor3.Cross(RotateVector, LevelVector)
                            AxisData.IJK(dummyAchse3.I, dummyAchse3.J, dummyAchse3.K)
                    End Select
            End Select
            'The DmisMatrix class is used to encapsulate DMIS Matrix. A Matrix is defined  by three axes that represents the three vectors that describes the CAD defined orientation. Together with a centrum orientation.
            Create_InternalDMISMatrix.PrimaryAxis = AxisData
            Create_InternalDMISMatrix.SecondaryAxis = AxisData2
            Create_InternalDMISMatrix.TertiaryAxis = AxisData3
            Create_InternalDMISMatrix.Offset = Center0
        Catch ex As Exception
            ' The error is reported here and the partly filled matrix is still returned.
            Schreibe_DMISLikeToPP.GenericExeptionMessage(ex, $"{NameOf(Create_InternalDMISMatrix)}()")
        End Try
    End Function

End Module
End Namespace
