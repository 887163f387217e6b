Imports System.ComponentModel

Namespace ProcessINSFile
  ''' <summary>
  ''' One rating of a feature. Status says whether it can go into the new INS file; Type says error,
  ''' warning or information. Being Serializable, binary serialization also needs ClsCSVFeature and
  ''' CSV_OPR to be serializable.
  ''' </summary>
  <Serializable()> Public Class clsStatusFeature

#Region "Fields"

    ''' <summary>
    ''' Zugehöriges OPR - wenn festgelegt
    ''' </summary>
    Private _OPR As CSV_OPR

#End Region ' Fields ======================================================================================

#Region "Konstruktor"

    ''' <summary>
    ''' OPR stays Nothing with this overload.
    ''' </summary>
    Public Sub New(CSVFeature As ClsCSVFeature,
                   Status As ENUM_STATUS,
                   Type As ENUM_STATUS_TYPE,
                   Description As String,
                   Optional AdditionalInformation As String = "")
      Me.CSVFeature = CSVFeature
      ' Overwrites the STATUS_OK default; both constructors always set Status.
      Me.Status = Status
      Me.Type = Type
      Me.Description = Description
      Me.AdditionalInformation = AdditionalInformation
    End Sub

    Public Sub New(_OPR As CSV_OPR,
                   CSVFeature As ClsCSVFeature,
                   Status As ENUM_STATUS,
                   Type As ENUM_STATUS_TYPE,
                   Description As String,
                   Optional AdditionalInformation As String = "")
      Me.OPR = _OPR
      Me.CSVFeature = CSVFeature
      Me.Status = Status
      Me.Type = Type
      Me.Description = Description
      Me.AdditionalInformation = AdditionalInformation
    End Sub
#End Region ' Konstruktor ===============================================================================

#Region "Properties"

    ''' <summary>
    ''' Zugehöriges OPR.
    ''' </summary>
    Public Property OPR As CSV_OPR
      Get
        Return _OPR
      End Get
      Set(value As CSV_OPR)
        _OPR = value
      End Set
    End Property

    ''' <summary>
    ''' Zugehöriges CSVFeature.
    ''' </summary>
    Public Property CSVFeature As ClsCSVFeature

    ''' <summary>
    ''' Wertung - kann das Element in das neue INS-File übernommen werden?
    ''' </summary>
    Public Property Status As ENUM_STATUS = ENUM_STATUS.STATUS_OK

    ''' <summary>
    ''' Typ ob Fehler, Warnung oder Information
    ''' </summary>
    Public Property Type As ENUM_STATUS_TYPE
    ''' <summary>
    ''' Beschreibung, falls vorhanden.
    ''' </summary>
    Public Property Description As String


    ''' <summary>
    ''' Eventuelle Zusatzinformation
    ''' </summary>
    Public Property AdditionalInformation As String

#End Region ' Properties ================================================================================

  End Class

End Namespace
