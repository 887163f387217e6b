Imports System.IO
Imports System.Xml.Serialization
Imports Xml = System.Xml


Namespace ProcessINSFile
''' <summary>
''' copied and modified from Class CSVRFFelder^ in module Basistypen^ project Typen^ in .VLB-file Typen.vlb^
''' </summary>
''' <remarks>
'''  Nr CSV - file^| example from .CSV-file| Beschreibung |
'''  ---|:- :|:-:|-
'''  1  |  "RFT" |  Identifizierung Satztyp, "RFT"^,  String von 3 ZeichenrFeature Type Change children in NorralorPPO^
''' </remarks>
<Serializable()> _
Public Class CSV_RFT

    ''' <summary>
    ''' Holds the raw input line as assigned; nothing in this class parses it or keeps it in step
    ''' with the other properties.
    ''' </summary>
    Protected _CSVInputLine As String
    Protected _ReferenceFeature As String
    '''  3  | "Parameters" |  Zuordnung des Norralor Parameters | 1...n , see "Private Enum"
    Protected _Parameters As New List(Of String)
    Protected _NumberOfFeatures As Integer
   
    Public Sub New()
      
    End Sub

    Public Property CSVInputLine() As String
        Get
            Return _CSVInputLine
        End Get
        Set(ByVal Value As String)
            _CSVInputLine = Value
        End Set
    End Property


    '''  1  |  "RFT" |  Identifizierung Satztyp, "RFT"^,  String von 3 Zeichen
    Public Property ReferenceFeature() As String
        Get
            Return _ReferenceFeature
        End Get
        Set(ByVal Value As String)
            _ReferenceFeature = Value
        End Set
    End Property


    '''  3  | "Parameters" |  Zuordnung des Norralor Parameters | 1...n , see "Private Enum"
    Public Property Parameters() As System.Collections.Generic.List(Of System.String)
        Get
            ' Returns the live list, not a copy, so callers that add or remove entries change this
            ' record. The setter accepts Nothing, after which readers get Nothing.
            Return _Parameters
        End Get
        Set(ByVal Value As System.Collections.Generic.List(Of System.String))
            _Parameters = Value
        End Set
    End Property


   

    ''' <summary>
    ''' Overridable and never checked against Parameters.Count, so the two can differ.
    ''' </summary>
    Public Overridable Property NumberOfFeatures() As Integer
        Get
            Return _NumberOfFeatures
        End Get
        Set(ByVal Value As Integer)
            _NumberOfFeatures = Value
        End Set
    End Property


    ''' <summary>
    ''' Resourcename: INFO_CLASSCSVRFFELDER ' Klasse CSV-RF-Felder.cls^ zur RF Datensatz Attributverwaltung
    ''' </summary>
    Public Overrides Function ToString() As String
        ' VB string + treats Nothing as empty, so an unset ReferenceFeature gives an empty string
        ' rather than Nothing.
        Return ("" + Me.ReferenceFeature)

    End Function


End Class
End Namespace
