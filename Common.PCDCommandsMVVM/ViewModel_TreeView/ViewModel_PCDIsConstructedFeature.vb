' Presents a constructed feature in the tree, with its theoretical and measured centroid and
' vector. Each getter creates a fresh PointData object through CreateObject and fills it with
' GetData in workplane coordinates. It then returns that object wrapped in Wrapper_PCDPointData.
' Nothing is cached, so every read queries the measuring program again. The node starts expanded.
Imports PCDLRN
Imports Common.PCDWrapper

Namespace ViewModel_TreeView
Public Class ViewModel_PCDIsConstructedFeature
    Inherits ViewModel_PCDCommand_Base

    Private ReadOnly _PCDFeatCmnd As FeatCmd
    Private ReadOnly _PCDCmd As [PCDLRN].Command

    Sub New(PCDCmd As PCDLRN.Command, ByVal parent As ViewModel_TreeView_Base)
        MyBase.New(PCDCmd, Nothing)
        _PCDCmd = PCDCmd
        ' The feature part of the command is fetched once here, and every getter below reads from
        ' it.
        _PCDFeatCmnd = PCDCmd.FeatureCommand
        ' Sets the node to be shown open as soon as it is created.
        IsExpanded = True
    End Sub

    Public ReadOnly Property ID As String
        Get
            Return _PCDFeatCmnd.ID
        End Get
    End Property

    ''' <summary>
    ''' Returns the same value as ID.
    ''' </summary>
    Public ReadOnly Property InitID As String
        Get
            Return _PCDFeatCmnd.ID
        End Get
    End Property

    Public ReadOnly Property CENTROID_TheoXYZ As PCDLRN.PointData
        Get
            Dim mPCDpdt As PCDLRN.PointData = CreateObject("PCDLRN.Pointdata")
            ' GDT_XYZ with ThreeD_THEO returns the theoretical position; the other getters differ
            ' only in data type (GDT_IJK) or dataset (ThreeD_MEAS).
            _PCDFeatCmnd.GetData(mPCDpdt, FDATA_TYPES.GDT_XYZ, FDATA_DATASET.ThreeD_THEO, FDATA_COORDSYS.Workplane, "")
            Return New Wrapper_PCDPointData(mPCDpdt)

        End Get
    End Property
    Public ReadOnly Property VECTOR_TheoIJK As PCDLRN.PointData
        Get
            Dim mPCDpdt As PCDLRN.PointData = CreateObject("PCDLRN.Pointdata")
            _PCDFeatCmnd.GetData(mPCDpdt, FDATA_TYPES.GDT_IJK, FDATA_DATASET.ThreeD_THEO, FDATA_COORDSYS.Workplane, "")
            Return New Wrapper_PCDPointData(mPCDpdt)
        End Get
    End Property
    Public ReadOnly Property CENTROID_ActlXYZ As PCDLRN.PointData
        Get
            Dim mPCDpdt As PCDLRN.PointData = CreateObject("PCDLRN.Pointdata")
            _PCDFeatCmnd.GetData(mPCDpdt, FDATA_TYPES.GDT_XYZ, FDATA_DATASET.ThreeD_MEAS, FDATA_COORDSYS.Workplane, "")
            Return New Wrapper_PCDPointData(mPCDpdt)
        End Get
    End Property
    Public ReadOnly Property VECTOR_ActlIJK As PCDLRN.PointData
        Get
            Dim mPCDpdt As PCDLRN.PointData = CreateObject("PCDLRN.Pointdata")
            _PCDFeatCmnd.GetData(mPCDpdt, FDATA_TYPES.GDT_IJK, FDATA_DATASET.ThreeD_MEAS, FDATA_COORDSYS.Workplane, "")
            Return New Wrapper_PCDPointData(mPCDpdt)
        End Get
    End Property

End Class
End Namespace
