''' <summary>
''' Adds a length to the line data inherited from Inspected_IPE_Line, and moves an object of this
''' exact type between memory, an XML string and an XML file in the inspection-plusplus.org
''' namespace. Serialize and Deserialize do the XML work through one lazily built shared
''' XmlSerializer. The SaveToFile and LoadFromFile overloads add file I/O on top of them and fall
''' back to UTF-8 when no encoding is given. Overloads that take a ByRef exception turn any failure
''' into a False result rather than a thrown exception.
''' </summary>
<System.Serializable(), _
 System.CodeDom.Compiler.GeneratedCode("System.Xml", "4.7.3056.0"), _
 System.ComponentModel.DesignerCategory("code"), _
 System.Xml.Serialization.XmlType([Namespace]:="http://www.inspection-plusplus.org"), _
 System.Xml.Serialization.XmlRoot([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=False)> _
Public Class Inspected_IPE_LimitedLine
  Inherits Inspected_IPE_Line

  <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
  Private lengthField As Double

  ''' <summary>
  ''' XmlSerializer writes Length only while this flag is True, and sets the flag when it reads a
  ''' Length element. Example: Length = 250 with the flag False is left out of the XML, so reading
  ''' that XML back gives Length 0 and the flag False.
  ''' </summary>
  <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
  Private lengthFieldSpecified As Boolean

  ''' <summary>
  ''' Shared by every instance of this class; Serializer fills it on first use.
  ''' </summary>
  Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

  Public Property Length() As Double
    Get
      Return lengthField
    End Get
    Set(value As Double)
      lengthField = value
    End Set
  End Property

  ''' <summary>
  ''' XmlIgnore keeps the flag out of the document; it only controls whether Length appears.
  ''' </summary>
  <System.Xml.Serialization.XmlIgnore()> _
  Public Property LengthSpecified() As Boolean
    Get
      Return lengthFieldSpecified
    End Get
    Set(value As Boolean)
      lengthFieldSpecified = value
    End Set
  End Property

  Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
    Get
      ' Built for Inspected_IPE_LimitedLine alone, so documents for the base line type are not
      ' accepted by Deserialize here.
      If sSerializer Is Nothing Then sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Inspected_IPE_LimitedLine))
      Return sSerializer
    End Get
  End Property

  ''' <summary>
  ''' The same encoding both writes and decodes the bytes, so the string matches the encoding its
  ''' XML declaration names.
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
      ' Rewinds past the written XML; otherwise the reader would start at the end and return
      ' nothing.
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
  ''' On failure, obj stays Nothing and the exception carries the reason, so callers can test the
  ''' Boolean instead of catching.
  ''' </summary>
  Public Shared Shadows Function Deserialize(xml As String, ByRef obj As Inspected_IPE_LimitedLine, ByRef exception As System.Exception) As Boolean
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
  ''' Drops the exception detail; only success or failure reaches the caller.
  ''' </summary>
  Public Shared Shadows Function Deserialize(xml As String, ByRef obj As Inspected_IPE_LimitedLine) As Boolean
    Dim exception As System.Exception = Nothing
    Return Deserialize(xml, obj, exception)
  End Function

  ''' <summary>
  ''' The root element must be named Inspected_IPE_LimitedLine in the inspection-plusplus.org
  ''' namespace, since XmlRoot sets no other name. Any other root makes the serializer throw
  ''' InvalidOperationException.
  ''' </summary>
  Public Shared Shadows Function Deserialize(xml As String) As Inspected_IPE_LimitedLine
    Dim stringReader As System.IO.StringReader = Nothing
    Try
      stringReader = New System.IO.StringReader(xml)
      Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(stringReader)), Inspected_IPE_LimitedLine)
    Finally
      If Not stringReader Is Nothing Then stringReader.Dispose()
    End Try
  End Function

  ''' <summary>
  ''' Wraps the throwing SaveToFile so that any exception becomes a False result plus the exception.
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
  ''' The file is written in the given encoding, which the declaration names, and replaced if it
  ''' exists. A line break follows the document.
  ''' </summary>
  Public Overridable Shadows Sub SaveToFile(fileName As String, encoding As System.Text.Encoding)
    Dim streamWriter As System.IO.StreamWriter = Nothing
    Try
      ' Producing the XML before the file is opened means a failure here never truncates an
      ' existing file.
      Dim xml As String = Serialize(encoding)
      streamWriter = New System.IO.StreamWriter(fileName, False, encoding)
      streamWriter.WriteLine(xml)
      streamWriter.Close()
    Finally
      If Not streamWriter Is Nothing Then streamWriter.Dispose()
    End Try
  End Sub

  Public Shared Shadows Function LoadFromFile(fileName As String, encoding As System.Text.Encoding, ByRef obj As Inspected_IPE_LimitedLine, ByRef exception As System.Exception) As Boolean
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

  Public Shared Shadows Function LoadFromFile(fileName As String, ByRef obj As Inspected_IPE_LimitedLine, ByRef exception As System.Exception) As Boolean
    Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
  End Function

  Public Shared Shadows Function LoadFromFile(fileName As String, ByRef obj As Inspected_IPE_LimitedLine) As Boolean
    Dim exception As System.Exception = Nothing
    Return LoadFromFile(fileName, obj, exception)
  End Function

  Public Shared Shadows Function LoadFromFile(fileName As String) As Inspected_IPE_LimitedLine
    Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
  End Function

  ''' <summary>
  ''' Passing an encoding only sets the default; a StreamReader built this way lets a byte-order
  ''' mark in the file take precedence.
  ''' </summary>
  Public Shared Shadows Function LoadFromFile(fileName As String, encoding As System.Text.Encoding) As Inspected_IPE_LimitedLine
    Dim file As System.IO.FileStream = Nothing
    Dim streamReader As System.IO.StreamReader = Nothing
    Try
      file = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
      streamReader = New System.IO.StreamReader(file, encoding)
      Dim xml As String = streamReader.ReadToEnd()
      streamReader.Close()
      ' Closing before parsing releases the file while Deserialize runs. The Finally disposals
      ' cover the paths where opening or reading throws.
      file.Close()
      Return Deserialize(xml)
    Finally
      If file IsNot Nothing Then file.Dispose()
      If streamReader IsNot Nothing Then streamReader.Dispose()
    End Try
  End Function

End Class
