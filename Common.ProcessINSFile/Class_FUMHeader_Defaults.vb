' Holds five header texts that start as placeholder strings and can be saved to or loaded from an
' XML file with XmlSerializer. Saving reports errors in a message box. Loading returns Nothing on
' any failure, including a missing file, without a message.
Option Strict On
Option Explicit On

Imports System.Xml
Imports System.IO
Imports System.Windows

Public Class Class_FUMHeader_Defaults

   ''' <summary>
   ''' XmlSerializer builds the object with the parameterless constructor, so these initial values
   ''' remain for any element absent from a loaded file.
   ''' </summary>
   Protected _Teilenummer As String = "Part Number"
   Protected _Teilename As String = "Part ID"
   Protected _Ersteller As String = "User name"
   Protected _Datum As String = "Date"
   Protected _FuMaKat As String = "Funktionsmasskatalog"

   Public Sub New()
   End Sub

   Public Property Teilenummer() As String
      Get
         Return _Teilenummer
      End Get
      Set(ByVal Value As String)
         _Teilenummer = Value
      End Set
   End Property
   Public Property Teilename() As String
      Get
         Return _Teilename
      End Get
      Set(ByVal Value As String)
         _Teilename = Value
      End Set
   End Property
   Public Property Ersteller() As String
      Get
         Return _Ersteller
      End Get
      Set(ByVal Value As String)
         _Ersteller = Value
      End Set
   End Property
   Public Property Datum() As String
      Get
         Return _Datum
      End Get
      Set(ByVal Value As String)
         _Datum = Value
      End Set
   End Property
   Public Property FuMaKat() As String
      Get
         Return _FuMaKat
      End Get
      Set(ByVal Value As String)
         _FuMaKat = Value
      End Set
   End Property

   Public Sub XMLSerialize(ByVal Dateiname As String)
      Dim FILE As StreamWriter = Nothing
      Try
         Dim x As New System.Xml.Serialization.XmlSerializer(GetType(Class_FUMHeader_Defaults))

         ' StreamWriter overwrites an existing file at this path.
         FILE = New StreamWriter(Dateiname)
         x.Serialize(FILE, Me)

      Catch ex As Exception
         MessageBox.Show(ex.Message, "Class_FUMHeader_Defaults - XMLSerialize()", MessageBoxButton.OK, MessageBoxImage.Exclamation)

      Finally
         If FILE IsNot Nothing Then
            FILE.Close()
         End If

      End Try
   End Sub

   ''' <summary>
   ''' The empty Catch means a missing or malformed file gives Nothing silently, so callers must
   ''' supply their own defaults.
   ''' </summary>
   Public Shared Function XmlDeserialize(ByVal Dateiname As String) As Class_FUMHeader_Defaults
      Dim ReadedClass_FUMHeader_Defaults As Class_FUMHeader_Defaults = Nothing
      Dim FILE As StreamReader = Nothing
      Try
         Dim xs As New System.Xml.Serialization.XmlSerializer(GetType(Class_FUMHeader_Defaults))
         FILE = New StreamReader(Dateiname)
         ReadedClass_FUMHeader_Defaults = CType(xs.Deserialize(FILE), Class_FUMHeader_Defaults)

      Catch ex As Exception
      Finally
         If FILE IsNot Nothing Then
            FILE.Close()
         End If

      End Try
      Return ReadedClass_FUMHeader_Defaults

   End Function

End Class
