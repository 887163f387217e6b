' Stand-in of the ZalviRio geometry SDK (CsvRsh.dll): the feature types and the plain feature
' creation and file saving that ConvertToBFC calls. The saved file is a plain XML list of the
' features it was given (name, type, point, vector); it is not the SDK's own file format.
Imports System.Xml.Linq
Imports ZalviRio.Math
Imports ZalviRio.Point

Namespace Feature

    ''' <summary>A measurement feature.</summary>
    Public Interface IMMFeature
        Function GetName() As String
    End Interface

    ''' <summary>A geometric feature.</summary>
    Public Interface IMGFeature
    End Interface

    ''' <summary>A square slot feature.</summary>
    Public Interface IMFSquareSlot
    End Interface

    ''' <summary>A measurement feature made from a name, a type, a point and a vector.</summary>
    Public Class MMFeature
        Implements IMMFeature

        Public Sub New(ByVal iName As String, ByVal iFeatureType As String, ByVal iPoint As MGPointT(Of Double), ByVal iVector As MGVectorT(Of Double))
            Name = iName
            FeatureType = iFeatureType
            Point = iPoint
            Vector = iVector
        End Sub

        Public ReadOnly Property Name As String
        Public ReadOnly Property FeatureType As String
        Public ReadOnly Property Point As MGPointT(Of Double)
        Public ReadOnly Property Vector As MGVectorT(Of Double)

        Public Function GetName() As String Implements IMMFeature.GetName
            Return Name
        End Function
    End Class

    ''' <summary>Saves a list of measurement features to a file.</summary>
    Public NotInheritable Class MMFeatureTable
        Private Sub New()
        End Sub

        ''' <summary>
        ''' Writes every feature in list order; features not made by MMFeature are written by name only.
        ''' Throws when the file cannot be written.
        ''' </summary>
        Public Shared Sub Save(ByVal iFeatures As IList(Of IMMFeature), ByVal iFileName As String)
            Dim oRoot As New XElement("Features", New XAttribute("Count", iFeatures.Count))
            For Each oFeature As IMMFeature In iFeatures
                Dim oElement As New XElement("Feature", New XAttribute("Name", If(oFeature.GetName(), String.Empty)))
                Dim oMMFeature As MMFeature = TryCast(oFeature, MMFeature)
                If oMMFeature IsNot Nothing Then
                    oElement.Add(New XAttribute("Type", If(oMMFeature.FeatureType, String.Empty)),
                                 New XElement("Point", New XAttribute("X", oMMFeature.Point.X), New XAttribute("Y", oMMFeature.Point.Y), New XAttribute("Z", oMMFeature.Point.Z)),
                                 New XElement("Vector", New XAttribute("X", oMMFeature.Vector.X), New XAttribute("Y", oMMFeature.Vector.Y), New XAttribute("Z", oMMFeature.Vector.Z)))
                End If
                oRoot.Add(oElement)
            Next
            Call New XDocument(oRoot).Save(iFileName)
        End Sub
    End Class

End Namespace
