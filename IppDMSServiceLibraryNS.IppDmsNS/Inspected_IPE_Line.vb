''' <summary>
''' Carries the main axis of an inspected line, a Vector3D, on top of Inspected_IPE_Geometric, and
''' converts such objects to and from XML strings and files in the inspection-plusplus.org
''' namespace. A single XmlSerializer, created on first use and shared by the class, does the
''' conversion. The XmlInclude lets that serializer also write and read Inspected_IPE_LimitedLine
''' instances. Save and load calls chain from the short overloads, which default to UTF-8, down to
''' one file method each, and the ByRef exception variants catch whatever those throw.
''' </summary>
<System.Serializable(), _
 System.Xml.Serialization.XmlInclude(GetType(Inspected_IPE_LimitedLine)), _
 System.CodeDom.Compiler.GeneratedCode("System.Xml", "4.7.3056.0"), _
 System.ComponentModel.DesignerCategory("code"), _
 System.Xml.Serialization.XmlType([Namespace]:="http://www.inspection-plusplus.org"), _
 System.Xml.Serialization.XmlRoot([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=False)> _
Public Class Inspected_IPE_Line
  Inherits Inspected_IPE_Geometric

  ''' <summary>
  ''' Backing store for MainAxis; the property stores and returns it with no checks.
  ''' </summary>
  <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
  Private mainAxisField As Vector3D

  ''' <summary>
  ''' One serializer per class, cached here by Serializer.
  ''' </summary>
  Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

  Public Property MainAxis() As Vector3D
    Get
      Return mainAxisField
    End Get
    Set(value As Vector3D)
      mainAxisField = value
    End Set
  End Property

  Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
    Get
      ' Because of the XmlInclude, this serializer also accepts an Inspected_IPE_LimitedLine and
      ' marks it with xsi:type. That is the case when Serialize is called through an
      ' Inspected_IPE_Line variable that holds one.
      If sSerializer Is Nothing Then sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Inspected_IPE_Line))
      Return sSerializer
    End Get
  End Property

  ''' <summary>
  ''' Encodes and decodes with the same encoding, so the text agrees with its XML declaration. Being
  ''' Shadows rather than Overrides, this method is not replaced by the derived class's Serialize
  ''' when called through this type.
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
      ' Without this rewind, ReadToEnd would read from the end and return an empty string.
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
  ''' Clears both ByRef arguments, then reports parse failures as False with the exception instead
  ''' of throwing.
  ''' </summary>
  Public Shared Shadows Function Deserialize(xml As String, ByRef obj As Inspected_IPE_Line, ByRef exception As System.Exception) As Boolean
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
  ''' Discards the exception and returns only the Boolean outcome.
  ''' </summary>
  Public Shared Shadows Function Deserialize(xml As String, ByRef obj As Inspected_IPE_Line) As Boolean
    Dim exception As System.Exception = Nothing
    Return Deserialize(xml, obj, exception)
  End Function

  ''' <summary>
  ''' A root element carrying the LimitedLine xsi:type yields that derived object, and the CType
  ''' succeeds because it inherits this class. Malformed XML throws.
  ''' </summary>
  Public Shared Shadows Function Deserialize(xml As String) As Inspected_IPE_Line
    Dim stringReader As System.IO.StringReader = Nothing
    Try
      stringReader = New System.IO.StringReader(xml)
      Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(stringReader)), Inspected_IPE_Line)
    Finally
      If Not stringReader Is Nothing Then stringReader.Dispose()
    End Try
  End Function

  ''' <summary>
  ''' Turns any exception from the throwing overload into False and hands the exception back.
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
  ''' Writes the file in the encoding passed, and overwrites an existing file.
  ''' </summary>
  Public Overridable Shadows Sub SaveToFile(fileName As String, encoding As System.Text.Encoding)
    Dim streamWriter As System.IO.StreamWriter = Nothing
    Try
      ' The XML exists in full before the file is opened, so a serialization error cannot leave a
      ' partly written file.
      Dim xml As String = Serialize(encoding)
      streamWriter = New System.IO.StreamWriter(fileName, False, encoding)
      streamWriter.WriteLine(xml)
      streamWriter.Close()
    Finally
      ' Disposes the writer even when WriteLine throws; after Close this is a no-op.
      If Not streamWriter Is Nothing Then streamWriter.Dispose()
    End Try
  End Sub

  ''' <summary>
  ''' obj is Nothing whenever the result is False.
  ''' </summary>
  Public Shared Shadows Function LoadFromFile(fileName As String, encoding As System.Text.Encoding, ByRef obj As Inspected_IPE_Line, ByRef exception As System.Exception) As Boolean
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

  Public Shared Shadows Function LoadFromFile(fileName As String, ByRef obj As Inspected_IPE_Line, ByRef exception As System.Exception) As Boolean
    Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
  End Function

  Public Shared Shadows Function LoadFromFile(fileName As String, ByRef obj As Inspected_IPE_Line) As Boolean
    Dim exception As System.Exception = Nothing
    Return LoadFromFile(fileName, obj, exception)
  End Function

  Public Shared Shadows Function LoadFromFile(fileName As String) As Inspected_IPE_Line
    Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
  End Function

  ''' <summary>
  ''' FileMode.Open requires an existing file, and FileAccess.Read opens it for reading only. The
  ''' decoded text is then parsed by Deserialize.
  ''' </summary>
  Public Shared Shadows Function LoadFromFile(fileName As String, encoding As System.Text.Encoding) As Inspected_IPE_Line
    Dim file As System.IO.FileStream = Nothing
    Dim streamReader As System.IO.StreamReader = Nothing
    Try
      file = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
      streamReader = New System.IO.StreamReader(file, encoding)
      Dim xml As String = streamReader.ReadToEnd()
      streamReader.Close()
      ' The file is closed before parsing; the Finally block still disposes it if an earlier step
      ' throws.
      file.Close()
      Return Deserialize(xml)
    Finally
      If file IsNot Nothing Then file.Dispose()
      If streamReader IsNot Nothing Then streamReader.Dispose()
    End Try
  End Function

End Class
