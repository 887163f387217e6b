' Holds one parsed reference-point record as plain text: the raw input line, the reference-point
' name, a feature name, two feature-type strings, and six values X, Y, Z, I, J and K. Every
' property passes straight through to its backing field with no parsing, validation or conversion.
' Numeric-looking values therefore stay exactly as the caller supplied them. The class is marked
' Serializable, so all of its fields, including the raw input line, travel with binary
' serialization.
Imports System.IO
Imports System.Xml.Serialization
Imports Xml = System.Xml


Namespace ProcessINSFile
''' <summary>
''' copied from Class ClsCSVFeatures^ in module Basistypen^ project Typen^ in .VLB-file Typen.vlb^
''' </summary>
<Serializable()> Public Class CSV_RPT

    ''' <summary>
    ''' Private, unlike the protected fields below, so subclasses can reach the raw line only
    ''' through CSVInputLine.
    ''' </summary>
    Private _CSVInputLine As String

    Protected _NameOfReferencepoint As String
    Protected _FeatureName As String
    Protected _RPTFeatureType As String
    Protected _CSVFeatureType As String

    Public Property CSVInputLine() As String
        Get
            Return _CSVInputLine
        End Get
        Set(ByVal Value As String)
            _CSVInputLine = Value
        End Set
    End Property

    ''' <summary>
    ''' Overridable, as are FeatureName and both type properties, so a subclass can add checks here;
    ''' X through K are not overridable.
    ''' </summary>
    Public Overridable Property NameOfReferencepoint() As String
        Get
            Return _NameOfReferencepoint
        End Get
        Set(ByVal Value As String)
            _NameOfReferencepoint = Value
        End Set
    End Property

    Public Overridable Property FeatureName() As String
        Get
            Return _FeatureName
        End Get
        Set(ByVal Value As String)
            _FeatureName = Value
        End Set
    End Property


    Public Overridable Property RPTFeatureType() As String
        Get
            Return _RPTFeatureType
        End Get
        Set(ByVal Value As String)
            _RPTFeatureType = Value
        End Set
    End Property


    Public Overridable Property CSVFeatureType() As String
        Get
            Return _CSVFeatureType
        End Get
        Set(ByVal Value As String)
            _CSVFeatureType = value
        End Set
    End Property

   

    ''' <summary>
    ''' Kept as String rather than a number, so any conversion, and any culture or format failure it
    ''' raises, is left to the caller.
    ''' </summary>
    Private _X As String
    Public Property X() As String
        Get
            Return _X
        End Get
        Set(ByVal Value As String)
            _X = Value
        End Set
    End Property

    Private _Y As String
    Public Property Y() As String
        Get
            Return _Y
        End Get
        Set(ByVal Value As String)
            _Y = Value
        End Set
    End Property

    Private _Z As String
    Public Property Z() As String
        Get
            Return _Z
        End Get
        Set(ByVal Value As String)
            _Z = Value
        End Set
    End Property

    Private _I As String
    Public Property I() As String
        Get
            Return _I
        End Get
        Set(ByVal Value As String)
            _I = Value
        End Set
    End Property

    Private _J As String
    Public Property J() As String
        Get
            Return _J
        End Get
        Set(ByVal Value As String)
            _J = Value
        End Set
    End Property

    Private _K As String
    Public Property K() As String
        Get
            Return _K
        End Get
        Set(ByVal Value As String)
            _K = Value
        End Set
    End Property

End Class
End Namespace
