''' <summary>
''' Adds no data of its own to Inspected_IPE_LimitedPlane. It gives section planes their own XML
''' type and root element in the inspection-plusplus.org namespace, along with string and file round
''' trips for that type. A shared XmlSerializer, created on first use, does all the XML work. The
''' file methods call Serialize or Deserialize and add reading or writing, and the Boolean overloads
''' catch failures and pass them out through a ByRef exception.
''' </summary>
<System.Serializable(), _
 System.CodeDom.Compiler.GeneratedCode("System.Xml", "4.7.3056.0"), _
 System.ComponentModel.DesignerCategory("code"), _
 System.Xml.Serialization.XmlType([Namespace]:="http://www.inspection-plusplus.org"), _
 System.Xml.Serialization.XmlRoot([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=False)> _
Public Class Inspected_IPE_SectionPlane
  Inherits Inspected_IPE_LimitedPlane

  ''' <summary>
  ''' Cached serializer for this class alone, filled on first use by Serializer.
  ''' </summary>
  Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

  Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
    Get
      ' Built for this class, so Deserialize accepts only a root element named
      ' Inspected_IPE_SectionPlane in the inspection-plusplus.org namespace.
      If sSerializer Is Nothing Then sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Inspected_IPE_SectionPlane))
      Return sSerializer
    End Get
  End Property

  ''' <summary>
  ''' Writes with the chosen encoding and decodes with the same one, so the text matches its XML
  ''' declaration. Shadows hides any base member of the same name, so a call through the base type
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
      ' Needed because writing leaves the position at the end of the stream.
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
  ''' Resets obj and exception first, so a False result always comes with obj Nothing and the caught
  ''' exception.
  ''' </summary>
  Public Shared Shadows Function Deserialize(xml As String, ByRef obj As Inspected_IPE_SectionPlane, ByRef exception As System.Exception) As Boolean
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
  ''' Only the Boolean survives; the exception is thrown away.
  ''' </summary>
  Public Shared Shadows Function Deserialize(xml As String, ByRef obj As Inspected_IPE_SectionPlane) As Boolean
    Dim exception As System.Exception = Nothing
    Return Deserialize(xml, obj, exception)
  End Function

  ''' <summary>
  ''' Throws InvalidOperationException for XML the serializer cannot map to this type.
  ''' </summary>
  Public Shared Shadows Function Deserialize(xml As String) As Inspected_IPE_SectionPlane
    Dim stringReader As System.IO.StringReader = Nothing
    Try
      stringReader = New System.IO.StringReader(xml)
      Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(stringReader)), Inspected_IPE_SectionPlane)
    Finally
      If Not stringReader Is Nothing Then stringReader.Dispose()
    End Try
  End Function

  ''' <summary>
  ''' Any exception from writing becomes False with the exception passed out.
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
  ''' exists. WriteLine adds a line break after the document.
  ''' </summary>
  Public Overridable Shadows Sub SaveToFile(fileName As String, encoding As System.Text.Encoding)
    Dim streamWriter As System.IO.StreamWriter = Nothing
    Try
      ' Serializing before the file is opened keeps an existing file intact when serialization
      ' fails.
      Dim xml As String = Serialize(encoding)
      streamWriter = New System.IO.StreamWriter(fileName, False, encoding)
      streamWriter.WriteLine(xml)
      streamWriter.Close()
    Finally
      If Not streamWriter Is Nothing Then streamWriter.Dispose()
    End Try
  End Sub

  Public Shared Shadows Function LoadFromFile(fileName As String, encoding As System.Text.Encoding, ByRef obj As Inspected_IPE_SectionPlane, ByRef exception As System.Exception) As Boolean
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

  Public Shared Shadows Function LoadFromFile(fileName As String, ByRef obj As Inspected_IPE_SectionPlane, ByRef exception As System.Exception) As Boolean
    Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
  End Function

  Public Shared Shadows Function LoadFromFile(fileName As String, ByRef obj As Inspected_IPE_SectionPlane) As Boolean
    Dim exception As System.Exception = Nothing
    Return LoadFromFile(fileName, obj, exception)
  End Function

  Public Shared Shadows Function LoadFromFile(fileName As String) As Inspected_IPE_SectionPlane
    Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
  End Function

  ''' <summary>
  ''' Opens an existing file for reading only, decodes it with the given encoding unless a
  ''' byte-order mark says otherwise, and parses the text with Deserialize.
  ''' </summary>
  Public Shared Shadows Function LoadFromFile(fileName As String, encoding As System.Text.Encoding) As Inspected_IPE_SectionPlane
    Dim file As System.IO.FileStream = Nothing
    Dim streamReader As System.IO.StreamReader = Nothing
    Try
      file = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
      streamReader = New System.IO.StreamReader(file, encoding)
      Dim xml As String = streamReader.ReadToEnd()
      streamReader.Close()
      ' The file is released before parsing starts; the Finally disposals handle failures that
      ' happen earlier.
      file.Close()
      Return Deserialize(xml)
    Finally
      If file IsNot Nothing Then file.Dispose()
      If streamReader IsNot Nothing Then streamReader.Dispose()
    End Try
  End Function

End Class
