' Fills in the tolerance items of a CSV feature, computes probe and edge points from a
' TELRILIN_FORM_PT1 reference feature, and mirrors and flips the feature's direction data.
' ProcessTOLItem sets an item's axis letter, allowed letters, nominal and output flag from the
' item type and the Firma setting. For Lanromex_70 it also links that setting's per-axis
' attributes by index. Mirror takes a copy from a list, renames it with Get_MirroredFeatureID,
' negates its Y and J fields and passes it on to TG, TXT and MST. FlipVector and
' ResetToUnflippedVector rebuild the live I/J/K sets from the stored unflipped values. The flag
' FlipVector sets changes what Compute_EdgePointForBK_TARG returns. Every method catches its own
' exceptions, shows a message box and returns its failure value.
Imports Common.BasisKlassen
Imports Common.Math.WAI
Imports Common.Math.WAI.Structures
Imports Common.ProcessINSFile.ProcessINSFile
Imports Common.CommonEnumerations
Imports Common.SerializableCommentClasses
Imports System.ComponentModel
Imports System.Windows
Imports Common.Math
Imports Common.ProcessThePPCommands
Imports Common.ProcessThePPCommands.SharedPattern
Imports Point = Common.Math.WAI.Point


Namespace ProcessINSFile

Partial Public Class ClsCSVFeature
    Implements ICloneable
    Implements INotifyPropertyChanged
    Implements ICSVFeature

