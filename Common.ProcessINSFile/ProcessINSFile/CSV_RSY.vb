' Holds a parsed record with a name, a feature count, a current feature index and a list of
' reference features, plus the raw input line it came from. All properties pass straight through
' to protected fields, so subclasses may also write those fields directly without going through
' the properties.
Imports System.IO
Imports System.Xml.Serialization
Imports Xml = System.Xml


Namespace ProcessINSFile
''' <summary>
''' ClsCSVSYSFelder^ zur SYS Datensatz Attributverwaltung, copied and modified from Class CSVSYSEinstellpunktFelder^ in module Basistypen^ project Typen^ in .VLB-file Typen.vlb^
''' see DATA_SET SET^
''' </summary>
<Serializable()> Public Class CSV_RSY

    Protected _CSVInputLine As String
    Protected _CurrentFeatureNumber As Integer
    ''' <summary>
    ''' Nothing ties NumberOfFeatures to the length of ReferenceFeatures or keeps
    ''' CurrentFeatureNumber within range; whoever fills the record must keep them consistent.
    ''' </summary>
    Protected _NumberOfFeatures As Integer
    Protected _Name As String
    ''' <summary>
    ''' Untyped ArrayList created with the instance, so it starts empty rather than Nothing; its
    ''' elements are Object and need casting when read.
    ''' </summary>
    Protected _ReferenceFeatures As New System.Collections.ArrayList

    Public Property CSVInputLine() As String
        Get
            Return _CSVInputLine
        End Get
        Set(ByVal Value As String)
            _CSVInputLine = Value
        End Set
    End Property


    Public Overridable Property CurrentFeatureNumber() As Integer
        Get
            Return _CurrentFeatureNumber
        End Get
        Set(ByVal Value As Integer)
            _CurrentFeatureNumber = Value
        End Set
    End Property


    Public Overridable Property NumberOfFeatures() As Integer
        Get
            Return _NumberOfFeatures
        End Get
        Set(ByVal Value As Integer)
            _NumberOfFeatures = Value
        End Set
    End Property


    Public Overridable Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal Value As String)
            _Name = Value
        End Set
    End Property

    Public Overridable Property ReferenceFeatures() As System.Collections.ArrayList
        Get
            Return _ReferenceFeatures
        End Get
        Set(ByVal Value As System.Collections.ArrayList)
            _ReferenceFeatures = Value
        End Set
    End Property


End Class
End Namespace
