' Looks up a feature in a list by exact, case-sensitive CSVFeatureName match, and holds a
' serializable string reference whose property derived classes may override.
Option Explicit On
Option Strict On

Namespace ProcessINSFile
    Public Class CSVFeatureFinder
        Public Found As ClsCSVFeature
        Private mToFind As String

        Public Sub New(lst As List(Of ClsCSVFeature), tofind As String)
            mToFind = tofind
            ' mToFind must be set before Find runs, because the predicate reads it; Found is the
            ' first match or Nothing when none matches.
            Found = lst.Find(AddressOf find)
        End Sub

        Private Function find(LocCSV As ClsCSVFeature) As Boolean
            Return LocCSV.CSVFeatureName = mToFind
        End Function
    End Class

    <Serializable>
    Public Class TELRILIN_ZZ
        ''' <summary>
        ''' Hidden in the debugger, so inspect the value through TELRILIN_MEASURE_REF.
        ''' </summary>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _TELRILIN_MEASURE_REF As String

        Public Sub New()
        End Sub

#Region "Properties"
        Public Overridable Property TELRILIN_MEASURE_REF As String
            Get
                Return _TELRILIN_MEASURE_REF
            End Get
            Set(value As String)
                _TELRILIN_MEASURE_REF = value
            End Set
        End Property
#End Region
    End Class
End Namespace
