''' <summary>
''' Holds the inner and outer diameter of an inspected annulus on top of what Inspected_IPE_Plane
''' provides, and converts such an object to and from XML in the inspection-plusplus.org namespace,
''' either as a string or as a file. Every path runs through one shared XmlSerializer that is built
''' on first use. Serialize writes to memory and decodes the bytes to text, and Deserialize parses
''' text back into an object. SaveToFile and LoadFromFile wrap those two around file I/O. Each
''' diameter has a Specified flag that decides whether its element is written at all, and the
''' Boolean overloads report failures through a ByRef exception instead of throwing.
''' </summary>
<System.Serializable(), _
 System.CodeDom.Compiler.GeneratedCode("System.Xml", "4.7.3056.0"), _
 System.ComponentModel.DesignerCategory("code"), _
 System.Xml.Serialization.XmlType([Namespace]:="http://www.inspection-plusplus.org"), _
 System.Xml.Serialization.XmlRoot([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=False)> _
Public Class Inspected_IPE_Annulus
  Inherits Inspected_IPE_Plane

  ''' <summary>
  ''' Backing value for InnerDiameter; it reads 0 until it is set or loaded from XML.
  ''' </summary>
  <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
  Private innerDiameterField As Double

  ''' <summary>
  ''' XmlSerializer pairs this flag with InnerDiameter by name: while it is False, no InnerDiameter
  ''' element is written, and on reading it becomes True only when that element is present. Example:
  ''' InnerDiameter = 12.5 with the flag left False serializes without the value, so a reload gives
  ''' 0.
  ''' </summary>
  <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
  Private innerDiameterFieldSpecified As Boolean

  <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
  Private outerDiameterField As Double

  ''' <summary>
  ''' Pairs with OuterDiameter in the same way. Setting a diameter never sets its flag, so callers
  ''' must set both.
  ''' </summary>
  <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
  Private outerDiameterFieldSpecified As Boolean

  ''' <summary>
  ''' Cache shared by all instances of this class and filled lazily by Serializer. Each class here
  ''' keeps its own cache, because a serializer is bound to the type it was built for.
  ''' </summary>
  Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

  Public Property InnerDiameter() As Double
    Get
      Return innerDiameterField
    End Get
    Set(value As Double)
      innerDiameterField = value
    End Set
  End Property

  ''' <summary>
  ''' XmlIgnore keeps the flag itself out of the XML; it only decides whether InnerDiameter is
  ''' written.
  ''' </summary>
  <System.Xml.Serialization.XmlIgnore()> _
  Public Property InnerDiameterSpecified() As Boolean
    Get
      Return innerDiameterFieldSpecified
    End Get
    Set(value As Boolean)
      innerDiameterFieldSpecified = value
    End Set
  End Property

  Public Property OuterDiameter() As Double
    Get
      Return outerDiameterField
    End Get
    Set(value As Double)
      outerDiameterField = value
    End Set
  End Property

  <System.Xml.Serialization.XmlIgnore()> _
  Public Property OuterDiameterSpecified() As Boolean
    Get
      Return outerDiameterFieldSpecified
    End Get
    Set(value As Boolean)
      outerDiameterFieldSpecified = value
    End Set
  End Property

  Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
    Get
      ' Building an XmlSerializer is costly, so it is made once on first use and reused by every
      ' later call.
      If sSerializer Is Nothing Then sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Inspected_IPE_Annulus))
      Return sSerializer
    End Get
  End Property

  ''' <summary>
  ''' Serializes into memory with the given encoding, then decodes those bytes with the same
  ''' encoding, so the returned text agrees with the encoding named in its XML declaration. Shadows
  ''' hides any base member of the same name, so a call through a variable typed as the base class
  ''' runs the base version.
  ''' </summary>
  Public Overridable Shadows Function Serialize(encoding As System.Text.Encoding) As String

    Dim reader As System.IO.StreamReader = Nothing
    Dim memoryStream As System.IO.MemoryStream = Nothing
    Try
      memoryStream = New System.IO.MemoryStream()
      Dim XmlWriterSettings As New System.Xml.XmlWriterSettings()
      XmlWriterSettings.Encoding = encoding
      Dim writer As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(memoryStream, XmlWriterSettings)
      Serializer.Serialize(writer, Me)
      ' Writing leaves the stream position at the end; without rewinding, ReadToEnd would return
      ' an empty string.
      memoryStream.Seek(0, System.IO.SeekOrigin.Begin)
      reader = New System.IO.StreamReader(memoryStream, encoding)
      Return reader.ReadToEnd()
    Finally
      If Not reader Is Nothing Then reader.Dispose()
      If Not memoryStream Is Nothing Then memoryStream.Dispose()
    End Try
  End Function

  Public Overridable Shadows Function Serialize() As String
    Return Serialize(System.Text.Encoding.UTF8)
  End Function

  ''' <summary>
  ''' Returns True with obj set, or False with obj Nothing and the caught exception, for example
  ''' malformed XML or a root element of another type. Both ByRef arguments are cleared first, so
  ''' stale values never survive a failure.
  ''' </summary>
  Public Shared Shadows Function Deserialize(xml As String, ByRef obj As Inspected_IPE_Annulus, ByRef exception As System.Exception) As Boolean
    exception = Nothing
    obj = Nothing

    Try
      obj = Deserialize(xml)
      Return True
    Catch ex As System.Exception
      exception = ex
      Return False
    End Try
  End Function

  ''' <summary>
  ''' Same as the overload above, but the exception is discarded and only the True/False result
  ''' remains.
  ''' </summary>
  Public Shared Shadows Function Deserialize(xml As String, ByRef obj As Inspected_IPE_Annulus) As Boolean
    Dim exception As System.Exception = Nothing
    Return Deserialize(xml, obj, exception)
  End Function

  ''' <summary>
  ''' Throws on failure. XmlSerializer raises InvalidOperationException for XML it cannot map to
  ''' Inspected_IPE_Annulus, and a Nothing string fails in the StringReader constructor.
  ''' </summary>
  Public Shared Shadows Function Deserialize(xml As String) As Inspected_IPE_Annulus
    Dim stringReader As System.IO.StringReader = Nothing
    Try
      stringReader = New System.IO.StringReader(xml)
      Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(stringReader)), Inspected_IPE_Annulus)
    Finally
      If Not stringReader Is Nothing Then stringReader.Dispose()
    End Try
  End Function

  ''' <summary>
  ''' Any exception from the write, whether from serializing or from the file system, becomes a
  ''' False result with the exception passed out.
  ''' </summary>
  Public Overridable Shadows Function SaveToFile(fileName As String, encoding As System.Text.Encoding, ByRef exception As System.Exception) As Boolean
    exception = Nothing

    Try
      SaveToFile(fileName, encoding)
      Return True
    Catch ex As System.Exception
      exception = ex
      Return False
    End Try
  End Function

  Public Overridable Shadows Function SaveToFile(fileName As String, ByRef exception As System.Exception) As Boolean
    Return SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
  End Function

  Public Overridable Shadows Sub SaveToFile(fileName As String)
    SaveToFile(fileName, System.Text.Encoding.UTF8)
  End Sub

  ''' <summary>
  ''' The file is written in the given encoding, which the declaration names, and is replaced
  ''' if present.
  ''' </summary>
  Public Overridable Shadows Sub SaveToFile(fileName As String, encoding As System.Text.Encoding)
    Dim streamWriter As System.IO.StreamWriter = Nothing
    Try
      ' Serialization finishes before the file is opened, so a serialization error leaves an
      ' existing file untouched.
      Dim xml As String = Serialize(encoding)
      streamWriter = New System.IO.StreamWriter(fileName, False, encoding)
      streamWriter.WriteLine(xml)
      streamWriter.Close()
    Finally
      ' Covers a WriteLine that throws before Close is reached; after a normal Close, this
      ' disposal does no further work.
      If Not streamWriter Is Nothing Then streamWriter.Dispose()
    End Try
  End Sub

  Public Shared Shadows Function LoadFromFile(fileName As String, encoding As System.Text.Encoding, ByRef obj As Inspected_IPE_Annulus, ByRef exception As System.Exception) As Boolean
    exception = Nothing
    obj = Nothing

    Try
      obj = LoadFromFile(fileName, encoding)
      Return True
    Catch ex As System.Exception
      exception = ex
      Return False
    End Try
  End Function

  Public Shared Shadows Function LoadFromFile(fileName As String, ByRef obj As Inspected_IPE_Annulus, ByRef exception As System.Exception) As Boolean
    Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
  End Function

  Public Shared Shadows Function LoadFromFile(fileName As String, ByRef obj As Inspected_IPE_Annulus) As Boolean
    Dim exception As System.Exception = Nothing
    Return LoadFromFile(fileName, obj, exception)
  End Function

  Public Shared Shadows Function LoadFromFile(fileName As String) As Inspected_IPE_Annulus
    Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
  End Function

  ''' <summary>
  ''' Reads the whole file as text with the given encoding, then parses it through Deserialize.
  ''' FileMode.Open throws if the file does not exist.
  ''' </summary>
  Public Shared Shadows Function LoadFromFile(fileName As String, encoding As System.Text.Encoding) As Inspected_IPE_Annulus
    Dim file As System.IO.FileStream = Nothing
    Dim streamReader As System.IO.StreamReader = Nothing
    Try
      file = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
      streamReader = New System.IO.StreamReader(file, encoding)
      Dim xml As String = streamReader.ReadToEnd()
      streamReader.Close()
      file.Close()
      Return Deserialize(xml)
    Finally
      If file IsNot Nothing Then file.Dispose()
      If streamReader IsNot Nothing Then streamReader.Dispose()
    End Try
  End Function

End Class
