' Groups three matrix wrappers for an alignment (nominal CAD, plane and feature systems) and
' exposes the DmisMatrix held by each.
Option Explicit On
Option Infer Off
Imports Common.PCDWrapper
Imports PCDLRN

Namespace ProcessINSFile
Public Class clsAlignmentMatrix


    ''' <summary>
    ''' The arguments come in the order CAD, feature, plane.
    ''' </summary>
    Public Sub New(_NominalCadKS As ClsDmisMatrixWrapper, _FeatureKS As ClsDmisMatrixWrapper, _PlaneKS As ClsDmisMatrixWrapper)
        NominalCadKSWrapped = _NominalCadKS
        NominalFeatureKSWrapped = _FeatureKS
        NominalPlaneKSWrapped = _PlaneKS
    End Sub
    ''' <summary>
    ''' Each getter reads through its wrapper on every call, so a wrapper replaced via its setter
    ''' changes the result.
    ''' </summary>
    Public ReadOnly Property NominalCadKS As DmisMatrix
        Get
            Return NominalCadKSWrapped.DmisMatrix
        End Get

    End Property
    Public ReadOnly Property NominalPlaneKS As DmisMatrix
        Get
            Return NominalPlaneKSWrapped.DmisMatrix
        End Get

    End Property
    Public ReadOnly Property NominalFeatureKS As DmisMatrix
        Get
            Return NominalFeatureKSWrapped.DmisMatrix

        End Get
    End Property


    Public Property NominalCadKSWrapped As ClsDmisMatrixWrapper
    Public Property NominalPlaneKSWrapped As ClsDmisMatrixWrapper
    Public Property NominalFeatureKSWrapped As ClsDmisMatrixWrapper
End Class
End Namespace
