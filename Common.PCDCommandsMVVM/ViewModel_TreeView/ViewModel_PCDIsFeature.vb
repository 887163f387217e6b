' Presents a general feature command in the tree. It exposes theoretical, measured and target
' centroids and vectors, theoretical length and diameter, text built from toggles and offset
' fields, and the IDs of referenced input features. The constructor stores the command, takes its
' feature part and loads children. For auto cones it also attaches a ViewModel_AutoCone as the
' property view model; other types leave that property empty. Each point-data getter calls
' InsertionPointAfter on the parent program before GetData. Reading any of them therefore also
' moves the program's insertion point to just after this command.
Imports PCDLRN
Imports Common.PCDWrapper

Namespace ViewModel_TreeView
Public Class ViewModel_PCDIsFeature
    Inherits ViewModel_PCDCommand_Base

    Private ReadOnly _PCDFeatCmnd As FeatCmd
    Private ReadOnly _PCDCmd As PCDLRN.Command
    ''' <summary>
    ''' This is the backing value for ID and is hidden from the debugger view.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _ID As String
    Protected _VM_FeatCmdProperties As Interface_PCDFeatureProperties

    ''' <summary>
    ''' When a feature command exists, the getter overwrites _ID with the live ID on each read. A
    ''' value given through the setter therefore only lasts on instances without a feature command,
    ''' such as those made by the parameterless constructor.
    ''' </summary>
    Public Property ID As String
        Get
            If _PCDFeatCmnd IsNot Nothing Then
                _ID = _PCDFeatCmnd.ID
            End If
            Return _ID
        End Get
        Set(value As String)
            _ID = value
        End Set
    End Property


    ''' <summary>
    ''' This leaves both command fields Nothing, so only ID and VM_FeatCmdProperties can be used.
    ''' The other getters dereference those fields.
    ''' </summary>
    Public Sub New()
    End Sub

    Sub New(PCDCmd As PCDLRN.Command, parent As ViewModel_TreeView_Base)
        MyBase.New(PCDCmd, Nothing)
        _PCDCmd = PCDCmd
        _PCDFeatCmnd = _PCDCmd.FeatureCommand
        ' Children are loaded before the property view model is chosen.
        LoadChildren()

        Dim CmdType As OBTYPE = PCDCmd.Type

        ' Only the auto cone type gets a feature-properties view model; for every other type it
        ' stays Nothing.
        If CmdType = OBTYPE.cAutoCone_FEAT Then
            VM_FeatCmdProperties = New ViewModel_AutoCone(_PCDFeatCmnd)
        End If

    End Sub

    ''' <summary>
    ''' This property is backed by the protected field _VM_FeatCmdProperties, which derived classes
    ''' can also set directly.
    ''' </summary>
    Public Property VM_FeatCmdProperties As Interface_PCDFeatureProperties
        Get
            Return _VM_FeatCmdProperties
        End Get
        Set(value As Interface_PCDFeatureProperties)
            _VM_FeatCmdProperties = value
        End Set
    End Property

#Region "General Properties Created Feature"
    ' ##################################################################
    ' #################### PROPERTIES ##################################
    ' ##################################################################


    Public ReadOnly Property Obtype As OBTYPE
        Get
            Return _PCDCmd.Type
        End Get
    End Property

    Public ReadOnly Property InitID As String
        Get
            Return _PCDFeatCmnd.ID
        End Get
    End Property

    Public ReadOnly Property CENTROID_TheoXYZ As PCDLRN.PointData
        Get

            ' Erstellen Sie ein PointData-Objekt
            Dim mPCDpdt As PCDLRN.PointData = CreateObject("PCDLRN.Pointdata")

            'FInd the insertion Point
            _PCDCmd.Parent.InsertionPointAfter(_PCDCmd)

            'Get the PCDPointData via PCDFeatureCmd
            _PCDFeatCmnd.GetData(mPCDpdt, FDATA_TYPES.GDT_XYZ, FDATA_DATASET.ThreeD_THEO, FDATA_COORDSYS.Workplane, "")

            ' Wrapper-Objekt erstellen
            Return New Wrapper_PCDPointData(mPCDpdt)

        End Get
    End Property

    Public ReadOnly Property SLOT_VECTOR_TheoIJK As PCDLRN.PointData
        Get
            Dim mPCDpdt As PCDLRN.PointData = CreateObject("PCDLRN.Pointdata")
            'FInd the insertion Point
            _PCDCmd.Parent.InsertionPointAfter(_PCDCmd)

            ' The data type is passed as a raw number cast to FDATA_TYPES instead of a named
            ' member. The measured version below differs only in the dataset.
            _PCDFeatCmnd.GetData(mPCDpdt, CType(2002, FDATA_TYPES), FDATA_DATASET.ThreeD_THEO, FDATA_COORDSYS.Workplane, "")

            Return New Wrapper_PCDPointData(mPCDpdt)

        End Get
    End Property
    Public ReadOnly Property SLOT_VECTOR_MeasIJK As PCDLRN.PointData
        Get
            Dim mPCDpdt As PCDLRN.PointData = CreateObject("PCDLRN.Pointdata")
            'FInd the insertion Point
            _PCDCmd.Parent.InsertionPointAfter(_PCDCmd)

            _PCDFeatCmnd.GetData(mPCDpdt, CType(2002, FDATA_TYPES), FDATA_DATASET.ThreeD_MEAS, FDATA_COORDSYS.Workplane, "")

            Return New Wrapper_PCDPointData(mPCDpdt)

        End Get
    End Property

    Public ReadOnly Property VECTOR_TheoIJK As PCDLRN.PointData
        Get
            Dim mPCDpdt As PCDLRN.PointData = CreateObject("PCDLRN.Pointdata")
            'FInd the insertion Point
            _PCDCmd.Parent.InsertionPointAfter(_PCDCmd)

            _PCDFeatCmnd.GetData(mPCDpdt, FDATA_TYPES.GDT_IJK, FDATA_DATASET.ThreeD_THEO, FDATA_COORDSYS.Workplane, "")

            Return New Wrapper_PCDPointData(mPCDpdt)
        End Get
    End Property

    Public ReadOnly Property CENTROID_ActlXYZ As PCDLRN.PointData
        Get
            Dim mPCDpdt As PCDLRN.PointData = CreateObject("PCDLRN.Pointdata")
            'FInd the insertion Point
            _PCDCmd.Parent.InsertionPointAfter(_PCDCmd)

            _PCDFeatCmnd.GetData(mPCDpdt, FDATA_TYPES.GDT_XYZ, FDATA_DATASET.ThreeD_MEAS, FDATA_COORDSYS.Workplane, "")

            Return New Wrapper_PCDPointData(mPCDpdt)

        End Get
    End Property

    Public ReadOnly Property VECTOR_ActlIJK As PCDLRN.PointData
        Get
            Dim mPCDpdt As PCDLRN.PointData = CreateObject("PCDLRN.Pointdata")
            'FInd the insertion Point
            _PCDCmd.Parent.InsertionPointAfter(_PCDCmd)

            _PCDFeatCmnd.GetData(mPCDpdt, FDATA_TYPES.GDT_IJK, FDATA_DATASET.ThreeD_MEAS, FDATA_COORDSYS.Workplane, "")

            Return New Wrapper_PCDPointData(mPCDpdt)
        End Get
    End Property

    Public ReadOnly Property CENTROID_TargXYZ As PCDLRN.PointData
        Get
            Dim mPCDpdt As PCDLRN.PointData = CreateObject("PCDLRN.Pointdata")
            'FInd the insertion Point
            _PCDCmd.Parent.InsertionPointAfter(_PCDCmd)

            ' THREED_TARG selects the target dataset, a third set alongside THEO and MEAS.
            _PCDFeatCmnd.GetData(mPCDpdt, FDATA_TYPES.GDT_XYZ, FDATA_DATASET.THREED_TARG, FDATA_COORDSYS.Workplane, "")

            Return New Wrapper_PCDPointData(mPCDpdt)
        End Get
    End Property
    Public ReadOnly Property VECTOR_TargIJK As PCDLRN.PointData
        Get
            Dim mPCDpdt As PCDLRN.PointData = CreateObject("PCDLRN.Pointdata")
            'FInd the insertion Point
            _PCDCmd.Parent.InsertionPointAfter(_PCDCmd)

            _PCDFeatCmnd.GetData(mPCDpdt, FDATA_TYPES.GDT_IJK, FDATA_DATASET.THREED_TARG, FDATA_COORDSYS.Workplane, "")

            Return New Wrapper_PCDPointData(mPCDpdt)
        End Get
    End Property
    ''' <summary>
    ''' Both the getter and the setter forward straight to the feature command, with no local copy.
    ''' This property raises no change notification of its own.
    ''' </summary>
    Public Property TheoLength() As Double
        Set(ByVal Value As Double)
            _PCDFeatCmnd.TheoLength = Value
        End Set
        Get
            Return _PCDFeatCmnd.TheoLength
        End Get
    End Property

    Public Property TheoDiam() As Double
        Set(ByVal Value As Double)
            _PCDFeatCmnd.TheoDiam = Value
        End Set
        Get
            Return _PCDFeatCmnd.TheoDiam
        End Get
    End Property

    Public ReadOnly Property Type_2D_3D As String

        Get

            ' Only the 2D and real-3D toggle values are mapped; any other value gives an empty
            ' string.
            Select Case _PCDCmd.GetToggleValue(ENUM_FIELD_TYPES.FIELD_Type_2D_3D)
                Case ENUM_TOGGLE_VALUE.TOGGLE_2D
                    Return "2D"
                Case ENUM_TOGGLE_VALUE.TOGGLE_3D_Real
                    Return "3D"
                Case Else
                    Return String.Empty
            End Select

        End Get
    End Property

    Public ReadOnly Property Offset As String

        Get

            ' The three text fields of FIELD_PTNO are read as the X, Y and Z parts of the offset.
            Dim mX As String = _PCDCmd.GetText(ENUM_FIELD_TYPES.FIELD_PTNO, ENUM_FIELD_TEXTS.TEXT1)
            Dim mY As String = _PCDCmd.GetText(ENUM_FIELD_TYPES.FIELD_PTNO, ENUM_FIELD_TEXTS.TEXT2)
            Dim mZ As String = _PCDCmd.GetText(ENUM_FIELD_TYPES.FIELD_PTNO, ENUM_FIELD_TEXTS.TEXT3)

            ' The result is empty only when all three parts are empty. Otherwise all three are
            ' joined, e.g. "1", "" and "2" give " ( 1, , 2 ) ".
            If String.IsNullOrEmpty(mX) AndAlso String.IsNullOrEmpty(mY) AndAlso String.IsNullOrEmpty(mZ) Then
                Return String.Empty
            Else
                Return " ( " & mX & ", " & mY & ", " & mZ & " ) "

            End If

        End Get
    End Property


    Public ReadOnly Property Workplane As String

        Get

            ' Each known toggle maps to a fixed word; TOGGLE_3D_Real gives "3D" here, as in
            ' Type_2D_3D. Unmapped values give an empty string.
            Select Case _PCDCmd.GetToggleValue(ENUM_FIELD_TYPES.FIELD_WORKPLANE)
                Case ENUM_TOGGLE_VALUE.TOGGLE_ASSOC
                    Return "FEATURE"
                Case ENUM_TOGGLE_VALUE.TOGGLE_3D_Real
                    Return "3D"
                Case ENUM_TOGGLE_VALUE.TOGGLE_WP_Specific
                    Return "WORKPLANE"
                Case ENUM_TOGGLE_VALUE.TOGGLE_ZPLS
                    Return "ZPLUS"
                Case ENUM_TOGGLE_VALUE.TOGGLE_XPLS
                    Return "XPLUS"
                Case ENUM_TOGGLE_VALUE.TOGGLE_YPLS
                    Return "YPLUS"
                Case ENUM_TOGGLE_VALUE.TOGGLE_ZMIN
                    Return "ZMINUS"
                Case ENUM_TOGGLE_VALUE.TOGGLE_XMIN
                    Return "XMINUS"
                Case ENUM_TOGGLE_VALUE.TOGGLE_YMIN
                    Return "YMINUS"
                Case Else
                    Return String.Empty
            End Select
        End Get
    End Property

#End Region

    Public ReadOnly Property ReferenceFeatures As List(Of String)
        Get
            ' A new list is built on each read.
            Dim mReferenceFeatures As New List(Of String)

            Dim ReferenceFeature As String = String.Empty

            'Get ReferenceFeatures
            For i = 1 To _PCDCmd.GetDataTypeCount(ENUM_FIELD_TYPES.INPUT_BOX)
                ' Input indexes run from 1 up to the number of INPUT_BOX fields. Empty IDs are
                ' skipped, so the list can be shorter than that count, and a count of zero gives
                ' an empty list.
                ReferenceFeature = _PCDFeatCmnd.GetInputID(i)   'Get Input of the Feature_1
                If Not String.IsNullOrEmpty(ReferenceFeature) Then
                    mReferenceFeatures.Add(ReferenceFeature)
                End If
            Next

            Return mReferenceFeatures
        End Get
    End Property
End Class

End Namespace
