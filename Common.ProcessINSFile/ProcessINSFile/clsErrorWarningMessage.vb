' Holds one message entry with its ID, line, description, type code and file name, either given
' directly or copied from a clsStatusFeature and its ClsCSVFeature. The copy constructor takes a
' snapshot, so later changes to the status feature do not update these fields. CSVFeature,
' however, is read through StatusFeature each time it is accessed.
Imports System.Windows

Namespace ProcessINSFile


  Public Class clsErrorWarningMessage

#Region "VARIABLES ---------------------------------------------------------------------------"

    Private _StatusFeature As clsStatusFeature
    Private _ID As String
    Private _Line As Integer
    Private _Description As String
    Private _AdditionalInformation As String
    Private _Type As Integer
    Private _File As String

#End Region ' VARIABLES ------------------------------------------------------------------------

#Region "CONSTRUCTOR ------------------------------------------------------------------------"

    Public Sub New(ID As String, Line As Integer, Description As String, _
                   Type As Integer, File As String, Optional AdditionalInformation As String = "")

      _ID = ID
      _Line = Line
      _Description = Description
      _Type = Type
      _File = File
      _AdditionalInformation = AdditionalInformation

    End Sub

    ''' <summary>
    ''' StatusFeature is stored first because the CSVFeature property reads through it. If the
    ''' status feature has no CSVFeature, reading its name throws, the error is shown, and the
    ''' fields keep their defaults (Nothing strings, 0).
    ''' </summary>
    Public Sub New(_StatusFeature As clsStatusFeature)
      Dim FunctionName As String = String.Format("{0} - {1}", "clsErrorWarningMessage", "Sub New()")
      Try
        Me.StatusFeature = _StatusFeature
        _ID = CSVFeature.CSVFeatureName
        _Line = CSVFeature.LineNumberInCSVFile
        _Description = StatusFeature.Description
        ' The status type enum is stored as its Integer code.
        _Type = StatusFeature.Type
        _File = CSVFeature.CSVFileName
        _AdditionalInformation = StatusFeature.AdditionalInformation
      Catch ex As Exception
        MessageBox.Show(ex.Message, FunctionName, MessageBoxButton.OK, MessageBoxImage.Exclamation)
      End Try

    End Sub

#End Region ' CONSTRUCTOR ---------------------------------------------------------------------

#Region "PROPERTIES -----------------------------------------------------------------------------"

    ''' <summary>
    ''' Returns Nothing when StatusFeature is unset; assigning to the property name sets the
    ''' getter's return value.
    ''' </summary>
    Public ReadOnly Property CSVFeature As ClsCSVFeature
      Get
        If Not StatusFeature Is Nothing Then
          CSVFeature = StatusFeature.CSVFeature
        End If
      End Get
    End Property

    Public Property StatusFeature As clsStatusFeature
      Get
        Return _StatusFeature
      End Get
      Set(value As clsStatusFeature)
        _StatusFeature = value
      End Set
    End Property

    Public Property ID As String
      Get
        Return _ID
      End Get
      Set(value As String)
        _ID = value
      End Set
    End Property

    Public Property Line As Integer
      Get
        Return _Line
      End Get
      Set(value As Integer)
        _Line = value
      End Set
    End Property

    Public Property Description As String
      Get
        Return _Description
      End Get
      Set(value As String)
        _Description = value
      End Set
    End Property

    Public Property AdditionalInformation As String
      Get
        Return _AdditionalInformation
      End Get
      Set(value As String)
        _AdditionalInformation = value
      End Set
    End Property

    Public Property Type As Integer
      Get
        Return _Type
      End Get
      Set(value As Integer)
        _Type = value
      End Set
    End Property

    Public Property File As String
      Get
        Return _File
      End Get
      Set(value As String)
        _File = value
      End Set
    End Property

#End Region ' PROPERTIES --------------------------------------------------------------------

  End Class
End Namespace
