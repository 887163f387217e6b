' Defines serializable plan objects for features and dimensions and converts them into CSV feature
' records for a measuring program. EMSIPlanFeature wraps a basic feature and forwards its
' coordinates, vectors, label, layer and image to it. Convert_ToCSVFeature builds one record from
' that feature, and if a location dimension is attached it adds that dimension's comment text and
' tolerance group, which EMSIPlanDimensionLOCATION.Get_TG gets from
' EMSIPlan.WriteTGLinesToCSVFile. The dimension classes keep labels, tolerances and options as
' strings. The VW classes expose existing base types through IPlanCommand by mapping ILabel and
' IType. The conversion methods catch every exception, show it in a message box and return Nothing
' or an empty string.
Imports System.Collections.Generic
Imports System.Runtime.CompilerServices
Imports System.Windows
Imports System.Windows.Media.Imaging
Imports System.Xml.Serialization
Imports Common.BasisKlassen
Imports Common.BasisKlassen.Multilingual
Imports Common.CommonEnumerations
Imports Common.PCDWrapper
Imports Common.SerializableCommentClasses

''' <summary>
''' Adapts a basic feature to IPlanFeature: most properties read and write the wrapped Feature, so a
''' value set here lands on that object. RMEAS, FeatureType, LocationDimension,
''' IsReferenceForLocationDimension and RoleName are kept on this wrapper instead.
''' </summary>
<Serializable()> Public Class EMSIPlanFeature : Implements IPlanFeature, ICloneable

    ''' <summary>
    ''' Backing store for Feature; every delegating property goes through it.
    ''' </summary>
    Private _Feature As IPlanBasicFeature

    ''' <summary>
    ''' Parameterless constructor for serializers. Feature stays Nothing, so any delegating property
    ''' throws a NullReferenceException until Feature is assigned.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Sub New(Label As String, sFeatureType As String, Feature As IPlanBasicFeature)

        Label = Label
        ' Writes the backing field directly and sets Feature last, so the type string stays on
        ' this wrapper and does not reach the wrapped feature.
        Me._FeatureType = sFeatureType
        Me.Feature = Feature

    End Sub

#Region "Properties"
    Public Property X As String Implements IPlanFeature.X
        Get
            Return Feature.X
        End Get
        Set(value As String)
            Feature.X = value
        End Set
    End Property

    Public Property Y As String Implements IPlanFeature.Y
        Get
            Return Feature.Y
        End Get
        Set(value As String)
            Feature.Y = value
        End Set
    End Property

    Public Property Z As String Implements IPlanFeature.Z
        Get
            Return Feature.Z
        End Get
        Set(value As String)
            Feature.Z = value
        End Set
    End Property

    Public Property I As String Implements IPlanFeature.I
        Get
            Return Feature.I
        End Get
        Set(value As String)
            Feature.I = value
        End Set
    End Property

    Public Property J As String Implements IPlanFeature.J
        Get
            Return Feature.J
        End Get
        Set(value As String)
            Feature.J = value
        End Set
    End Property

    Public Property K As String Implements IPlanFeature.K
        Get
            Return Feature.K
        End Get
        Set(value As String)
            Feature.K = value
        End Set
    End Property

    Public Property Label As String Implements IPlanFeature.Label
        Get
            Return Feature.Label
        End Get
        Set(value As String)
            Feature.Label = value
        End Set
    End Property

    Public Property Thicknessvalue As String Implements IPlanFeature.Thicknessvalue
        Get
            Return Feature.Thicknessvalue
        End Get
        Set(value As String)
            Feature.Thicknessvalue = value
        End Set
    End Property

    Public Property Image As BitmapImage Implements IPlanFeature.Image
        Get
            Return Feature.Image
        End Get
        Set(value As BitmapImage)
            Feature.Image = value
        End Set
    End Property

    Public Property Layer As String Implements IPlanFeature.Layer
        Get
            Return Feature.Layer
        End Get
        Set(value As String)
            Feature.Layer = value
        End Set
    End Property

    ''' <summary>
    ''' Stored on the wrapper, not on Feature; Convert_ToCSVFeature reads Feature.RMEAS, so a value
    ''' set only here does not reach the CSV record.
    ''' </summary>
    Public Property RMEAS As String Implements IPlanFeature.RMEAS

    Public Property IsCheckedForLayer As Boolean Implements IPlanFeature.IsCheckedForLayer
        Get
            Return Feature.IsCheckedForLayer
        End Get
        Set(value As Boolean)
            Feature.IsCheckedForLayer = value
        End Set
    End Property

    ''' <summary>
    ''' Optional link to the dimension whose comment and tolerance group Convert_ToCSVFeature adds
    ''' to the record; when it is Nothing the record gets no TXT and no TG.
    ''' </summary>
    Public Property LocationDimension As EMSIPlanDimensionLOCATION 'NO Interface!

    '2014-11-21, only of interest for CIRCLE
    Public Property FeatureType As String Implements IPlanFeature.FeatureType

    Public Property Feature As IPlanFeature
        Get
            Return _Feature
        End Get
        Set(value As IPlanFeature)
            _Feature = value
        End Set
    End Property

    Public Property IsReferenceForLocationDimension As Boolean Implements IPlanFeature.IsReferenceForLocationDimension
    Public Property RoleName As String

#End Region

    ''' <summary>
    ''' Picks a layer code from the first letter of the label and from whether Y is near zero.
    ''' Example: label "B106.M001" with Y "0.05" gives |0.05| &lt; 0.1, so the result is "16"; with
    ''' Y "5" it is "17"; label "M..." gives "33" or "32".
    ''' </summary>
    Public Shared Function Get_FeatureLayer(LocPlanFeature As IPlanFeature) As String

        ' Set only when |Y| < 0.1, so small values on either side of zero count as zero.
        Dim bIsZeroY As Boolean
        Dim sLayer As String = String.Empty

        Try

            'z.B. B106.M001.IN.V(0.000)
            '     B106.M001(0.000)?
            '     B106.M001.(0.000)

            'Datenbasis:
            'NKB-B106.M001.IN<--
            'NKB-B106.M001(0.000)
            'NKB-B106.M001.(0.000)

            If (Math.Abs(CDbl(LocPlanFeature.Y)) < 0.1) Then
                bIsZeroY = True
            End If

            ' An empty label makes Substring throw, which also ends in the catch. Any first letter
            ' other than B or M leaves the layer empty.
            Select Case LocPlanFeature.Label.Substring(0, 1)

                Case "B" 'Basis
                    sLayer = "17"
                    If bIsZeroY = True Then sLayer = "16"

                Case "M" 'Manfacture
                    sLayer = "33"
                    If bIsZeroY = True Then sLayer = "32"

            End Select

        Catch ex As Exception
            MessageBox.Show(ex.Message, "EMSIPlanFeature - Get_Layer()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try

        ' Callers receive an empty string both for an unknown prefix and after an error, so they
        ' cannot tell the two apart.
        Return sLayer

    End Function

    ''' <summary>
    ''' Fills a new ClsCSVFeature from the wrapped feature. The type-specific size fields are chosen
    ''' by the runtime type of Feature. iTG is passed by reference to Get_TG, so the caller sees
    ''' whatever value comes back from that call.
    ''' </summary>
    Public Function Convert_ToCSVFeature(ByRef iTG As Integer) As ProcessINSFile.ClsCSVFeature

        ' Preset so that an exception, after the message box, returns Nothing; callers must handle
        ' a missing record.
        Convert_ToCSVFeature = Nothing

        Try

            Dim tCSVWrite As New ProcessINSFile.ClsCSVFeature
            'CRC(00001),00000.04,00000.02881,00000.02867,000000.00281,000000.00000,000001.00000,0.00,&,&,CRC(00001),Crest,0000000000,0.988

            tCSVWrite.CSVFeatureName = Feature.Label
            ' Positions are rounded to three decimals; for example "12.3456" becomes "12.346"
            ' (shown with the culture's decimal separator).
            tCSVWrite.X = CDbl(Feature.X).ToString("F3")
            tCSVWrite.Y = CDbl(Feature.Y).ToString("F3")
            tCSVWrite.Z = CDbl(Feature.Z).ToString("F3")
            ' Direction components keep six decimals, so "1" becomes "1.000000".
            tCSVWrite.I = CDbl(Feature.I).ToString("F6")
            tCSVWrite.J = CDbl(Feature.J).ToString("F6")
            tCSVWrite.K = CDbl(Feature.K).ToString("F6")

            ' The MST block is created only when a measure reference exists, so records without
            ' one keep MST as Nothing.
            If Not String.IsNullOrEmpty(Feature.RMEAS) Then
                Dim CSV_MSTRMEAS As New ProcessINSFile.oParamPair("TELRILIN_MEASURE_REF", Feature.RMEAS)
                If tCSVWrite.MST Is Nothing Then tCSVWrite.MST = New ProcessINSFile.oCSV_MST
                tCSVWrite.MST.ParamPairs.Add(CSV_MSTRMEAS)
            End If

            ' The circle check runs on its own before the slot and polygon chain. A circle gets
            ' its diameter in Var1; for a feature matching none of the classes, the feature type
            ' keeps the record's default.
            Dim CircleFutur As EMSIPlanFeatCIRCLE = TryCast(Feature, EMSIPlanFeatCIRCLE)
            If CircleFutur IsNot Nothing Then
                tCSVWrite.Var1 = CDbl(CircleFutur.D).ToString("F3")
                tCSVWrite.PCDFeatureFeatureType = PCDLRN.OBTYPE.CIRCLE
            End If

            Dim objRDSLOT = TryCast(Feature, EMSIPlanFeatRDSLOT)
            Dim objSQSLOT = TryCast(Feature, EMSIPlanFeatSQSLOT)
            Dim objPOLYGON = TryCast(Feature, EMSIPlanFeatPOLYGON)
            Dim objPOINT = TryCast(Feature, EMSIPlanFeatPOINT)

            ' Declared As Object, so W, L, I2, J2 and K2 are resolved by late binding at run time,
            ' and the same code serves both slot classes.
            Dim convertedEnvelope As Object = Nothing

            ' Round slots are tested before square slots, and only the first match is used. Width
            ' goes to Var1, length to Var2 and the second vector to I1, J1 and K1.
            If objRDSLOT IsNot Nothing Then
                tCSVWrite.PCDFeatureFeatureType = PCDLRN.OBTYPE.RDSLOT
                convertedEnvelope = objRDSLOT

                If convertedEnvelope IsNot Nothing Then
                    tCSVWrite.Var1 = CDbl(convertedEnvelope.W).ToString("F3")
                    tCSVWrite.Var2 = CDbl(convertedEnvelope.L).ToString("F3")

                    tCSVWrite.I1 = CDbl(convertedEnvelope.I2).ToString("F6")
                    tCSVWrite.J1 = CDbl(convertedEnvelope.J2).ToString("F6")
                    tCSVWrite.K1 = CDbl(convertedEnvelope.K2).ToString("F6")
                End If

            ElseIf objSQSLOT IsNot Nothing Then
                tCSVWrite.PCDFeatureFeatureType = PCDLRN.OBTYPE.SQSLOT
                convertedEnvelope = objSQSLOT

                If convertedEnvelope IsNot Nothing Then
                    tCSVWrite.Var1 = CDbl(convertedEnvelope.W).ToString("F3")
                    tCSVWrite.Var2 = CDbl(convertedEnvelope.L).ToString("F3")
                    tCSVWrite.I1 = CDbl(convertedEnvelope.I2).ToString("F6")
                    tCSVWrite.J1 = CDbl(convertedEnvelope.J2).ToString("F6")
                    tCSVWrite.K1 = CDbl(convertedEnvelope.K2).ToString("F6")
                End If

            ElseIf objPOLYGON IsNot Nothing Then
                ' Polygons are written as the hexagon type: D goes to Var1 and DOuter to Var2.
                tCSVWrite.PCDFeatureFeatureType = PCDLRN.OBTYPE.HEXGON
                tCSVWrite.Var1 = CDbl(objPOLYGON.D).ToString("F3")
                tCSVWrite.Var2 = CDbl(objPOLYGON.DOuter).ToString("F3")

                ' 26.06.2017: map the vector to the PCD feature itself, it is not possible to map the rotated vectors to another feature
                Dim rotConv As PCDLRN.PointData = CreateObject("PCDLRN.PointData")
                ' The rotation call runs on the record before I1, J1 and K1 are assigned below, so
                ' those three fields hold the polygon's own second vector when the method returns.
                tCSVWrite.GetRotatedVectorForHexagon(tCSVWrite, -30)

                tCSVWrite.I1 = CDbl(objPOLYGON.I2).ToString("F6")
                tCSVWrite.J1 = CDbl(objPOLYGON.J2).ToString("F6")
                tCSVWrite.K1 = CDbl(objPOLYGON.K2).ToString("F6")

            Else
                ' nothing needed
            End If

            'LAYER
            If IsCheckedForLayer = True Then
                tCSVWrite.Layer = Feature.Layer
            End If

            'TG
            If LocationDimension IsNot Nothing Then
                With LocationDimension
                    If .DimensionComment IsNot Nothing Then
                        ' Comment text is added only when the dimension carries a comment; the
                        ' tolerance group is requested regardless.
                        tCSVWrite.TXT = .DimensionComment.Get_TXT
                    End If
                    ' Get_TG returns Nothing when the dimension has no axes, so TG can end up
                    ' Nothing even with a dimension attached.
                    tCSVWrite.TG = .Get_TG(iTG)
                End With
            End If

            'return
            Convert_ToCSVFeature = tCSVWrite

        Catch ex As Exception
            MessageBox.Show(ex.Message, "EMSIPlanFeature - Convert_ToCSVFeature()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try

    End Function

    Public Function Clone() As Object Implements ICloneable.Clone
        ' Shallow copy: the clone shares the same wrapped Feature and LocationDimension objects,
        ' so changing a coordinate on one changes it on both.
        Return MemberwiseClone()
    End Function

End Class

''' <summary>
''' One toleranced axis of a dimension, holding the axis name and its lower and upper tolerances as
''' unparsed strings.
''' </summary>
<Serializable()> Public Class EMSIPlanDimensionAxis : Implements ICloneable

    Public Sub New()

    End Sub

    ''' <summary>
    ''' The parameter order is Axis, UTol, Ltol, with the upper tolerance before the lower one;
    ''' callers that pass them the other way round swap the limits.
    ''' </summary>
    Public Sub New(Axis As String, UTol As String, Ltol As String)

        Me._Axis = Axis
        Me._LTol = Ltol
        Me._UTol = UTol

    End Sub


    Public Property Axis As String
    Public Property LTol As String
    Public Property UTol As String


    ''' <summary>
    ''' Every field is an immutable string, so this shallow copy behaves as an independent copy.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Return MemberwiseClone()
    End Function

End Class

''' <summary>
''' Location dimension on one input feature. It collects the toleranced axes in a fixed order and
''' turns them into a CSV tolerance group through Get_TG.
''' </summary>
<Serializable()> Public Class EMSIPlanDimensionLOCATION : Implements IPlanCommand, ICloneable

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Each axis argument is optional; only those given are stored, so the list holds no Nothing
    ''' entries.
    ''' </summary>
    Public Sub New(Label As String, InputFeatureLabel As String,
                   Optional X As EMSIPlanDimensionAxis = Nothing,
                   Optional Y As EMSIPlanDimensionAxis = Nothing,
                   Optional Z As EMSIPlanDimensionAxis = Nothing,
                   Optional D As EMSIPlanDimensionAxis = Nothing,
                   Optional R As EMSIPlanDimensionAxis = Nothing,
                   Optional A As EMSIPlanDimensionAxis = Nothing,
                   Optional L As EMSIPlanDimensionAxis = Nothing,
                   Optional H As EMSIPlanDimensionAxis = Nothing,
                   Optional PR As EMSIPlanDimensionAxis = Nothing,
                   Optional PA As EMSIPlanDimensionAxis = Nothing,
                   Optional T As EMSIPlanDimensionAxis = Nothing,
                   Optional V As EMSIPlanDimensionAxis = Nothing,
                   Optional S As EMSIPlanDimensionAxis = Nothing,
                   Optional PD As EMSIPlanDimensionAxis = Nothing,
                   Optional RT As EMSIPlanDimensionAxis = Nothing,
                   Optional RS As EMSIPlanDimensionAxis = Nothing)

        '-------

        Me._Label = Label
        Me._InputFeatureLabel = InputFeatureLabel

        'Position
        If Not X Is Nothing Then Me._DimensionAxisList.Add(X)
        If Not Y Is Nothing Then Me._DimensionAxisList.Add(Y)
        If Not Z Is Nothing Then Me._DimensionAxisList.Add(Z)

        'Size
        If Not D Is Nothing Then Me._DimensionAxisList.Add(D)
        If Not R Is Nothing Then Me._DimensionAxisList.Add(R)
        If Not A Is Nothing Then Me._DimensionAxisList.Add(A)
        If Not L Is Nothing Then Me._DimensionAxisList.Add(L)
        If Not H Is Nothing Then Me._DimensionAxisList.Add(H)

        'Angle
        If Not PR Is Nothing Then Me._DimensionAxisList.Add(PR)
        If Not PA Is Nothing Then Me._DimensionAxisList.Add(PA)

        'TP
        If Not T Is Nothing Then Me._DimensionAxisList.Add(T)
        If Not V Is Nothing Then Me._DimensionAxisList.Add(V)
        If Not S Is Nothing Then Me._DimensionAxisList.Add(S)
        If Not PD Is Nothing Then Me._DimensionAxisList.Add(PD)
        If Not RT Is Nothing Then Me._DimensionAxisList.Add(RT)
        If Not RS Is Nothing Then Me._DimensionAxisList.Add(RS)

    End Sub

    Public Property Label As String
    Public Property InputFeatureLabel As String

    ''' <summary>
    ''' Created with the object, so a parameterless instance has an empty list rather than Nothing.
    ''' </summary>
    Public Property DimensionAxisList As New List(Of EMSIPlanDimensionAxis)
    Public Property DimensionComment As EMSIPlanComment
    ''' <summary>
    ''' Get_TG reads its FeatureType, so this must be set before a tolerance group is requested.
    ''' </summary>
    Public Property ReferenceFeature As IPlanBasicFeature

    Public Property ILabel As String Implements IPlanCommand.ILabel
        Get
            Return Label
        End Get
        Set(value As String)
            Label = value
        End Set
    End Property

    Public ReadOnly Property IType As ENUM_TYPE Implements IPlanCommand.IType
        Get
            Return ENUM_TYPE.DIMENSION_LOCATION
        End Get
    End Property

    Public Function Clone() As Object Implements ICloneable.Clone
        ' Shallow copy: the clone shares DimensionAxisList, DimensionComment and ReferenceFeature
        ' with the original, so adding an axis to one list adds it to both.
        Return MemberwiseClone()
    End Function

    ''' <summary>
    ''' Builds a CSV tolerance group from the axis list by handing it to
    ''' EMSIPlan.WriteTGLinesToCSVFile together with the reference feature's type and the running
    ''' iTG counter.
    ''' </summary>
    Public Function Get_TG(ByRef iTG As Integer) As ProcessINSFile.CSV_TG

        Get_TG = Nothing

        Try

            Dim tCSV_TG As New ProcessINSFile.CSV_TG

            #Region "Check for DimAxis"
            '---------------------------------------------------------
            If Me.DimensionAxisList.Count = 0 Then
                Exit Function
            End If
            '---------------------------------------------------------
            #End Region

            ' A ReferenceFeature of Nothing throws here; the catch shows the message and the
            ' method returns Nothing.
            EMSIPlan.WriteTGLinesToCSVFile(Nothing, Me.DimensionAxisList, Me.ReferenceFeature.FeatureType, tCSV_TG, iTG, "")

            'return
            Get_TG = tCSV_TG

        Catch ex As Exception
            MessageBox.Show(ex.Message, "EMSIPlanDimensionLOCATION - Get_TG()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try

    End Function

End Class

''' <summary>
''' Distance dimension between two features given by label. Tolerances and options are stored as
''' strings and the converted enums are kept as text.
''' </summary>
<Serializable()> Public Class EMSIPlanDimensionDISTANCE : Implements IPlanCommand

    Public Sub New()
        ' Both constructors create the axis list, so it is never Nothing after construction.
        Me._DimensionAxisList = New List(Of EMSIPlanDimensionAxis)
    End Sub

    Public Enum DistanceTypeEnum
        TwoD
        ThreeD
    End Enum

    Public Enum RadiusTypeEnum
        NO_RAD
        ADD_RAD
        SUB_RAD
    End Enum

    Public Enum PerpParallelEnum
        PERP
        PARALLEL
    End Enum

    Public Enum AlongAxisEnum
        X_AXIS
        Y_AXIS
        Z_AXIS
    End Enum

    ''' <summary>
    ''' Each enum argument is turned into its text form through the Select blocks below; an enum
    ''' value outside the listed cases leaves the matching string Nothing.
    ''' </summary>
    Public Sub New(Label As String,
                   LTol As String,
                   UTol As String,
                   RadiusType As RadiusTypeEnum,
                   DistanceType As DistanceTypeEnum,
                   PerpenParType As PerpParallelEnum,
                   Feature1 As String,
                   Feature2 As String,
                   Optional AlongAxis As AlongAxisEnum = -1)

        Me._DimensionAxisList = New List(Of EMSIPlanDimensionAxis)

        Me._Label = Label
        Me._LTol = LTol
        Me._UTol = UTol

        Select Case DistanceType
            ' Example: TwoD is stored as "2D" and ThreeD as "3D".
            Case DistanceTypeEnum.TwoD
                Me._DistanceType = "2D"
            Case DistanceTypeEnum.ThreeD
                Me._DistanceType = "3D"
        End Select

        Select Case RadiusType
            Case RadiusTypeEnum.NO_RAD
                Me._RadiusType = "NO_RAD"
            Case RadiusTypeEnum.ADD_RAD
                Me._RadiusType = "ADD_RAD"
            Case RadiusTypeEnum.SUB_RAD
                Me._RadiusType = "SUB_RAD"
        End Select

        Select Case PerpenParType
            Case PerpParallelEnum.PERP
                Me._PerpenParType = "PERP"
            Case PerpParallelEnum.PARALLEL
                Me._PerpenParType = "PARALLEL"
        End Select

        Me._Feature1 = Feature1
        Me._Feature2 = Feature2

        Select Case AlongAxis
            Case AlongAxisEnum.X_AXIS
                Me._AlongAxis = "X_AXIS"
            Case AlongAxisEnum.Y_AXIS
                Me._AlongAxis = "Y_AXIS"
            Case AlongAxisEnum.Z_AXIS
                Me._AlongAxis = "Z_AXIS"
        End Select

    End Sub

    Public Property Label As String
    Public Property LTol As String
    Public Property UTol As String
    Public Property RadiusType As String
    Public Property DistanceType As String 'enum: 2D/3D
    Public Property PerpenParType As String
    Public Property Feature1 As String
    Public Property Feature2 As String
    Public Property AlongAxis As String

    Public Property DimensionComment As EMSIPlanComment
    ''' <summary>
    ''' The two references use different types: the first is an EMSIPlanFeature wrapper and the
    ''' second is a basic feature.
    ''' </summary>
    Public Property ReferenceFeature1 As EMSIPlanFeature
    Public Property ReferenceFeature2 As IPlanBasicFeature
    Public Property DimensionAxisList As List(Of EMSIPlanDimensionAxis)

    Public Property ILabel As String Implements IPlanCommand.ILabel
        Get
            Return Label
        End Get
        Set(value As String)
            Label = value
        End Set
    End Property

    Public ReadOnly Property IType As ENUM_TYPE Implements IPlanCommand.IType
        Get
            Return ENUM_TYPE.DIMENSION_DISTANCE
        End Get
    End Property

End Class

''' <summary>
''' Angle dimension between a feature and either a second feature or an axis. Both are kept as label
''' strings, with tolerances as text.
''' </summary>
<Serializable()> Public Class EMSIPlanDimensionANGLE : Implements IPlanCommand

    Public Sub New()

    End Sub

    Public Enum DistanceTypeEnum
        TwoD
        ThreeD
    End Enum

    Public Enum AlongAxisEnum
        X_AXIS
        Y_AXIS
        Z_AXIS
    End Enum

    Public Sub New(Label As String,
                   LTol As String,
                   UTol As String,
                   DistanceType As DistanceTypeEnum,
                   FeatLabel1 As String,
                   FeatLabel2OrAxis As String)   'Feat2 or Axis

        Me._Label = Label
        Me._LTol = LTol
        Me._UTol = UTol

        Select Case DistanceType
            Case DistanceTypeEnum.TwoD
                Me._DistanceType = "2D"
            Case DistanceTypeEnum.ThreeD
                Me._DistanceType = "3D"
        End Select

        Me._FeatLabel1 = FeatLabel1
        Me._FeatLabel2OrAxis = FeatLabel2OrAxis

    End Sub

    Public Property Label As String
    Public Property LTol As String
    Public Property UTol As String
    Public Property FeatLabel1 As String
    Public Property FeatLabel2OrAxis As String
    Public Property DistanceType As String 'enum: 2D/3D
    Public Property AlongAxis As String

    Public Property ILabel As String Implements IPlanCommand.ILabel
        Get
            Return Label
        End Get
        Set(value As String)
            Label = value
        End Set
    End Property

    Public ReadOnly Property IType As ENUM_TYPE Implements IPlanCommand.IType
        Get
            Return ENUM_TYPE.DIMENSION_ANGLE
        End Get
    End Property

End Class

''' <summary>
''' Feature control frame entry: type, label, tolerances and one feature label as plain strings. It
''' implements neither IPlanCommand nor ICloneable.
''' </summary>
<Serializable()> Public Class EMSIPlanDimensionFCF

    Public Sub New()

    End Sub

    Public Sub New(Type As String,
                   Label As String,
                   LTol As String,
                   UTol As String,
                   FeatLabel1 As String)

        Me._Type = Type
        Me._Label = Label
        Me._LTol = LTol
        Me._UTol = UTol
        Me._FeatLabel1 = FeatLabel1

    End Sub


    Public Property Type As String
    Public Property Label As String
    Public Property FeatLabel1 As String
    Public Property LTol As String
    Public Property UTol As String

End Class

''' <summary>
''' Exposes the base contour point as an IPlanCommand, with ILabel read from and written to the base
''' ID.
''' </summary>
Public Class VWContourPoint : Inherits Common.ProcessINSFile.ProcessINSFile.VWContourPoint : Implements IPlanCommand

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>The Identification of the command.</summary>
    Public Property ILabel As String Implements IPlanCommand.ILabel
        Get
            Return ID
        End Get
        Set(value As String)
            ID = value
        End Set
    End Property

    ''' <summary>The type of the command.</summary>
    Public ReadOnly Property IType As ENUM_TYPE Implements IPlanCommand.IType
        Get
            Return ENUM_TYPE.VW_CONTOURPOINT
        End Get
    End Property

End Class

''' <summary>
''' Each of these VW adapters passes a freshly created default oCSVSettings to its base and maps
''' ILabel to the base ID.
''' </summary>
Public Class VW_CA : Inherits Common.ProcessINSFile.ProcessINSFile.VW_CA : Implements IPlanCommand

    Public Sub New()
        MyBase.New(New Common.ProcessINSFile.ProcessINSFile.oCSVSettings)
    End Sub

    ''' <summary>The Identification of the command.</summary>
    Public Property ILabel As String Implements IPlanCommand.ILabel
        Get
            Return ID
        End Get
        Set(value As String)
            ID = value
        End Set
    End Property

    ''' <summary>The type of the command.</summary>
    Public ReadOnly Property IType As ENUM_TYPE Implements IPlanCommand.IType
        Get
            Return ENUM_TYPE.VW_CA
        End Get
    End Property

End Class

''' <summary>
''' Reports VW_CONTOURPOINT as its type, so code that dispatches on IType handles it like
''' VWContourPoint.
''' </summary>
Public Class VW_CB : Inherits Common.ProcessINSFile.ProcessINSFile.VW_CB : Implements IPlanCommand

    Public Sub New()
        MyBase.New(New Common.ProcessINSFile.ProcessINSFile.oCSVSettings)
    End Sub

    ''' <summary>The Identification of the command.</summary>
    Public Property ILabel As String Implements IPlanCommand.ILabel
        Get
            Return ID
        End Get
        Set(value As String)
            ID = value
        End Set
    End Property

    ''' <summary>The type of the command.</summary>
    Public ReadOnly Property IType As ENUM_TYPE Implements IPlanCommand.IType
        Get
            Return ENUM_TYPE.VW_CONTOURPOINT
        End Get
    End Property

End Class

''' <summary>
''' Reports VW_DH as its type, so dispatch on IType sends it down the VW_DH path.
''' </summary>
Public Class VW_DG : Inherits Common.ProcessINSFile.ProcessINSFile.VW_DG : Implements IPlanCommand

    Public Sub New()
        MyBase.New(New Common.ProcessINSFile.ProcessINSFile.oCSVSettings)
    End Sub

    ''' <summary>The Identification of the command.</summary>
    Public Property ILabel As String Implements IPlanCommand.ILabel
        Get
            Return ID
        End Get
        Set(value As String)
            ID = value
        End Set
    End Property

    ''' <summary>The type of the command.</summary>
    Public ReadOnly Property IType As ENUM_TYPE Implements IPlanCommand.IType
        Get
            Return ENUM_TYPE.VW_DH
        End Get
    End Property

End Class

Public Class VW_GA : Inherits Common.ProcessINSFile.ProcessINSFile.VW_GA : Implements IPlanCommand

    Public Sub New()
        MyBase.New(New Common.ProcessINSFile.ProcessINSFile.oCSVSettings)
    End Sub

    ''' <summary>The Identification of the command.</summary>
    Public Property ILabel As String Implements IPlanCommand.ILabel
        Get
            Return ID
        End Get
        Set(value As String)
            ID = value
        End Set
    End Property

    ''' <summary>The type of the command.</summary>
    Public ReadOnly Property IType As ENUM_TYPE Implements IPlanCommand.IType
        Get
            Return ENUM_TYPE.VW_GA
        End Get
    End Property

End Class

''' <summary>
''' VW_Point
''' </summary>
''' <remarks></remarks>
Public Class VW_Point : Inherits Common.ProcessINSFile.ProcessINSFile.VW_Point : Implements IPlanCommand

    Public Sub New()
        MyBase.New(New Common.ProcessINSFile.ProcessINSFile.oCSVSettings)
    End Sub

    ''' <summary>The Identification of the command.</summary>
    Public Property ILabel As String Implements IPlanCommand.ILabel

    ''' <summary>The type of the command.</summary>
    Public ReadOnly Property IType As ENUM_TYPE Implements IPlanCommand.IType
        Get
            Return ENUM_TYPE.POINT
        End Get
    End Property

End Class
