' Turns comma-separated plan commands into dimension objects and defines the serializable comment,
' header and feature classes a plan holds. CreateNewLocationCommand and CreateNewDISTANCECommand
' read fields by position, then take a matching comment out of i_DimensionComments and link
' features found by label in i_Features, so both lists must be filled before either method runs.
' Feature classes form a chain from LabelXYZIJK, each level adding string fields. The concrete
' feature classes expose Label through IPlanCommand.ILabel and report a fixed ENUM_TYPE. Parsing
' errors are shown in a message box and yield Nothing rather than propagating.
Imports Common.SerializableCommentClasses
Imports Common.WPF_Classes.Ausrichtungen
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.IO.Packaging
Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports System.Windows
Imports System.Windows.Media.Imaging

Partial Public Class EMSIPlan
    Inherits ObservableCollection(Of IPlanCommand)
    Implements ICloneable
    ''' <summary>
    ''' Walks every comma-separated field, so axis blocks may appear anywhere after the first two
    ''' fields; for example "LOC/L1,F1,X,0.05,-0.05,D,0.1,0" gives Label "L1", InputFeatureLabel
    ''' "F1" and two axes, X and D.
    ''' </summary>
    Private Shared Function CreateNewLocationCommand(ByVal sIPCommand As String) As EMSIPlanDimensionLOCATION
        Dim locationResult As EMSIPlanDimensionLOCATION = Nothing
        Try
            Dim sSplittedCommand() As String = sIPCommand.Split(",")
            Dim newLOCATION = New EMSIPlanDimensionLOCATION
            Dim index As Integer = 0
            For Each sSplittedElement As String In sSplittedCommand
                Select Case sSplittedElement
                    ' An axis keyword consumes itself and the next two fields, so it needs two
                    ' fields after it; if it is one of the last two fields, the index runs past
                    ' the array, the catch shows the message and the method returns Nothing.
                    Case "X", "Y", "Z", "D", "R", "A", "L", "H", "PR", "PA", "T", "V", "S", "PD", "RT", "RS", "AUTO"
                        Dim newAxis = New EMSIPlanDimensionAxis(sSplittedCommand(index), sSplittedCommand(index + 1), sSplittedCommand(index + 2))
                        newLOCATION.DimensionAxisList.Add(newAxis)
                End Select
                ' Position checks run for every field, separately from the keyword match above, so
                ' fields 0 and 1 are always read as label and input feature.
                Select Case index
                    Case 0
                        ' Only a first field with exactly one slash, such as "LOC/L1", sets Label;
                        ' otherwise Label stays unset and the comment and feature lookups below
                        ' compare against that unset value.
                        Dim sDimensionLabel As String() = sSplittedCommand(0).Split("/")
                        If sDimensionLabel.Length = 2 Then
                            newLOCATION.Label = sDimensionLabel(1)
                        End If

                    Case 1
                        newLOCATION.InputFeatureLabel = sSplittedCommand(1)
                End Select
                index += 1
            Next

            'get Kommentar
            For Each element In i_DimensionComments
                If element.DimensionID = newLOCATION.Label Then
                    newLOCATION.DimensionComment = element
                    ' Removing inside For Each is tolerated only because Exit For follows at once;
                    ' continuing the loop after the removal would make the enumerator throw.
                    i_DimensionComments.Remove(element)
                    Exit For
                End If
            Next

            'Featurereferenz suchen
            For Each feature In i_Features
                If feature.Label = newLOCATION.InputFeatureLabel Then
                    newLOCATION.ReferenceFeature = feature
                    feature.IsReferenceForLocationDimension = True
                    If TypeOf feature Is EMSIPlanFeature Then
                        CType(feature, EMSIPlanFeature).LocationDimension = newLOCATION
                    End If
                    If TypeOf feature Is EMSIPlanCFEAT Then
                        CType(feature, EMSIPlanCFEAT).LocationDimension = newLOCATION
                    End If
                    Exit For
                End If
            Next
            locationResult = newLOCATION
        Catch ex As Exception
            MessageBox.Show(ex.Message, "CreateNewLocationCommand", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return locationResult
    End Function
    ''' <summary>
    ''' Fields are read purely by position: 0 gives the label after the slash, 1 to 8 fill UTol,
    ''' LTol, RadiusType, DistanceType, PerpenParType, Feature1, Feature2 and AlongAxis in that
    ''' order. Extra fields are ignored, and missing ones leave their properties unset.
    ''' </summary>
    Private Shared Function CreateNewDISTANCECommand(ByVal sIPCommand As String) As EMSIPlanDimensionDISTANCE
        Dim distanceResult As EMSIPlanDimensionDISTANCE = Nothing
        Try
            Dim sSplittedCommand() As String = sIPCommand.Split(",")
            Dim newDistance As New EMSIPlanDimensionDISTANCE

            For i = 0 To sSplittedCommand.Length - 1
                Select Case i
                    Case 0
                        Dim sDimensionLabel As String() = sSplittedCommand(0).Split("/")
                        If sDimensionLabel.Length = 2 Then
                            newDistance.Label = sDimensionLabel(1)
                        End If
                    Case 1
                        newDistance.UTol = sSplittedCommand(i)
                    Case 2
                        newDistance.LTol = sSplittedCommand(i)
                    Case 3
                        newDistance.RadiusType = sSplittedCommand(i)
                    Case 4
                        newDistance.DistanceType = sSplittedCommand(i)
                    Case 5
                        newDistance.PerpenParType = sSplittedCommand(i)
                    Case 6
                        newDistance.Feature1 = sSplittedCommand(i)
                    Case 7
                        newDistance.Feature2 = sSplittedCommand(i)
                    Case 8
                        newDistance.AlongAxis = sSplittedCommand(i)
                End Select
            Next
            'get Kommentar
            For Each element In i_DimensionComments
                If element.DimensionID = newDistance.Label Then
                    newDistance.DimensionComment = element
                    i_DimensionComments.Remove(element)
                    Exit For
                End If
            Next

            'ReferenceFeature1 suchen
            For Each feature As EMSIPlanFeature In i_Features
                If feature.Label = newDistance.Feature1 Then
                    newDistance.ReferenceFeature1 = feature
                    Exit For
                End If
            Next

            'Referencefeature2
            For Each feature In i_Features
                If feature.Label = newDistance.Feature2 Then
                    newDistance.ReferenceFeature2 = feature
                    Exit For
                End If
            Next
            distanceResult = newDistance
        Catch ex As Exception
            MessageBox.Show(ex.Message, "CreateNewDISTANCECommand", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return distanceResult
    End Function

    ''' <summary>
    ''' Takes the across-flats size of a regular hexagon and returns the across-corners size,
    ''' 2·d/√3, as text with three decimals; for example "10" gives 20 / 1.7320508 = 11.547,
    ''' returned as "11.547".
    ''' </summary>
    Public Shared Function ComputeOuterDiameterForHexagon(ByVal sDInnen As String) As String
        Dim sComputedResult As String = String.Empty
        Try
            Dim diMeasured As Double = 0
            ' The text is converted using the current culture; input that cannot be converted
            ' throws, the message box appears and String.Empty is returned.
            diMeasured = CType(sDInnen, Double)
            sComputedResult = ((2 * diMeasured / 1.7320508075688772).ToString("F3"))

        Catch ex As Exception
            MessageBox.Show(ex.Message, "ComputeOuterDiameterForHexagon", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return sComputedResult
    End Function

    ''' <summary>
    ''' MemberwiseClone makes a shallow copy, so reference-type fields of the clone are shared with
    ''' the original rather than copied.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Return MemberwiseClone()
    End Function

#Region "Enums"
    Public Enum EnumFileType
        IP
        CSV
    End Enum
#End Region
End Class
''' <summary>
''' Holds one comment and the DimensionID that links it to a dimension; the parsing methods above
''' compare DimensionID with each dimension's Label, then take the comment out of the shared list.
''' </summary>
<Serializable()>
Public Class EMSIPlanComment
    Implements ICloneable
    Implements IPlanCommand


    Private _Type As String
    Private _Text As String
    Private _Label As String
    Private _DimensionID As String
    ''' <summary>The dimension ID before the last rename of DimensionID.</summary>
    Public Property Old_DimensionID As String
    Public Sub New()

    End Sub
    ''' <summary>
    ''' DimensionID defaults to an empty string when omitted, so such comments only match a
    ''' dimension whose Label is also empty.
    ''' </summary>
    Public Sub New(ByVal Type As String, ByVal Text As String, ByVal Label As String, Optional ByVal DimensionID As String = "")
        _Type = Type
        _Label = Label
        _Text = Text
        _DimensionID = DimensionID
    End Sub
    Public Property Type As String
        Get
            Return _Type
        End Get
        Set(ByVal value As String)
            _Type = value
        End Set
    End Property
    Public Property Text As String
        Get
            Return _Text
        End Get
        Set(ByVal value As String)
            _Text = value
        End Set
    End Property
    Public Property ILabel As String Implements IPlanCommand.ILabel
        Get
            Return _Label
        End Get
        Set(ByVal value As String)
            _Label = value
        End Set
    End Property
    ''' <summary>
    ''' Always reports COMMENT, whatever Type holds.
    ''' </summary>
    Public ReadOnly Property IType As ENUM_TYPE Implements IPlanCommand.IType
        Get
            Return ENUM_TYPE.COMMENT
        End Get
    End Property
    Public Property DimensionID As String
        Get
            Return _DimensionID
        End Get
        Set(ByVal value As String)
            _DimensionID = value
        End Set
    End Property
    ''' <summary>
    ''' Builds a text block with one item per comment line. Braces are removed, then the text is
    ''' split on the two literal characters backslash and n, because a VB string "\n" is not a
    ''' newline. For example "{Line A\nLine B}" yields items "Line A" and "Line B".
    ''' </summary>
    Public Function Get_TXT() As ProcessINSFile.CSV_TXT
        Dim mReturn As ProcessINSFile.CSV_TXT = Nothing
        Try
            Dim newCommentBlock As New ProcessINSFile.CSV_TXT
            ' RemoveEmptyEntries drops blank pieces, so "A\n\nB" gives two items, not three.
            Dim newLines() As String = Text.Replace("{", "").Replace("}", "").Split(New String() {"\n"}, StringSplitOptions.RemoveEmptyEntries)
            ' When nothing remains, Exit Function returns Nothing, the same result as a failure; a
            ' Nothing Text throws in Replace and also ends with Nothing after the message box.
            If newLines.Length = 0 Then Exit Function
            For Each newLine In newLines
                newCommentBlock.Items.Add(newLine)
            Next
            mReturn = newCommentBlock
        Catch ex As Exception
            MessageBox.Show(ex.Message, "EMSIplanComment - Get_TXT()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return mReturn
    End Function

    ''' <summary>
    ''' Shallow copy: the clone shares string references with the original, which is harmless since
    ''' strings cannot be changed in place.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Return MemberwiseClone()
    End Function
End Class

''' <summary>
''' Holds a text and a version string side by side, with no parsing or checks on either.
''' </summary>
<Serializable()>
Public Class EMSIPlanPCDIP
    Private _Text As String
    Private _Version As String

    Public Sub New()
    End Sub
    Public Sub New(ByVal Text As String, ByVal Version As String)
        _Text = Text
        _Version = Version
    End Sub

    Public Property Text As String
        Get
            Return _Text
        End Get
        Set(ByVal value As String)
            _Text = value
        End Set
    End Property
    Public Property Version As String
        Get
            Return _Version
        End Get
        Set(ByVal value As String)
            _Version = value
        End Set
    End Property
End Class

''' <summary>
''' Base for every feature shape: label, layer, position X/Y/Z and direction I/J/K, all kept as
''' strings, so no numeric check happens here.
''' </summary>
<Serializable()>
Public Class LabelXYZIJK
    Implements INotifyPropertyChanged
    Implements IPlanFeature
    ''' <summary>
    ''' NonSerialized on the event keeps its subscribers out of binary serialization, so the
    ''' serializer never tries to write handler targets such as windows.
    ''' </summary>
    <NonSerialized()>
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Private Sub NotifyPropertyChanged(ByVal Info As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(Info))
    End Sub

    Property Label As String Implements IPlanFeature.Label
    Property Layer As String Implements IPlanFeature.Layer
    Property RMEAS As String Implements IPlanFeature.RMEAS
    Property X As String Implements IPlanFeature.X
    Property Y As String Implements IPlanFeature.Y
    Property Z As String Implements IPlanFeature.Z
    Property I As String Implements IPlanFeature.I
    Property J As String Implements IPlanFeature.J
    Property K As String Implements IPlanFeature.K
    Property Thicknessvalue As String Implements IPlanFeature.Thicknessvalue

    ''' <summary>
    ''' BinaryFormatter does not run field initializers, so after binary deserialization this flag
    ''' is False, not the default True.
    ''' </summary>
    <NonSerialized()> Private _IsCheckedForLayer As Boolean = True
    Property IsCheckedForLayer As Boolean Implements IPlanFeature.IsCheckedForLayer
        Get
            Return _IsCheckedForLayer
        End Get
        Set(value As Boolean)
            _IsCheckedForLayer = value
        End Set
    End Property
    ''' <summary>
    ''' Excluded from both binary and XML serialization; after binary deserialization Image is
    ''' Nothing until something assigns it.
    ''' </summary>
    <NonSerialized()> Private _Image As BitmapImage = New BitmapImage
    <Xml.Serialization.XmlIgnore()>
    Property Image As BitmapImage Implements IPlanFeature.Image
        Get
            Return _Image
        End Get
        Set(value As BitmapImage)
            _Image = value
        End Set
    End Property
    ''' <summary>
    ''' Set to True by CreateNewLocationCommand when a location dimension refers to this feature.
    ''' </summary>
    Property IsReferenceForLocationDimension As Boolean Implements IPlanFeature.IsReferenceForLocationDimension
    Property FeatureType As String Implements IPlanFeature.FeatureType

End Class

''' <summary>
''' Adds a diameter D to the base feature; circles and spheres derive from it.
''' </summary>
<Serializable()>
Public Class LabelXYZIJKD
    Inherits LabelXYZIJK
    Property D As String

End Class

''' <summary>
''' Adds a length L on top of the diameter; cylinders derive from it.
''' </summary>
<Serializable()>
Public Class LabelXYZIJKDL
    Inherits LabelXYZIJKD
    Property L As String

End Class

''' <summary>
''' Adds a further string field A on top of diameter and length.
''' </summary>
<Serializable()>
Public Class LabelXYZIJKDLA
    Inherits LabelXYZIJKDL
    Property A As String

End Class

''' <summary>
''' Adds a second direction vector I2/J2/K2 beside I/J/K; edge points derive from it.
''' </summary>
<Serializable()>
Public Class LabelXYZIJKI2J2K2
    Inherits LabelXYZIJK

    Property I2 As String
    Property J2 As String
    Property K2 As String


End Class

''' <summary>
''' Adds width W and length L to the two-vector feature; square slots derive from it.
''' </summary>
<Serializable()>
Public Class LabelXYZIJKI2J2K2WL
    Inherits LabelXYZIJKI2J2K2

    Property W As String
    Property L As String

End Class

''' <summary>
''' A surface point feature, reported as ENUM_TYPE.POINT.
''' </summary>
<Serializable()>
Public Class EMSIPlanFeatPOINT
    Inherits LabelXYZIJK
    Implements IPlanCommand

    Property OPR As String
    Public Sub New()
        ' Only the parameterless constructor loads the icon from the application pack URI; the
        ' other constructor does not call it, so objects built through it keep the empty
        ' BitmapImage from the base field initializer. The same holds for every feature class
        ' below.
        Image = New BitmapImage(New Uri("pack://application:,,,/EMS_IPlanner;component/Images/Auto_surface_Feature.bmp"))
    End Sub
    Public Property ILabel As String Implements IPlanCommand.ILabel
        Get
            Return Label
        End Get
        Set(ByVal value As String)
            Label = value
        End Set
    End Property
    Public ReadOnly Property IType As ENUM_TYPE Implements IPlanCommand.IType
        Get
            Return ENUM_TYPE.POINT
        End Get
    End Property
    Public Sub New(ByVal Label As String, ByVal X As String, ByVal Y As String, ByVal Z As String, ByVal I As String, ByVal J As String, ByVal K As String, ByVal Thicknessvalue As String)
        Me.Label = Label
        Me.X = X
        Me.Y = Y
        Me.Z = Z
        Me.I = I
        Me.J = J
        Me.K = K
        Me.Thicknessvalue = Thicknessvalue
    End Sub

End Class

''' <summary>
''' An edge point with a surface direction I/J/K and a second direction I2/J2/K2, reported as
''' EDGEPOINT.
''' </summary>
<Serializable()>
Public Class EMSIPlanFeatEDGEPOINT
    Inherits LabelXYZIJKI2J2K2
    Implements IPlanCommand

    Public Sub New()
        Image = New BitmapImage(New Uri("pack://application:,,,/EMS_IPlanner;component/Images/Auto_edge_feature.bmp"))
    End Sub
    Public Sub New(ByVal Label As String, ByVal X As String, ByVal Y As String, ByVal Z As String, ByVal I As String, ByVal J As String, ByVal K As String, ByVal I2 As String, ByVal J2 As String, ByVal K2 As String, ByVal Thicknessvalue As String)
        Me.Label = Label
        Me.X = X
        Me.Y = Y
        Me.Z = Z
        Me.I = I
        Me.J = J
        Me.K = K
        Me.I2 = I2
        Me.J2 = J2
        Me.K2 = K2
        Me.Thicknessvalue = Thicknessvalue
    End Sub
    Public Property ILabel As String Implements IPlanCommand.ILabel
        Get
            Return Label
        End Get
        Set(ByVal value As String)
            Label = value
        End Set
    End Property
    Public ReadOnly Property IType As ENUM_TYPE Implements IPlanCommand.IType
        Get
            Return ENUM_TYPE.EDGEPOINT
        End Get
    End Property
End Class

''' <summary>
''' A line feature with a second point X2/Y2/Z2 besides the base point, reported as LINE.
''' </summary>
<Serializable()>
Public Class EMSIPlanFeatLINE
    Inherits LabelXYZIJK
    Implements IPlanCommand

    Property X2 As String
    Property Y2 As String
    Property Z2 As String
    Public Sub New()
        Image = New BitmapImage(New Uri("pack://application:,,,/EMS_IPlanner;component/Images/Auto_line_feature.bmp"))
    End Sub
    Public Sub New(ByVal Label As String, ByVal X As String, ByVal Y As String, ByVal Z As String, ByVal X2 As String, ByVal Y2 As String, ByVal Z2 As String, ByVal I As String, ByVal J As String, ByVal K As String, ByVal Thicknessvalue As String)
        Me.Label = Label
        Me.X = X
        Me.Y = Y
        Me.Z = Z
        ' Assigning the auto-property backing fields directly has the same effect as setting X2,
        ' Y2 and Z2.
        _X2 = X2
        _Y2 = Y2
        _Z2 = Z2
        Me.I = I
        Me.J = J
        Me.K = K
        Me.Thicknessvalue = Thicknessvalue
    End Sub
    Public Property ILabel As String Implements IPlanCommand.ILabel
        Get
            Return Label
        End Get
        Set(ByVal value As String)
            Label = value
        End Set
    End Property
    Public ReadOnly Property IType As ENUM_TYPE Implements IPlanCommand.IType
        Get
            Return ENUM_TYPE.LINE
        End Get
    End Property
End Class

''' <summary>
''' A plane given by a point and direction, with no extra fields beyond the base class.
''' </summary>
<Serializable()>
Public Class EMSIPlanFeatPLANE
    Inherits LabelXYZIJK
    Implements IPlanCommand

    Public Sub New()
        Image = New BitmapImage(New Uri("pack://application:,,,/EMS_IPlanner;component/Images/Auto_plane_feature.bmp"))
    End Sub
    Public Sub New(ByVal Label As String, ByVal X As String, ByVal Y As String, ByVal Z As String, ByVal I As String, ByVal J As String, ByVal K As String, ByVal Thicknessvalue As String)
        Me.Label = Label
        Me.X = X
        Me.Y = Y
        Me.Z = Z
        Me.I = I
        Me.J = J
        Me.K = K
        Me.Thicknessvalue = Thicknessvalue
    End Sub
    Public Property ILabel As String Implements IPlanCommand.ILabel
        Get
            Return Label
        End Get
        Set(ByVal value As String)
            Label = value
        End Set
    End Property
    Public ReadOnly Property IType As ENUM_TYPE Implements IPlanCommand.IType
        Get
            Return ENUM_TYPE.PLANE
        End Get
    End Property
End Class
''' <summary>
''' A circle with diameter D, and the only concrete feature here that can be cloned.
''' </summary>
<Serializable()>
Public Class EMSIPlanFeatCIRCLE
    Inherits LabelXYZIJKD
    Implements ICloneable
    Implements IPlanCommand

    Public Sub New()
        Image = New BitmapImage(New Uri("pack://application:,,,/EMS_IPlanner;component/Images/Auto_circle_feature.bmp"))
    End Sub
    Public Sub New(ByVal Label As String, ByVal X As String, ByVal Y As String, ByVal Z As String, ByVal I As String, ByVal J As String, ByVal K As String, ByVal D As String, ByVal Thicknessvalue As String)
        Me.Label = Label
        Me.X = X
        Me.Y = Y
        Me.Z = Z
        Me.I = I
        Me.J = J
        Me.K = K
        Me.D = D
        Me.Thicknessvalue = Thicknessvalue
    End Sub
    ''' <summary>
    ''' The shallow copy shares the Image bitmap and the PropertyChanged handlers with the original,
    ''' so the clone notifies the same listeners.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Return MemberwiseClone()
    End Function
    Public Property ILabel As String Implements IPlanCommand.ILabel
        Get
            Return Label
        End Get
        Set(ByVal value As String)
            Label = value
        End Set
    End Property
    Public ReadOnly Property IType As ENUM_TYPE Implements IPlanCommand.IType
        Get
            Return ENUM_TYPE.CIRCLE
        End Get
    End Property
End Class

''' <summary>
''' A cylinder with diameter D and length L, reported as CYLINDER.
''' </summary>
<Serializable()>
Public Class EMSIPlanFeatCYLINDER
    Inherits LabelXYZIJKDL
    Implements IPlanCommand
    Public Sub New()
        Image = New BitmapImage(New Uri("pack://application:,,,/EMS_IPlanner;component/Images/Auto_cylinder_feature.bmp"))
    End Sub
    Public Sub New(ByVal Label As String, ByVal X As String, ByVal Y As String, ByVal Z As String, ByVal I As String, ByVal J As String, ByVal K As String, ByVal D As String, ByVal L As String, ByVal Thicknessvalue As String)
        Me.Label = Label
        Me.X = X
        Me.Y = Y
        Me.Z = Z
        Me.I = I
        Me.J = J
        Me.K = K
        Me.D = D
        Me.L = L
        Me.Thicknessvalue = Thicknessvalue
    End Sub
    Public Property ILabel As String Implements IPlanCommand.ILabel
        Get
            Return Label
        End Get
        Set(ByVal value As String)
            Label = value
        End Set
    End Property
    Public ReadOnly Property IType As ENUM_TYPE Implements IPlanCommand.IType
        Get
            Return ENUM_TYPE.CYLINDER
        End Get
    End Property
End Class

''' <summary>
''' A sphere with diameter D; it keeps the inherited direction fields as well.
''' </summary>
<Serializable()>
Public Class EMSIPlanFeatSPHERE
    Inherits LabelXYZIJKD
    Implements IPlanCommand

    Public Sub New()
        Image = New BitmapImage(New Uri("pack://application:,,,/EMS_IPlanner;component/Images/Auto_sphere_feature.bmp"))
    End Sub
    Public Sub New(ByVal Label As String, ByVal X As String, ByVal Y As String, ByVal Z As String, ByVal I As String, ByVal J As String, ByVal K As String, ByVal D As String, ByVal Thicknessvalue As String)
        Me.Label = Label
        Me.X = X
        Me.Y = Y
        Me.Z = Z
        Me.I = I
        Me.J = J
        Me.K = K
        Me.D = D
        Me.Thicknessvalue = Thicknessvalue
    End Sub

    Public Property ILabel As String Implements IPlanCommand.ILabel
        Get
            Return Label
        End Get
        Set(ByVal value As String)
            Label = value
        End Set
    End Property
    Public ReadOnly Property IType As ENUM_TYPE Implements IPlanCommand.IType
        Get
            Return ENUM_TYPE.SPHERE
        End Get
    End Property
End Class


''' <summary>
''' A square slot described by two direction vectors plus width W and length L, reported as SQSLOT.
''' </summary>
<Serializable()>
Public Class EMSIPlanFeatSQSLOT
    Inherits LabelXYZIJKI2J2K2WL
    Implements IPlanCommand
    Public Sub New()
        Image = New BitmapImage(New Uri("pack://application:,,,/EMS_IPlanner;component/Images/Auto_squareslot_feature.bmp"))
    End Sub
    Public Sub New(ByVal Label As String, ByVal X As String, ByVal Y As String, ByVal Z As String, ByVal I As String, ByVal J As String, ByVal K As String, ByVal I2 As String, ByVal J2 As String, ByVal K2 As String, ByVal W As String, ByVal L As String, ByVal Thicknessvalue As String)
        Me.Label = Label
        Me.X = X
        Me.Y = Y
        Me.Z = Z
        Me.I = I
        Me.J = J
        Me.K = K
        Me.I2 = I2
        Me.J2 = J2
        Me.K2 = K2
        Me.W = W
        Me.L = L
        Me.Thicknessvalue = Thicknessvalue
    End Sub

    Public Property ILabel As String Implements IPlanCommand.ILabel
        Get
            Return Label
        End Get
        Set(ByVal value As String)
            Label = value
        End Set
    End Property
    Public ReadOnly Property IType As ENUM_TYPE Implements IPlanCommand.IType
        Get
            Return ENUM_TYPE.SQSLOT
        End Get
    End Property
End Class
