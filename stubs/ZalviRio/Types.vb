' Stand-in of the ZalviRio geometry SDK (shipped as CsvRsh.dll), written from its callers in this
' repository (ConvertToBFC_NS.ViewModel, ZalviRio). Only the types they name, in the namespaces
' they resolve them from; interfaces that 021 only names carry no members.

''' <summary>Base of the SDK's wrapper objects.</summary>
Public Interface IWrapper
End Interface

''' <summary>Progress callback; receives the percentage done.</summary>
Public Delegate Sub ProgressDelegate(ByVal iPercentage As Integer)

''' <summary>A view over a run of values held by an SDK object.</summary>
Public Interface IMSpan(Of T)
End Interface

Namespace General
    ''' <summary>A geometric component (base of polylines).</summary>
    Public Interface IMGComp
    End Interface
End Namespace

Namespace Point
    Public Structure MGPointT(Of T)
        Public X As T
        Public Y As T
        Public Z As T

        Public Sub New(ByVal iX As T, ByVal iY As T, ByVal iZ As T)
            X = iX
            Y = iY
            Z = iZ
        End Sub
    End Structure
End Namespace

Namespace Math
    Public Structure MGVectorT(Of T)
        Public X As T
        Public Y As T
        Public Z As T

        Public Sub New(ByVal iX As T, ByVal iY As T, ByVal iZ As T)
            X = iX
            Y = iY
            Z = iZ
        End Sub
    End Structure

    Public Interface IMMatrix3x4
    End Interface
End Namespace

Namespace Cloud
    Public Interface IMGCloud
    End Interface

    Public Interface MULongIndex
    End Interface
End Namespace

Namespace Mesh
    Public Interface IMGPolyhedron
    End Interface
End Namespace