#Region "Member Declarations"

    ''' <summary>
    ''' Defines the ConstClassName
    ''' </summary>

#End Region


#Region "Public Methods"


#Region "eRules"


    ''' <summary>
    ''' ProcessTOLItem 
    ''' </summary>
    ''' <param name="Item">The Item <see cref="CSV_TOL"/></param>
    ''' <returns>The <see cref="Boolean"/></returns>
    Private Function ProcessTOLItem(ByRef Item As CSV_TOL, ByVal sMP As String, ByVal IndexAxis As Int32) As Boolean
        ' Built before the Try so the catch block can use it as the message box caption.
        Dim Msg As String = String.Format("{0} - {1}", ConstClassName, "ProcessTOLItem")
        ' Stays False only when an exception is thrown. Unsupported types and feature types just
        ' show a warning and still reach the True at the end.
        ProcessTOLItem = False

        Try
            ' Item types are compared as strings, so "10" and "010" are different cases.
            Dim sType = Item.Type
            Select Case sType

                Case "10"
                    ' Types 10, 11 and 12 map to a single X, Y or Z axis and take the nominal from
                    ' the matching coordinate. For Lanromex_70 the output flag is always forced on.
                    OutputFlags.Is_TolItem_1_ERuleDimension = CBool(Item.OutputFlag)
                    If CSVSettings.Firma = ENUM_COMPANIES.Lanromex_70 Then OutputFlags.Is_TolItem_1_ERuleDimension = True

                    Item.PossibleAxisLetters = {"X"}
                    Item.AxisLetter = "X"
                    Item.Nominal = X

                Case "11"
                    OutputFlags.Is_TolItem_2_ERuleDimension = CBool(Item.OutputFlag)
                    If CSVSettings.Firma = ENUM_COMPANIES.Lanromex_70 Then OutputFlags.Is_TolItem_2_ERuleDimension = True

                    Item.PossibleAxisLetters = {"Y"}
                    Item.AxisLetter = "Y"
                    Item.Nominal = Y

                Case "12"
                    OutputFlags.Is_TolItem_3_ERuleDimension = CBool(Item.OutputFlag)
                    If CSVSettings.Firma = ENUM_COMPANIES.Lanromex_70 Then OutputFlags.Is_TolItem_3_ERuleDimension = True

                    Item.PossibleAxisLetters = {"Z"}
                    Item.AxisLetter = "Z"
                    Item.Nominal = Z

                Case "2", "3", "4"

                    ' For types 2 to 4 the result depends on Firma. The first group forces the
                    ' type-4 flag on and starts from "D". The second group takes the flag from the
                    ' item. Any other Firma leaves the item as it is.
                    Select Case CSVSettings.Firma

                        Case ENUM_COMPANIES.Lanromex_70, ENUM_COMPANIES.WELRIFEN
                            ' ''aktuell:
                            OutputFlags.Is_TolItem_4_ERuleDimension = True

                            Item.AxisLetter = "D"
                            Item.PossibleAxisLetters = {"D", "RT", "W", "3D"}

                            ' Refines the default "D" set just above. Type 2 becomes "RT" only for
                            ' BPT features. Type 3 always becomes "RT" with nominal "0". Type 4
                            ' becomes "D" for CIR.
                            Select Case Item.Type
                                Case "2"
                                    Select Case CSVFeatureType
                                        Case "BPT"
                                            Item.AxisLetter = "RT"
                                        Case Else
                                            ' An unsupported feature type keeps the default "D"
                                            ' and processing goes on.
                                            MessageBox.Show("Not yet supported CSVFeatureType for NORVEX :" & CSVFeatureType & vbCrLf & vbCrLf & CSVFeatureName, "ClsCSVFeature - ProcessTOLItem()", MessageBoxButton.OK, MessageBoxImage.Warning)

                                    End Select

                                Case "3"
                                    Item.AxisLetter = "RT"
                                    Item.Nominal = "0"
                                Case "4"
                                    Select Case CSVFeatureType
                                        Case "CIR"
                                            Item.AxisLetter = "D"
                                        ' SLT and DIST-C keep the "D" assigned before this Select.
                                        Case "SLT", "DIST-C"
                                            ' ''Do nothing
                                        Case Else
                                            MessageBox.Show("Not yet supported CSVFeatureType for NORVEX :" & CSVFeatureType & vbCrLf & vbCrLf & CSVFeatureName, "ClsCSVFeature - ProcessTOLItem()", MessageBoxButton.OK, MessageBoxImage.Warning)
                                    End Select
                                Case Else
                                    MessageBox.Show("Not yet supported Item.Type for NORVEX :" & Item.Type & vbCrLf & vbCrLf & CSVFeatureName, "ClsCSVFeature - ProcessTOLItem()", MessageBoxButton.OK, MessageBoxImage.Warning)
                            End Select


                        ' This group's allowed letters add "PT" to the first group's set, and its
                        ' flag follows the item's own OutputFlag.
                        Case ENUM_COMPANIES.Velrator_97, ENUM_COMPANIES.Jaguar, ENUM_COMPANIES.Torronix_57
                            ' ''97 und 57:
                            OutputFlags.Is_TolItem_4_ERuleDimension = CBool(Item.OutputFlag)
                            Item.PossibleAxisLetters = {"D", "RT", "3D", "W", "PT"}

                            Select Case Item.Type
                                ' Types 2 and 3 get fixed letters and a zero nominal. Type 4's
                                ' letter depends on the feature's MP property instead.
                                Case "2"
                                    Item.AxisLetter = "RT"
                                    Item.Nominal = "0"
                                Case "3"
                                    Item.AxisLetter = "PT"
                                    Item.Nominal = "0"
                                Case "4"
                                    ' The choice is made on MP, not on the sMP parameter. For
                                    ' example, MP "GB" gives "D", "VA" gives "3D", "VB" gives "L"
                                    ' and an unlisted code such as "XX" gives "W".
                                    Select Case MP
                                        Case "CA", "CB", "CD", "GA", "GB", "GD", "HA", "HB", "HD", "LA", "LB", "LC"
                                            ' MP CA - CD, GA - GD, HA - HD und LA - LC will use the Distance AxisLetter for ID codes
                                            Item.AxisLetter = "D"
                                        Case "VA"
                                            Item.AxisLetter = "3D"
                                        Case "VB"
                                            Item.AxisLetter = "L"
                                        Case Else
                                            Item.AxisLetter = "W"
                                    End Select
                                Case Else
                                    MessageBox.Show("Not yet supported Item.Type for TELRILIN :" & Item.Type & vbCrLf & vbCrLf & CSVFeatureName, "ClsCSVFeature - ProcessTOLItem()", MessageBoxButton.OK, MessageBoxImage.Warning)
                            End Select

                        ' Other Firma values do not set the type-4 flag, the axis letter or the
                        ' nominal for these types.
                        Case Else
                            ''Do nothing


                    End Select


                Case "13"
                    ' This is set for every Firma before the company Select below, so the type-13
                    ' flag always follows the item's OutputFlag.
                    OutputFlags.Is_TolItem_5_ERuleDimension = CBool(Item.OutputFlag)

                    Item.AxisLetter = "L"
                    Item.PossibleAxisLetters = {"L"}

                    ' Axis and flag are already set above, so Lanromex_70 only adds a warning and the
                    ' item keeps "L".
                    Select Case CSVSettings.Firma
                        Case ENUM_COMPANIES.Lanromex_70
                            MessageBox.Show("Not yet supported Item.Type for NORVEX :" & Item.Type & vbCrLf & vbCrLf & CSVFeatureName, "ClsCSVFeature - ProcessTOLItem()", MessageBoxButton.OK, MessageBoxImage.Warning)
                        Case ENUM_COMPANIES.Velrator_97, ENUM_COMPANIES.Jaguar, ENUM_COMPANIES.Torronix_57
                            OutputFlags.Is_TolItem_5_ERuleDimension = CBool(Item.OutputFlag)
                            Item.PossibleAxisLetters = {"L"}
                            Item.AxisLetter = "L"

                        Case Else
                            ''Do nothing
                    End Select

                Case "1"
                    ' Type 1 is handled only for WELRIFEN and sets the type-4 flag. Other
                    ' companies leave the item untouched.
                    Select Case CSVSettings.Firma
                        Case ENUM_COMPANIES.WELRIFEN

                            OutputFlags.Is_TolItem_4_ERuleDimension = CBool(Item.OutputFlag)
                            Item.PossibleAxisLetters = {"RT"}
                            Item.AxisLetter = "RT"
                            Item.Nominal = "0"
                    End Select

                ' Unknown types only warn. The Lanromex linking below still runs and the function
                ' returns True.
                Case Else
                    MessageBox.Show("InitializeERuleDimensions: Not yet supported - " & Item.Type & vbCrLf & vbCrLf & CSVFeatureName, ClsCSVFeature.ConstClassName,
                                    MessageBoxButton.OK, MessageBoxImage.Warning)
            End Select

            ' Runs after the type handling for every item type, including unsupported ones.
            Select Case CSVSettings.Firma
                Case ENUM_COMPANIES.Lanromex_70
                    If Not LanromexIDAttributes Is Nothing Then
                        ' Lanromex K fields are linked both ways, from item to fields and from fields
                        ' back to item. When IndexAxis is beyond the list, the item keeps its
                        ' previous fields.
                        If LanromexIDAttributes.KFieldsPerFeature.Count > IndexAxis Then
                            Dim KFields = LanromexIDAttributes.KFieldsPerFeature.Item(IndexAxis)
                            Item.LanromexKFields = KFields
                            KFields.Tol = Item
                        End If

                        '' Kopiere Level Attributes an das Item
                        If Not LanromexIDAttributes.AxisLevelAttributesPerFeature Is Nothing Then
                            ' AxisLevelAttributesPerFeature is an array, so its bound is checked
                            ' with Length. If IndexAxis is out of range, the item's earlier level
                            ' attribute is kept.
                            If LanromexIDAttributes.AxisLevelAttributesPerFeature.Length > IndexAxis Then
                                Item.LanromexLevelAttribute = LanromexIDAttributes.AxisLevelAttributesPerFeature(IndexAxis)
                            End If
                        End If
                    End If

                Case Else
                    ''Do nothing
            End Select

            ' Reached only when no exception was thrown, whatever branches were taken above.
            ProcessTOLItem = True

        Catch ex As Exception
            MessageBox.Show(ex.Message, Msg, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try


    End Function


#End Region


#Region "TELRILIN Compute Target"

    ''' <summary>
    ''' Compute_TARGForTELRILIN verschiebt den übergeben Punkt in Richtung der Materialstärke     
    ''' </summary>
    ''' <param name="X">The X <see cref="Double"/></param>
    ''' <param name="Y">The Y <see cref="Double"/></param>
    ''' <param name="Z">The Z <see cref="Double"/></param>
    ''' <returns>The <see cref="Boolean"/></returns>
    Public Function Compute_TARGForTELRILIN_CUT_PT(ByRef X As Double, ByRef Y As Double, ByRef Z As Double, IsAddieren As Boolean) As Boolean
        ' If the offset or thickness cannot be converted, the exception comes before any
        ' coordinate changes. X, Y and Z then stay unchanged and the result is False.
        Compute_TARGForTELRILIN_CUT_PT = False

        Try
            Dim FeatureName = RoleName
            ' The offset is read from the MST parameter with this role name on OPR's feature. CDbl
            ' throws if the value is missing or not numeric.
            Dim Offset = CDbl(OPR.CSVFeature.MST.FindParamValueByRolename("TELRILIN_OFFSET_PROBING_PT"))
            Dim Thick = CDbl(Me.Thick)

            ' The shift length is Thick minus twice Offset, taken along OPR's feature vector
            ' rather than this feature's. For example, Thick 2 and Offset 0.5 give 1, so with
            ' vector (0,0,1) only Z moves, by 1.
            Dim Sx As Double = OPR.CSVFeature.I * (-Offset + Thick - Offset)
            Dim Sy As Double = OPR.CSVFeature.J * (-Offset + Thick - Offset)
            Dim Sz As Double = OPR.CSVFeature.K * (-Offset + Thick - Offset)

            ' X, Y and Z are ByRef, so the caller's variables are moved. Adding and then
            ' subtracting with the same inputs returns them to their start values.
            If IsAddieren Then
                X = X + Sx
                Y = Y + Sy
                Z = Z + Sz
            Else

                X = X - Sx
                Y = Y - Sy
                Z = Z - Sz

            End If

            Compute_TARGForTELRILIN_CUT_PT = True

        Catch ex As Exception
            MessageBox.Show(ex.Message, "ClsCSVFeature - Compute_TARGForTELRILIN_CUT_PT()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try

    End Function

    ''' <summary>
    ''' Compute_EdgePointForBK_THEO   
    ''' Compute_EdgePointForBK bestimmt den Projektionspuntk des Blechkanten im Bezug zu TELRILIN_FORM_PT1       
    ''' </summary>
    ''' <returns>The <see cref="Point"/></returns>
    Public Function Compute_EdgePointForBK_THEO() As Point
        ' Returns Nothing when FORM_PT1 is missing or an exception is caught.
        Compute_EdgePointForBK_THEO = Nothing

        Try

            Dim FeatureName = RoleName
            Dim FeatureCutPT = OPR.FindCSVFeature_ByRoleName("TELRILIN_CUT_PT")
            Dim FeatureFormPT1 = OPR.FindCSVFeature_ByRoleName("TELRILIN_FORM_PT1")

            ' Without a TELRILIN_FORM_PT1 feature in OPR there is no reference plane, so Nothing
            ' is returned.
            If FeatureFormPT1 Is Nothing Then
                Compute_EdgePointForBK_THEO = Nothing
                Exit Function
            End If

            Dim Punkt As Point
            Dim Vector As Vektor3
            Dim EBene As Plane

            Select Case RoleName

                Case "TELRILIN_CUT_PT"
            End Select
            ' The plane passes through FORM_PT1's position with FORM_PT1's I/J/K as its normal.
            ' This feature's own X/Y/Z, taken before any flip adjustment, is the point passed to
            ' ProjectPointToPlane.
            Punkt = New Point(FeatureFormPT1.X, FeatureFormPT1.Y, FeatureFormPT1.Z)
            Vector = New Vektor3(FeatureFormPT1.I, FeatureFormPT1.J, FeatureFormPT1.K)
            Dim PunktAA As Point = New Point(Me.X, Me.Y, Me.Z)

            EBene = New Plane(Punkt, Vector)
            Compute_EdgePointForBK_THEO = Point3.ProjectPointToPlane(PunktAA, EBene)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "ClsCSVFeature - Compute_EdgePointForBK_THEO()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try

    End Function

    ''' <summary>
    ''' Compute_EdgePointForBK_TARG
    ''' Compute_EdgePointForBK_TARG bestimmt den Projektionspuntk des Blechkanten im Bezug zu TELRILIN_FORM_PT1   
    ''' </summary>
    ''' <returns>The <see cref="Point"/></returns>
    Public Function Compute_EdgePointForBK_TARG() As Point
        ' Same plane as the THEO variant but built from FeatureData, with an extra thickness shift
        ' for flipped features.
        Compute_EdgePointForBK_TARG = Nothing

        Try

            Dim FeatureName = RoleName
            Dim FeatureFormPT1 = OPR.FindCSVFeature_ByRoleName("TELRILIN_FORM_PT1")

            If FeatureFormPT1 Is Nothing Then
                Compute_EdgePointForBK_TARG = Nothing
                Exit Function
            End If

            ' An empty Thick returns Nothing even when the feature is not marked for flipping and
            ' the thickness would not be used.
            If String.IsNullOrEmpty(Me.Thick) Then
                Compute_EdgePointForBK_TARG = Nothing
                Exit Function
            End If

            Dim Punkt As Point
            Punkt = New Point(FeatureFormPT1.X, FeatureFormPT1.Y, FeatureFormPT1.Z)

            ' FORM_PT1's FeatureData.IJK serves as the plane normal, and this feature's
            ' FeatureData.XYZ is projected onto it.
            Dim EBene As Plane = New Plane(Punkt, FeatureFormPT1.FeatureData.IJK)
            Dim PunktAA As Point = Point3.ProjectPointToPlane(Me.FeatureData.XYZ, EBene)

            ' FlipVector sets this flag, and ResetToUnflippedVector clears it. When set, the
            ' projected point moves back along FORM_PT1's normal by the thickness. For example,
            ' normal (0,0,1) and thickness 1.5 lower Z by 1.5.
            If Me.IsMarkedForFlipVector = True Then
                PunktAA -= FeatureFormPT1.FeatureData.IJK * FeatureData.Thick
            End If

            Compute_EdgePointForBK_TARG = PunktAA


        Catch ex As Exception
            MessageBox.Show(ex.Message, "ClsCSVFeature - Compute_EdgePointForBK_TARG()", MessageBoxButton.OK, MessageBoxImage.Exclamation)

        End Try


    End Function

#End Region


    Public Function Clone() As Object Implements ICloneable.Clone

        Try
            ' Copying is done by the copy constructor. On failure the caller gets Nothing, not an
            ' exception.
            Clone = New ClsCSVFeature(Me)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "ClsCSVFeature - Clone()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Clone = Nothing
        End Try

    End Function

    Public Function ToWAIVectorPoint() As VectorPoint
        ' Returns Nothing if building the point or vector throws.
        ToWAIVectorPoint = Nothing

        Try
            Dim Punkt As Point = New Point(X, Y, Z)
            ' Uses the unflipped components, so the result does not depend on whether FlipVector
            ' has been called.
            Dim V As Vektor3 = New Vektor3(IUnflipped, JUnflipped, KUnflipped)
            ToWAIVectorPoint = New VectorPoint(Punkt, V)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "ClsCSVFeature - ToWAIVectorPoint", MessageBoxButton.OK, MessageBoxImage.Exclamation)

        End Try


    End Function

    ''' <summary>
    ''' Mirror
    ''' </summary>
    ''' <param name="MirroredCSVFeaturesList">The MirroredCSVFeaturesList <see cref="List(Of ClsCSVFeature)"/></param>
    ''' <param name="OPR">The OPR <see cref="CSV_OPR"/></param>
    ''' <returns>The <see cref="ClsCSVFeature"/></returns>
    Function Mirror(MirroredCSVFeaturesList As List(Of ClsCSVFeature), Optional ByRef OPR As CSV_OPR = Nothing) As ClsCSVFeature
        ' MirroredCSVFeaturesList must already hold a copy named like this feature. Nothing is
        ' returned when there is no match.
        Mirror = Nothing

        Try

            VerifyIf.IsZZ(Me.CSVFeatureName)
            Mirror = FindByID(Me.CSVFeatureName, MirroredCSVFeaturesList)

            ' The IsMirroredAlready check stops a copy from being negated twice when Mirror is
            ' called again. The early exit returns the copy unchanged.
            If Mirror Is Nothing Then
                Mirror = Nothing
                Exit Function
            Else
                If Mirror.IsMirroredAlready = True Then
                    Exit Function
                End If
            End If

            ' ''neue ID - Numerierung FeaturenID ermitteln und zuweisen
            Dim NewID = Get_MirroredFeatureID(Me.CSVFeatureName)

            ' When neither index 1 nor index 10 holds L or R, the ID does not change, so "_M" is
            ' added to keep it distinct. For example, "01" becomes "01_M".
            If String.Equals(NewID, Me.CSVFeatureName) Then
                NewID = Me.CSVFeatureName & "_M"
            End If

            Mirror.CSVFeatureName = NewID

            ' The copy's input line is rewritten by CSV_TXT.Mirror_InputLine and tagged with a
            ' prefix so it can be told apart from the source line.
            Mirror.CSVInputLine = "MIRRORED: " & CSV_TXT.Mirror_InputLine(Mirror.CSVInputLine)


            ' Orient is renamed only when it matches the reference-plane pattern. Other orient
            ' values stay as they are.
            If RegexPattern.IsIDMatchingPattern(Mirror.Orient, RegexPattern.PatternVW_RefPlane) Then
                Mirror.Orient = Get_MirroredFeatureID(Mirror.Orient)
            End If

            If Not String.IsNullOrEmpty(Me.Y) Then
                Mirror.Y = (-1 * ClsCSVFeatures.ToDouble(Me.Y)).ToString("F3")
            End If

            If Not String.IsNullOrEmpty(Me.J) Then
                Mirror.J = (-1 * ClsCSVFeatures.ToDouble(Me.J)).ToString("F7")
            End If

            If Not String.IsNullOrEmpty(Me.JUnflipped) Then
                Mirror.JUnflipped = (-1 * ClsCSVFeatures.ToDouble(Me.JUnflipped)).ToString("F7")
                ' Keeps the surface vector object in step with the negated string so later vector
                ' use sees the mirrored J.
                Mirror.UnflippedSurfaceVector.J = CDbl(Mirror.JUnflipped)
            End If

            If Not String.IsNullOrEmpty(Me.J1) Then
                Mirror.J1 = (-1 * ClsCSVFeatures.ToDouble(Me.J1)).ToString("F7")
            End If

            If Not String.IsNullOrEmpty(Me.J1Unflipped) Then
                Mirror.J1Unflipped = (-1 * ClsCSVFeatures.ToDouble(Me.J1Unflipped)).ToString("F7")
            End If

            If Not String.IsNullOrEmpty(Me.J2) Then
                Mirror.J2 = (-1 * ClsCSVFeatures.ToDouble(Me.J2)).ToString("F7")
            End If

            If Not String.IsNullOrEmpty(Me.J2Unflipped) Then
                Mirror.J2Unflipped = (-1 * ClsCSVFeatures.ToDouble(Me.J2Unflipped)).ToString("F7")
            End If

            ' TG carries its own IsMirroredAlready flag, so a shared TG object is mirrored only
            ' once.
            If Not Mirror.TG Is Nothing Then
                If Not Mirror.TG.IsMirroredAlready Then Mirror.TG.Mirror()
            End If

            If Not Mirror.TXT Is Nothing Then
                Mirror.TXT.Mirror_Comments()
            End If

            ' Runs after the rename so MST receives the new feature name.
            If Not Mirror.MST Is Nothing Then Mirror.MST.Mirror(Mirror, Mirror.CSVFeatureName)

            ' Set last, so a copy whose mirroring threw part-way stays unmarked and can be
            ' mirrored again.
            Mirror.IsMirroredAlready = True

        Catch ex As Exception
            MessageBox.Show(ex.Message, "ClsCSVFeature - Mirror() " & Me.CSVFeatureName, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try


    End Function

    ''' <summary>
    ''' MirrorFeatureProperties
    ''' </summary>
    ''' <returns>The <see cref="Boolean"/></returns>
    Public Function MirrorFeatureProperties() As Boolean
        ' Negates this feature's own fields in place with the same formats as Mirror but without
        ' its IsMirroredAlready guard. A second call negates them back.
        MirrorFeatureProperties = False

        Try
            If Not String.IsNullOrEmpty(Me.Y) Then
                ' Multiplying the string relies on Visual Basic's implicit conversion to Double. A
                ' non-numeric value throws, leaving earlier fields already changed and returning
                ' False.
                Me.Y = (-1 * Me.Y).ToString("F3")
            End If

            If Not String.IsNullOrEmpty(Me.J) Then
                Me.J = (-1 * Me.J).ToString("F7")
            End If

            If Not String.IsNullOrEmpty(Me.JUnflipped) Then
                Me.JUnflipped = (-1 * Me.JUnflipped).ToString("F7")
                ' Keeps the surface vector in step with the negated unflipped J.
                Me.UnflippedSurfaceVector.J = CDbl(Me.JUnflipped)
            End If

            If Not String.IsNullOrEmpty(Me.J1) Then
                Me.J1 = (-1 * Me.J1).ToString("F7")
            End If

            If Not String.IsNullOrEmpty(Me.J1Unflipped) Then
                Me.J1Unflipped = (-1 * Me.J1Unflipped).ToString("F7")
            End If

            If Not String.IsNullOrEmpty(Me.J2) Then
                Me.J2 = (-1 * Me.J2).ToString("F7")
            End If

            If Not String.IsNullOrEmpty(Me.J2Unflipped) Then
                Me.J2Unflipped = (-1 * Me.J2Unflipped).ToString("F7")
            End If

            MirrorFeatureProperties = True

        Catch ex As Exception
            MessageBox.Show(ex.Message, "ClsCSVFeature - MirrorFeatureProperties() " & Me.CSVFeatureName, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try


    End Function

    ''' <summary>
    ''' Get_MirroredFeatureID
    '''     Zb	05L	05R
    '''     Eb	10L	T101
    '''     -	01	010
    '''     -	01L	
    '''     GC10-01-01L-S01-A01
    ''' </summary>
    ''' <param name="sOriginalFeatureID">The sOriginalFeatureID <see cref="String"/></param>
    ''' <returns>The <see cref="String"/></returns>
    Public Shared Function Get_MirroredFeatureID(ByVal sOriginalFeatureID As String) As String
        ' Null or empty input returns String.Empty without raising an error.
        Get_MirroredFeatureID = String.Empty

        Try
            If String.IsNullOrEmpty(sOriginalFeatureID) Then
                Get_MirroredFeatureID = Get_MirroredFeatureID
                Exit Function
            Else
                Dim ID() As Char = sOriginalFeatureID.ToCharArray

                ' Index 1 and index 10 (zero-based) are swapped between L and R, and every other
                ' character is kept. "GC10-01-01L-S01-A01" has L at index 10 and becomes
                ' "GC10-01-01R-S01-A01". A shorter ID is swapped only at the positions it has.
                If ID.Length > 1 Then
                    Select Case ID(1)
                        Case "L"
                            ID(1) = "R"
                        Case "R"
                            ID(1) = "L"

                    End Select
                End If

                If ID.Length > 10 Then
                    Select Case ID(10)
                        Case "L"
                            ID(10) = "R"
                        Case "R"
                            ID(10) = "L"
                    End Select
                End If


                ' IDs of length 1 or 2 to 10 can have only index 1 swapped. All other characters
                ' pass through unchanged.
                Get_MirroredFeatureID = Convert.ToString(New String(ID))

            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Get_MirroredFeatureID - " & sOriginalFeatureID, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try


    End Function


    ''' <summary>
    ''' FlipVector
    ''' </summary>
    ''' <returns>The <see cref="Boolean"/></returns>
    Public Function FlipVector() As Boolean
        FlipVector = False

        Try
            ' Features with these two role names are never flipped. They report success without
            ' changing vectors or flags, so Compute_EdgePointForBK_TARG applies no thickness shift
            ' to them.
            If String.Equals(Me.RoleName, "TELRILIN_CUT_PT") OrElse String.Equals(Me.RoleName, "TELRILIN_PRE_PROBING_CUT_PT") Then
                'Do nothing
                FlipVector = True
                Exit Function
            End If

            ' Each live component is rebuilt from its unflipped value, not from its current value.
            ' Calling FlipVector twice therefore gives the same result instead of flipping back.
            Me.I = Get_FlippedIJKComponent(Me.IUnflipped)
            Me.J = Get_FlippedIJKComponent(Me.JUnflipped)
            Me.K = Get_FlippedIJKComponent(Me.KUnflipped)

            Me.I1 = Get_FlippedIJKComponent(Me.I1Unflipped)
            Me.J1 = Get_FlippedIJKComponent(Me.J1Unflipped)
            Me.K1 = Get_FlippedIJKComponent(Me.K1Unflipped)

            Me.I2 = Get_FlippedIJKComponent(Me.I2Unflipped)
            Me.J2 = Get_FlippedIJKComponent(Me.J2Unflipped)
            Me.K2 = Get_FlippedIJKComponent(Me.K2Unflipped)


            Me.IsFlipped = True
            ' Compute_EdgePointForBK_TARG reads this flag.
            Me.IsMarkedForFlipVector = True
            FlipVector = True

        Catch ex As Exception
            MessageBox.Show(ex.Message, "FlipVector", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try


    End Function

    ''' <summary>
    ''' ResetToUnflippedVector
    ''' </summary>
    ''' <returns>The <see cref="Boolean"/></returns>
    Public Function ResetToUnflippedVector() As Boolean
        ' Unlike FlipVector, this has no role-name exemption. The two CUT_PT roles are also reset
        ' to their unflipped values.
        ResetToUnflippedVector = False

        Try
            Me.I = Me.IUnflipped
            Me.J = Me.JUnflipped
            Me.K = Me.KUnflipped

            Me.I1 = Me.I1Unflipped
            Me.J1 = Me.J1Unflipped
            Me.K1 = Me.K1Unflipped

            Me.I2 = Me.I2Unflipped
            Me.J2 = Me.J2Unflipped
            Me.K2 = Me.K2Unflipped

            Me.IsFlipped = False
            ' Clearing this flag removes the thickness shift from Compute_EdgePointForBK_TARG.
            Me.IsMarkedForFlipVector = False
            ResetToUnflippedVector = True

        Catch ex As Exception
            MessageBox.Show(ex.Message, "ResetToUnflippedVector", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try


    End Function


#End Region


End Class

End Namespace
