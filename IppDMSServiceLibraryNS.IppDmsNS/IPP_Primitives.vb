Imports System.CodeDom.Compiler
Imports System.ComponentModel
Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Xml.Serialization

#Region "Primitives"
''' <summary>
''' Hemisphere. It adds no members to IPE_Sphere. Its documents differ from a sphere's by the
''' root element name, which XmlRoot takes from the class name.
''' </summary>
<Serializable(),
 GeneratedCode("System.Xml", "4.7.3056.0"),
 DesignerCategory("code"),
 XmlType([Namespace]:="http://www.inspection-plusplus.org"),
 XmlRoot([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=False)>
Public Class IPE_HemiSphere
    Inherits IPE_Sphere

    ''' <summary>
    ''' One serializer per class, built on first use and then reused, because building an
    ''' XmlSerializer is costly. Each class keeps its own so that it writes and expects its own
    ''' root element name.
    ''' </summary>
    Private Shared sSerializer As XmlSerializer

    ''' <summary>
    ''' XmlSerializer needs a public parameterless constructor to create instances when reading.
    ''' </summary>
    Public Sub New()
    End Sub

    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                ' Built for this exact type, so the root element is IPE_HemiSphere in the
                ' inspection-plusplus namespace. This is also why the CType in Deserialize
                ' holds.
                sSerializer = New XmlSerializer(GetType(IPE_HemiSphere))
            End If
            Return sSerializer
        End Get
    End Property

#Region "XML Serialization"
#Region "Serialize"
    ''' <summary>
    ''' Serializes current IPE_HemiSphere object into an XML document
    ''' </summary>
    ''' <returns>string XML value</returns>
    Public Overridable Overloads Function Serialize(ByVal encoding As System.Text.Encoding) As String
        Dim xml As String = Nothing
        Dim sr As StreamReader = Nothing
        Dim stm As MemoryStream = Nothing
        Try
            stm = New MemoryStream()
            ' Apart from the encoding, the writer settings keep their defaults: no
            ' indentation, and an XML declaration that names the chosen encoding.
            Dim xtwSettings As XmlWriterSettings = New XmlWriterSettings
            xtwSettings.Encoding = encoding
            ' The writer produces bytes in the chosen encoding into the memory stream. These
            ' bytes are then decoded again into the returned string.
            Dim xtw As XmlWriter = XmlWriter.Create(stm, xtwSettings)
            Serializer.Serialize(xtw, Me)
            ' The stream position sits at the end of the written bytes. Without this rewind,
            ' ReadToEnd would return an empty string.
            stm.Seek(0, SeekOrigin.Begin)
            ' This reader detects a byte order mark if one is present. Bytes without one are
            ' decoded with the chosen encoding.
            sr = New StreamReader(stm, encoding)
            xml = sr.ReadToEnd()
        Finally
            ' Disposing the reader also closes the memory stream. The second Dispose then does
            ' nothing more.
            If sr IsNot Nothing Then sr.Dispose()
            If stm IsNot Nothing Then stm.Dispose()
        End Try

        Return xml
    End Function

    ''' <summary>
    ''' Serializes current IPE_HemiSphere object into an XML document
    ''' </summary>
    ''' <returns>string XML value</returns>
    Public Overridable Overloads Function Serialize() As String
        ' Defaults to UTF-8, so the declaration names utf-8.
        Return Me.Serialize(System.Text.Encoding.UTF8)
    End Function
#End Region

#Region "Deserialize"
    ''' <summary>
    ''' Deserializes workflow markup into an IPE_HemiSphere object
    ''' </summary>
    ''' <param name="exception">If an exception occurs during serialization, an exception will be 
    ''' emitted into this parameter</param>
    ''' <returns>IPE_HemiSphere object</returns>
    Public Overloads Shared Function Deserialize(ByVal xml As String, ByRef obj As IPE_HemiSphere, ByRef exception As Exception) As Boolean
        ' Both outputs are cleared first. On failure the caller gets Nothing, never a value
        ' left from an earlier call.
        exception = Nothing
        ' obj stays Nothing unless parsing finishes.
        obj = Nothing
        Try
            obj = Deserialize(xml)
            Return True
        Catch ex As Exception
            ' Every exception ends here and the method returns False. This covers a Nothing
            ' string, malformed XML, and a root element of another type.
            exception = ex
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Deserializes workflow markup into an IPE_HemiSphere object
    ''' </summary>
    ''' <returns>IPE_HemiSphere object</returns>
    Public Overloads Shared Function Deserialize(ByVal xml As String, ByRef obj As IPE_HemiSphere) As Boolean
        ' The cause of a failure is discarded. Callers that need it use the overload with the
        ' exception parameter.
        Dim exception As Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    ''' <summary>
    ''' Deserializes workflow markup into an IPE_HemiSphere object
    ''' </summary>
    ''' <returns>IPE_HemiSphere object</returns>
    Public Overloads Shared Function Deserialize(ByVal xml As String) As IPE_HemiSphere
        Dim sr As StringReader = Nothing
        Try
            ' A Nothing xml throws here, before any parsing starts.
            sr = New StringReader(xml)
            ' XmlSerializer wraps parse errors in InvalidOperationException. An empty string
            ' or a different root element also fails here.
            Dim obj As IPE_HemiSphere = CType(Serializer.Deserialize(XmlReader.Create(sr)), IPE_HemiSphere)
            Return obj
        Finally
            ' The reader is released whether parsing succeeded or threw.
            If sr IsNot Nothing Then sr.Dispose()
        End Try
    End Function
#End Region

#Region "Save Methods"
    ''' <summary>
    ''' Serializes and saves the current IPE_HemiSphere object into a file
    ''' </summary>
    ''' <param name="fileName">The full path of the file to create</param>
    ''' <param name="exception">If an exception occurs during serialization, an exception will be 
    ''' emitted into this parameter</param>
    ''' <returns>true if success, false if failed</returns>
    Public Overridable Overloads Function SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As Exception) As Boolean
        ' This is cleared first, so it is Nothing whenever the method returns True.
        exception = Nothing

        Try
            ' Any failure from serializing, opening or writing the file is caught below.
            SaveToFile(fileName, encoding)
            Return True
        Catch ex As Exception
            ' The file may already be created or truncated when the failure comes from the
            ' write step.
            exception = ex
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Serializes and saves the current IPE_HemiSphere object into a file
    ''' </summary>
    ''' <param name="fileName">The full path of the file to create</param>
    ''' <param name="exception">If an exception occurs during serialization, an exception will be 
    ''' emitted into this parameter</param>
    ''' <returns>true if success, false if failed</returns>
    Public Overridable Overloads Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
        ' Defaults to UTF-8 for the serialized text.
        Return SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function

    ''' <summary>
    ''' Serializes and saves the current IPE_HemiSphere object into a file
    ''' </summary>
    ''' <param name="fileName">The full path of the file to create</param>
    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String)
        ' Failures propagate to the caller. Use a Boolean overload to get False instead.
        SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub

    ''' <summary>
    ''' Serializes and saves the current IPE_HemiSphere object into a file
    ''' </summary>
    ''' <param name="fileName">The full path of the file to create</param>
    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
        Dim sw As StreamWriter = Nothing
        Try
            ' The object is serialized before the file is opened. A failure here therefore
            ' leaves any existing file untouched.
            Dim s As String = Serialize(encoding)
            ' Append False means an existing file is overwritten and a missing one is created.
            ' The directory must already exist.
            sw = New StreamWriter(fileName, False, encoding)
            ' WriteLine ends the file with a line break after the document.
            sw.WriteLine(s)
            sw.Close()
        Finally
            ' This runs when WriteLine throws too, so the file handle is released. After a
            ' normal Close it does nothing more.
            If sw IsNot Nothing Then sw.Dispose()
        End Try
    End Sub
#End Region

#Region "Load Methods"
    ''' <summary>
    ''' Deserializes an xml file into an IPE_HemiSphere object
    ''' </summary>
    ''' <param name="fileName">The full path of the XML file to deserialize</param>
    ''' <param name="obj">Output IPE_HemiSphere object</param>
    ''' <param name="exception">output Exception value if deserialize failed</param>
    ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
    Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As IPE_HemiSphere, ByRef exception As Exception) As Boolean
        ' Both outputs are cleared first, so on False obj is Nothing.
        exception = Nothing
        obj = Nothing
        Try
            obj = LoadFromFile(fileName, encoding)
            Return True
        Catch ex As Exception
            ' This covers a missing file, denied access, decoding problems and invalid XML
            ' alike.
            exception = ex
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Deserializes an xml file into an IPE_HemiSphere object
    ''' </summary>
    ''' <param name="fileName">The full path of the XML file to deserialize</param>
    ''' <param name="obj">Output IPE_HemiSphere object</param>
    ''' <param name="exception">output Exception value if deserialize failed</param>
    ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
    Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As IPE_HemiSphere, ByRef exception As Exception) As Boolean
        ' Defaults to UTF-8 when the file has no byte order mark.
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    ''' <summary>
    ''' Deserializes an xml file into an IPE_HemiSphere object
    ''' </summary>
    ''' <param name="fileName">The full path of the XML file to deserialize</param>
    ''' <param name="obj">Output IPE_HemiSphere object</param>
    ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
    Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As IPE_HemiSphere) As Boolean
        ' The cause of a failure is discarded here.
        Dim exception As Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    ''' <summary>
    ''' Deserializes an xml file into an IPE_HemiSphere object
    ''' </summary>
    ''' <param name="fileName">The full path of the XML file to deserialize</param>
    ''' <returns>IPE_HemiSphere object</returns>
    Public Overloads Shared Function LoadFromFile(ByVal fileName As String) As IPE_HemiSphere
        ' Failures propagate. A missing file throws FileNotFoundException.
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Deserializes an xml file into an IPE_HemiSphere object
    ''' </summary>
    ''' <param name="fileName">The full path of the XML file to deserialize</param>
    ''' <returns>IPE_HemiSphere object</returns>
    Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As IPE_HemiSphere
        Dim fs As FileStream = Nothing
        Dim sr As StreamReader = Nothing
        Try
            ' FileMode.Open never creates a file, and read-only access suffices for loading.
            fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            ' A byte order mark in the file takes precedence over the encoding argument.
            sr = New StreamReader(fs, encoding)
            Dim xml As String = sr.ReadToEnd()
            ' Both readers are closed before parsing, so the file is not held open while the
            ' XML is deserialized.
            sr.Close()
            fs.Close()

            ' Parse errors propagate from Deserialize.
            Return Deserialize(xml)
        Finally
            ' This covers failures before the Close calls. Disposing an already closed stream
            ' does nothing more.
            If fs IsNot Nothing Then fs.Dispose()
            If sr IsNot Nothing Then sr.Dispose()
        End Try
    End Function
#End Region
#End Region
End Class

''' <summary>
''' Cone with an angle and a length. XmlInclude lets the IPE_Cone serializer write and read
''' IPE_TruncatedCone instances. Such an instance appears under an IPE_Cone root with an
''' xsi:type attribute naming the derived type.
''' </summary>
<Serializable(),
 XmlInclude(GetType(IPE_TruncatedCone)),
 GeneratedCode("System.Xml", "4.7.3056.0"),
 DesignerCategory("code"),
 XmlType([Namespace]:="http://www.inspection-plusplus.org"),
 XmlRoot([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=False)>
Public Class IPE_Cone
    Inherits IPE_Prismatic

    <EditorBrowsable(EditorBrowsableState.Never)>
    Private angleField As Double

    <EditorBrowsable(EditorBrowsableState.Never)>
    Private lengthField As Double

    Private Shared sSerializer As XmlSerializer

    Public Sub New()
    End Sub

    ''' <summary>
    ''' The serializer always writes this element. A document that lacks it leaves the value at
    ''' 0, the same as a written 0.
    ''' </summary>
    Public Property Angle() As Double
        Get
            Return Me.angleField
        End Get
        Set(ByVal value As Double)
            Me.angleField = value
        End Set
    End Property

    ''' <summary>
    ''' This is separate from IPE_Bolt.Length. The two classes share no base member for it.
    ''' </summary>
    Public Property Length() As Double
        Get
            Return Me.lengthField
        End Get
        Set(ByVal value As Double)
            Me.lengthField = value
        End Set
    End Property

    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                ' Built for IPE_Cone, so with XmlInclude it also covers IPE_TruncatedCone
                ' instances.
                sSerializer = New XmlSerializer(GetType(IPE_Cone))
            End If
            Return sSerializer
        End Get
    End Property

#Region "XML Serialization"
#Region "Serialize"
    ''' <summary>
    ''' Serializes current IPE_Cone object into an XML document
    ''' </summary>
    ''' <returns>string XML value</returns>
    Public Overridable Overloads Function Serialize(ByVal encoding As System.Text.Encoding) As String
        ' Same steps as IPE_HemiSphere.Serialize, using the IPE_Cone serializer.
        Dim xml As String = Nothing
        Dim sr As StreamReader = Nothing
        Dim stm As MemoryStream = Nothing
        Try
            stm = New MemoryStream()
            Dim xtwSettings As XmlWriterSettings = New XmlWriterSettings
            xtwSettings.Encoding = encoding
            Dim xtw As XmlWriter = XmlWriter.Create(stm, xtwSettings)
            Serializer.Serialize(xtw, Me)
            stm.Seek(0, SeekOrigin.Begin)
            sr = New StreamReader(stm, encoding)
            xml = sr.ReadToEnd()
        Finally
            If sr IsNot Nothing Then sr.Dispose()
            If stm IsNot Nothing Then stm.Dispose()
        End Try

        Return xml
    End Function

    ''' <summary>
    ''' Serializes current IPE_Cone object into an XML document
    ''' </summary>
    ''' <returns>string XML value</returns>
    Public Overridable Overloads Function Serialize() As String
        Return Me.Serialize(System.Text.Encoding.UTF8)
    End Function
#End Region

#Region "Deserialize"
    ''' <summary>
    ''' Deserializes workflow markup into an IPE_Cone object
    ''' </summary>
    ''' <param name="exception">If an exception occurs during serialization, an exception will be 
    ''' emitted into this parameter</param>
    ''' <returns>IPE_Cone object</returns>
    Public Overloads Shared Function Deserialize(ByVal xml As String, ByRef obj As IPE_Cone, ByRef exception As Exception) As Boolean
        ' Both outputs are cleared first, so on False obj is Nothing.
        exception = Nothing
        obj = Nothing
        Try
            ' Any failure, including a root element of another type, makes this return False.
            obj = Deserialize(xml)
            Return True
        Catch ex As Exception
            exception = ex
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Deserializes workflow markup into an IPE_Cone object
    ''' </summary>
    ''' <returns>IPE_Cone object</returns>
    Public Overloads Shared Function Deserialize(ByVal xml As String, ByRef obj As IPE_Cone) As Boolean
        Dim exception As Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    ''' <summary>
    ''' Deserializes workflow markup into an IPE_Cone object
    ''' </summary>
    ''' <returns>IPE_Cone object</returns>
    Public Overloads Shared Function Deserialize(ByVal xml As String) As IPE_Cone
        Dim sr As StringReader = Nothing
        Try
            ' A Nothing xml throws here.
            sr = New StringReader(xml)
            ' A document with an IPE_Cone root and xsi:type of IPE_TruncatedCone yields an
            ' IPE_TruncatedCone here. The cast holds because it derives from IPE_Cone. A
            ' document whose root is IPE_TruncatedCone is rejected by this serializer.
            Dim obj As IPE_Cone = CType(Serializer.Deserialize(XmlReader.Create(sr)), IPE_Cone)
            Return obj
        Finally
            If sr IsNot Nothing Then sr.Dispose()
        End Try
    End Function
#End Region

#Region "Save Methods"
    ''' <summary>
    ''' Serializes and saves the current IPE_Cone object into a file
    ''' </summary>
    ''' <param name="fileName">The full path of the file to create</param>
    ''' <param name="exception">If an exception occurs during serialization, an exception will be 
    ''' emitted into this parameter</param>
    ''' <returns>true if success, false if failed</returns>
    Public Overridable Overloads Function SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As Exception) As Boolean
        ' This is Nothing whenever the method returns True.
        exception = Nothing

        Try
            SaveToFile(fileName, encoding)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Serializes and saves the current IPE_Cone object into a file
    ''' </summary>
    ''' <param name="fileName">The full path of the file to create</param>
    ''' <param name="exception">If an exception occurs during serialization, an exception will be 
    ''' emitted into this parameter</param>
    ''' <returns>true if success, false if failed</returns>
    Public Overridable Overloads Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
        Return SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function

    ''' <summary>
    ''' Serializes and saves the current IPE_Cone object into a file
    ''' </summary>
    ''' <param name="fileName">The full path of the file to create</param>
    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String)
        SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub

    ''' <summary>
    ''' Serializes and saves the current IPE_Cone object into a file
    ''' </summary>
    ''' <param name="fileName">The full path of the file to create</param>
    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
        Dim sw As StreamWriter = Nothing
        Try
            ' The object is serialized before the file is opened, so a failure leaves any
            ' existing file untouched.
            Dim s As String = Serialize(encoding)
            ' An existing file is overwritten. A missing one is created, but its directory
            ' must exist.
            sw = New StreamWriter(fileName, False, encoding)
            sw.WriteLine(s)
            sw.Close()
        Finally
            If sw IsNot Nothing Then sw.Dispose()
        End Try
    End Sub
#End Region

#Region "Load Methods"
    ''' <summary>
    ''' Deserializes an xml file into an IPE_Cone object
    ''' </summary>
    ''' <param name="fileName">The full path of the XML file to deserialize</param>
    ''' <param name="obj">Output IPE_Cone object</param>
    ''' <param name="exception">output Exception value if deserialize failed</param>
    ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
    Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As IPE_Cone, ByRef exception As Exception) As Boolean
        ' Both outputs are cleared first, so on False obj is Nothing.
        exception = Nothing
        obj = Nothing
        Try
            obj = LoadFromFile(fileName, encoding)
            Return True
        Catch ex As Exception
            exception = ex
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Deserializes an xml file into an IPE_Cone object
    ''' </summary>
    ''' <param name="fileName">The full path of the XML file to deserialize</param>
    ''' <param name="obj">Output IPE_Cone object</param>
    ''' <param name="exception">output Exception value if deserialize failed</param>
    ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
    Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As IPE_Cone, ByRef exception As Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    ''' <summary>
    ''' Deserializes an xml file into an IPE_Cone object
    ''' </summary>
    ''' <param name="fileName">The full path of the XML file to deserialize</param>
    ''' <param name="obj">Output IPE_Cone object</param>
    ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
    Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As IPE_Cone) As Boolean
        Dim exception As Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    ''' <summary>
    ''' Deserializes an xml file into an IPE_Cone object
    ''' </summary>
    ''' <param name="fileName">The full path of the XML file to deserialize</param>
    ''' <returns>IPE_Cone object</returns>
    Public Overloads Shared Function LoadFromFile(ByVal fileName As String) As IPE_Cone
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Deserializes an xml file into an IPE_Cone object
    ''' </summary>
    ''' <param name="fileName">The full path of the XML file to deserialize</param>
    ''' <returns>IPE_Cone object</returns>
    Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As IPE_Cone
        Dim fs As FileStream = Nothing
        Dim sr As StreamReader = Nothing
        Try
            ' Throws FileNotFoundException when the file is absent.
            fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            ' A byte order mark overrides the encoding argument.
            sr = New StreamReader(fs, encoding)
            Dim xml As String = sr.ReadToEnd()
            ' Closed before parsing, so the file is free during deserialization.
            sr.Close()
            fs.Close()

            Return Deserialize(xml)
        Finally
            ' Covers failures before the Close calls. A repeated Dispose does nothing more.
            If fs IsNot Nothing Then fs.Dispose()
            If sr IsNot Nothing Then sr.Dispose()
        End Try
    End Function
#End Region
#End Region
End Class

''' <summary>
''' Cone with an added effective length. It inherits Angle and Length from IPE_Cone. Standalone
''' documents use an IPE_TruncatedCone root.
''' </summary>
<Serializable(),
 GeneratedCode("System.Xml", "4.7.3056.0"),
 DesignerCategory("code"),
 XmlType([Namespace]:="http://www.inspection-plusplus.org"),
 XmlRoot([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=False)>
Public Class IPE_TruncatedCone
    Inherits IPE_Cone

    <EditorBrowsable(EditorBrowsableState.Never)>
    Private effectiveLengthField As Double

    Private Shared sSerializer As XmlSerializer

    Public Sub New()
    End Sub

    ''' <summary>
    ''' The serializer always writes this element. A missing element leaves 0.
    ''' </summary>
    Public Property EffectiveLength() As Double
        Get
            Return Me.effectiveLengthField
        End Get
        Set(ByVal value As Double)
            Me.effectiveLengthField = value
        End Set
    End Property

    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                ' A separate serializer, so that Serialize here writes an IPE_TruncatedCone
                ' root.
                sSerializer = New XmlSerializer(GetType(IPE_TruncatedCone))
            End If
            Return sSerializer
        End Get
    End Property

#Region "XML Serialization"
#Region "Serialize"
    ''' <summary>
    ''' Serializes current IPE_TruncatedCone object into an XML document
    ''' </summary>
    ''' <returns>string XML value</returns>
    Public Overridable Overloads Function Serialize(ByVal encoding As System.Text.Encoding) As String
        ' This is declared Overloads, not Overrides, so it hides IPE_Cone.Serialize rather
        ' than replacing it. Which one runs follows the declared type of the reference.
        ' Through an IPE_Cone reference, the IPE_Cone serializer writes this object under an
        ' IPE_Cone root, marked with xsi:type.
        Dim xml As String = Nothing
        Dim sr As StreamReader = Nothing
        Dim stm As MemoryStream = Nothing
        Try
            stm = New MemoryStream()
            Dim xtwSettings As XmlWriterSettings = New XmlWriterSettings
            xtwSettings.Encoding = encoding
            Dim xtw As XmlWriter = XmlWriter.Create(stm, xtwSettings)
            Serializer.Serialize(xtw, Me)
            stm.Seek(0, SeekOrigin.Begin)
            sr = New StreamReader(stm, encoding)
            xml = sr.ReadToEnd()
        Finally
            If sr IsNot Nothing Then sr.Dispose()
            If stm IsNot Nothing Then stm.Dispose()
        End Try

        Return xml
    End Function

    ''' <summary>
    ''' Serializes current IPE_TruncatedCone object into an XML document
    ''' </summary>
    ''' <returns>string XML value</returns>
    Public Overridable Overloads Function Serialize() As String
        Return Me.Serialize(System.Text.Encoding.UTF8)
    End Function
#End Region

#Region "Deserialize"
    ''' <summary>
    ''' Deserializes workflow markup into an IPE_TruncatedCone object
    ''' </summary>
    ''' <param name="exception">If an exception occurs during serialization, an exception will be 
    ''' emitted into this parameter</param>
    ''' <returns>IPE_TruncatedCone object</returns>
    Public Overloads Shared Function Deserialize(ByVal xml As String, ByRef obj As IPE_TruncatedCone, ByRef exception As Exception) As Boolean
        ' Both outputs are cleared first, so on False obj is Nothing.
        exception = Nothing
        obj = Nothing
        Try
            obj = Deserialize(xml)
            Return True
        Catch ex As Exception
            exception = ex
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Deserializes workflow markup into an IPE_TruncatedCone object
    ''' </summary>
    ''' <returns>IPE_TruncatedCone object</returns>
    Public Overloads Shared Function Deserialize(ByVal xml As String, ByRef obj As IPE_TruncatedCone) As Boolean
        Dim exception As Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    ''' <summary>
    ''' Deserializes workflow markup into an IPE_TruncatedCone object
    ''' </summary>
    ''' <returns>IPE_TruncatedCone object</returns>
    Public Overloads Shared Function Deserialize(ByVal xml As String) As IPE_TruncatedCone
        ' This Shared method hides IPE_Cone.Deserialize. The class named in the call decides
        ' which root element is accepted.
        Dim sr As StringReader = Nothing
        Try
            ' A Nothing xml throws here.
            sr = New StringReader(xml)
            Dim obj As IPE_TruncatedCone = CType(Serializer.Deserialize(XmlReader.Create(sr)), IPE_TruncatedCone)
            Return obj
        Finally
            If sr IsNot Nothing Then sr.Dispose()
        End Try
    End Function
#End Region

#Region "Save Methods"
    ''' <summary>
    ''' Serializes and saves the current IPE_TruncatedCone object into a file
    ''' </summary>
    ''' <param name="fileName">The full path of the file to create</param>
    ''' <param name="exception">If an exception occurs during serialization, an exception will be 
    ''' emitted into this parameter</param>
    ''' <returns>true if success, false if failed</returns>
    Public Overridable Overloads Function SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As Exception) As Boolean
        exception = Nothing

        Try
            SaveToFile(fileName, encoding)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Serializes and saves the current IPE_TruncatedCone object into a file
    ''' </summary>
    ''' <param name="fileName">The full path of the file to create</param>
    ''' <param name="exception">If an exception occurs during serialization, an exception will be 
    ''' emitted into this parameter</param>
    ''' <returns>true if success, false if failed</returns>
    Public Overridable Overloads Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
        Return SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function

    ''' <summary>
    ''' Serializes and saves the current IPE_TruncatedCone object into a file
    ''' </summary>
    ''' <param name="fileName">The full path of the file to create</param>
    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String)
        SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub

    ''' <summary>
    ''' Serializes and saves the current IPE_TruncatedCone object into a file
    ''' </summary>
    ''' <param name="fileName">The full path of the file to create</param>
    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
        Dim sw As StreamWriter = Nothing
        Try
            ' This resolves to the Serialize declared in this class, so the file gets an
            ' IPE_TruncatedCone root.
            Dim s As String = Serialize(encoding)
            ' An existing file is overwritten. Its directory must exist.
            sw = New StreamWriter(fileName, False, encoding)
            sw.WriteLine(s)
            sw.Close()
        Finally
            If sw IsNot Nothing Then sw.Dispose()
        End Try
    End Sub
#End Region

#Region "Load Methods"
    ''' <summary>
    ''' Deserializes an xml file into an IPE_TruncatedCone object
    ''' </summary>
    ''' <param name="fileName">The full path of the XML file to deserialize</param>
    ''' <param name="obj">Output IPE_TruncatedCone object</param>
    ''' <param name="exception">output Exception value if deserialize failed</param>
    ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
    Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As IPE_TruncatedCone, ByRef exception As Exception) As Boolean
        ' Both outputs are cleared first, so on False obj is Nothing.
        exception = Nothing
        obj = Nothing
        Try
            obj = LoadFromFile(fileName, encoding)
            Return True
        Catch ex As Exception
            exception = ex
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Deserializes an xml file into an IPE_TruncatedCone object
    ''' </summary>
    ''' <param name="fileName">The full path of the XML file to deserialize</param>
    ''' <param name="obj">Output IPE_TruncatedCone object</param>
    ''' <param name="exception">output Exception value if deserialize failed</param>
    ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
    Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As IPE_TruncatedCone, ByRef exception As Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    ''' <summary>
    ''' Deserializes an xml file into an IPE_TruncatedCone object
    ''' </summary>
    ''' <param name="fileName">The full path of the XML file to deserialize</param>
    ''' <param name="obj">Output IPE_TruncatedCone object</param>
    ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
    Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As IPE_TruncatedCone) As Boolean
        Dim exception As Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    ''' <summary>
    ''' Deserializes an xml file into an IPE_TruncatedCone object
    ''' </summary>
    ''' <param name="fileName">The full path of the XML file to deserialize</param>
    ''' <returns>IPE_TruncatedCone object</returns>
    Public Overloads Shared Function LoadFromFile(ByVal fileName As String) As IPE_TruncatedCone
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Deserializes an xml file into an IPE_TruncatedCone object
    ''' </summary>
    ''' <param name="fileName">The full path of the XML file to deserialize</param>
    ''' <returns>IPE_TruncatedCone object</returns>
    Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As IPE_TruncatedCone
        Dim fs As FileStream = Nothing
        Dim sr As StreamReader = Nothing
        Try
            ' Throws FileNotFoundException when the file is absent.
            fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            sr = New StreamReader(fs, encoding)
            Dim xml As String = sr.ReadToEnd()
            ' Closed before parsing.
            sr.Close()
            fs.Close()

            Return Deserialize(xml)
        Finally
            If fs IsNot Nothing Then fs.Dispose()
            If sr IsNot Nothing Then sr.Dispose()
        End Try
    End Function
#End Region
#End Region
End Class

''' <summary>
''' Bolt with a diameter and a length. XmlInclude lets the IPE_Bolt serializer write and read
''' IPE_ThreadedBolt instances. Such an instance appears under an IPE_Bolt root with an xsi:type
''' attribute.
''' </summary>
<Serializable(),
 XmlInclude(GetType(IPE_ThreadedBolt)),
 GeneratedCode("System.Xml", "4.7.3056.0"),
 DesignerCategory("code"),
 XmlType([Namespace]:="http://www.inspection-plusplus.org"),
 XmlRoot([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=False)>
Public Class IPE_Bolt
    Inherits IPE_Prismatic

    <EditorBrowsable(EditorBrowsableState.Never)>
    Private diameterField As Double

    <EditorBrowsable(EditorBrowsableState.Never)>
    Private lengthField As Double

    Private Shared sSerializer As XmlSerializer

    Public Sub New()
    End Sub

    ''' <summary>
    ''' The serializer always writes this element. A missing element leaves 0, the same as a
    ''' written 0.
    ''' </summary>
    Public Property Diameter() As Double
        Get
            Return Me.diameterField
        End Get
        Set(ByVal value As Double)
            Me.diameterField = value
        End Set
    End Property

    ''' <summary>
    ''' This is separate from IPE_Cone.Length.
    ''' </summary>
    Public Property Length() As Double
        Get
            Return Me.lengthField
        End Get
        Set(ByVal value As Double)
            Me.lengthField = value
        End Set
    End Property

    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                ' Built for IPE_Bolt, so with XmlInclude it also covers IPE_ThreadedBolt
                ' instances.
                sSerializer = New XmlSerializer(GetType(IPE_Bolt))
            End If
            Return sSerializer
        End Get
    End Property

#Region "XML Serialization"
#Region "Serialize"
    ''' <summary>
    ''' Serializes current IPE_Bolt object into an XML document
    ''' </summary>
    ''' <returns>string XML value</returns>
    Public Overridable Overloads Function Serialize(ByVal encoding As System.Text.Encoding) As String
        ' Same steps as IPE_HemiSphere.Serialize, using the IPE_Bolt serializer.
        Dim xml As String = Nothing
        Dim sr As StreamReader = Nothing
        Dim stm As MemoryStream = Nothing
        Try
            stm = New MemoryStream()
            Dim xtwSettings As XmlWriterSettings = New XmlWriterSettings
            xtwSettings.Encoding = encoding
            Dim xtw As XmlWriter = XmlWriter.Create(stm, xtwSettings)
            Serializer.Serialize(xtw, Me)
            stm.Seek(0, SeekOrigin.Begin)
            sr = New StreamReader(stm, encoding)
            xml = sr.ReadToEnd()
        Finally
            If sr IsNot Nothing Then sr.Dispose()
            If stm IsNot Nothing Then stm.Dispose()
        End Try

        Return xml
    End Function

    ''' <summary>
    ''' Serializes current IPE_Bolt object into an XML document
    ''' </summary>
    ''' <returns>string XML value</returns>
    Public Overridable Overloads Function Serialize() As String
        Return Me.Serialize(System.Text.Encoding.UTF8)
    End Function
#End Region

#Region "Deserialize"
    ''' <summary>
    ''' Deserializes workflow markup into an IPE_Bolt object
    ''' </summary>
    ''' <param name="exception">If an exception occurs during serialization, an exception will be 
    ''' emitted into this parameter</param>
    ''' <returns>IPE_Bolt object</returns>
    Public Overloads Shared Function Deserialize(ByVal xml As String, ByRef obj As IPE_Bolt, ByRef exception As Exception) As Boolean
        ' Both outputs are cleared first, so on False obj is Nothing.
        exception = Nothing
        obj = Nothing
        Try
            obj = Deserialize(xml)
            Return True
        Catch ex As Exception
            exception = ex
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Deserializes workflow markup into an IPE_Bolt object
    ''' </summary>
    ''' <returns>IPE_Bolt object</returns>
    Public Overloads Shared Function Deserialize(ByVal xml As String, ByRef obj As IPE_Bolt) As Boolean
        Dim exception As Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    ''' <summary>
    ''' Deserializes workflow markup into an IPE_Bolt object
    ''' </summary>
    ''' <returns>IPE_Bolt object</returns>
    Public Overloads Shared Function Deserialize(ByVal xml As String) As IPE_Bolt
        Dim sr As StringReader = Nothing
        Try
            ' A Nothing xml throws here.
            sr = New StringReader(xml)
            ' A document with an IPE_Bolt root and xsi:type of IPE_ThreadedBolt yields an
            ' IPE_ThreadedBolt here. A document whose root is IPE_ThreadedBolt is rejected by
            ' this serializer.
            Dim obj As IPE_Bolt = CType(Serializer.Deserialize(XmlReader.Create(sr)), IPE_Bolt)
            Return obj
        Finally
            If sr IsNot Nothing Then sr.Dispose()
        End Try
    End Function
#End Region

#Region "Save Methods"
    ''' <summary>
    ''' Serializes and saves the current IPE_Bolt object into a file
    ''' </summary>
    ''' <param name="fileName">The full path of the file to create</param>
    ''' <param name="exception">If an exception occurs during serialization, an exception will be 
    ''' emitted into this parameter</param>
    ''' <returns>true if success, false if failed</returns>
    Public Overridable Overloads Function SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As Exception) As Boolean
        exception = Nothing

        Try
            SaveToFile(fileName, encoding)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Serializes and saves the current IPE_Bolt object into a file
    ''' </summary>
    ''' <param name="fileName">The full path of the file to create</param>
    ''' <param name="exception">If an exception occurs during serialization, an exception will be 
    ''' emitted into this parameter</param>
    ''' <returns>true if success, false if failed</returns>
    Public Overridable Overloads Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
        Return SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function

    ''' <summary>
    ''' Serializes and saves the current IPE_Bolt object into a file
    ''' </summary>
    ''' <param name="fileName">The full path of the file to create</param>
    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String)
        SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub

    ''' <summary>
    ''' Serializes and saves the current IPE_Bolt object into a file
    ''' </summary>
    ''' <param name="fileName">The full path of the file to create</param>
    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
        Dim sw As StreamWriter = Nothing
        Try
            ' The object is serialized before the file is opened, so a failure leaves any
            ' existing file untouched.
            Dim s As String = Serialize(encoding)
            ' An existing file is overwritten. Its directory must exist.
            sw = New StreamWriter(fileName, False, encoding)
            sw.WriteLine(s)
            sw.Close()
        Finally
            If sw IsNot Nothing Then sw.Dispose()
        End Try
    End Sub
#End Region

#Region "Load Methods"
    ''' <summary>
    ''' Deserializes an xml file into an IPE_Bolt object
    ''' </summary>
    ''' <param name="fileName">The full path of the XML file to deserialize</param>
    ''' <param name="obj">Output IPE_Bolt object</param>
    ''' <param name="exception">output Exception value if deserialize failed</param>
    ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
    Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As IPE_Bolt, ByRef exception As Exception) As Boolean
        ' Both outputs are cleared first, so on False obj is Nothing.
        exception = Nothing
        obj = Nothing
        Try
            obj = LoadFromFile(fileName, encoding)
            Return True
        Catch ex As Exception
            exception = ex
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Deserializes an xml file into an IPE_Bolt object
    ''' </summary>
    ''' <param name="fileName">The full path of the XML file to deserialize</param>
    ''' <param name="obj">Output IPE_Bolt object</param>
    ''' <param name="exception">output Exception value if deserialize failed</param>
    ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
    Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As IPE_Bolt, ByRef exception As Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    ''' <summary>
    ''' Deserializes an xml file into an IPE_Bolt object
    ''' </summary>
    ''' <param name="fileName">The full path of the XML file to deserialize</param>
    ''' <param name="obj">Output IPE_Bolt object</param>
    ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
    Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As IPE_Bolt) As Boolean
        Dim exception As Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    ''' <summary>
    ''' Deserializes an xml file into an IPE_Bolt object
    ''' </summary>
    ''' <param name="fileName">The full path of the XML file to deserialize</param>
    ''' <returns>IPE_Bolt object</returns>
    Public Overloads Shared Function LoadFromFile(ByVal fileName As String) As IPE_Bolt
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Deserializes an xml file into an IPE_Bolt object
    ''' </summary>
    ''' <param name="fileName">The full path of the XML file to deserialize</param>
    ''' <returns>IPE_Bolt object</returns>
    Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As IPE_Bolt
        Dim fs As FileStream = Nothing
        Dim sr As StreamReader = Nothing
        Try
            ' Throws FileNotFoundException when the file is absent.
            fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            sr = New StreamReader(fs, encoding)
            Dim xml As String = sr.ReadToEnd()
            ' Closed before parsing.
            sr.Close()
            fs.Close()

            Return Deserialize(xml)
        Finally
            If fs IsNot Nothing Then fs.Dispose()
            If sr IsNot Nothing Then sr.Dispose()
        End Try
    End Function
#End Region
#End Region
End Class

''' <summary>
''' Bolt with a thread and a standard conformity. It inherits Diameter and Length from IPE_Bolt.
''' Standalone documents use an IPE_ThreadedBolt root.
''' </summary>
<Serializable(),
 GeneratedCode("System.Xml", "4.7.3056.0"),
 DesignerCategory("code"),
 XmlType([Namespace]:="http://www.inspection-plusplus.org"),
 XmlRoot([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=False)>
Public Class IPE_ThreadedBolt
    Inherits IPE_Bolt

    <EditorBrowsable(EditorBrowsableState.Never)>
    Private standardConformityField As String

    <EditorBrowsable(EditorBrowsableState.Never)>
    Private threadField As String

    Private Shared sSerializer As XmlSerializer

    Public Sub New()
    End Sub

    ''' <summary>
    ''' A Nothing value is not written. A document without the element leaves Nothing, while an
    ''' empty element gives an empty string.
    ''' </summary>
    Public Property StandardConformity() As String
        Get
            Return Me.standardConformityField
        End Get
        Set(ByVal value As String)
            Me.standardConformityField = value
        End Set
    End Property

    ''' <summary>
    ''' A Nothing value is not written, and a missing element leaves Nothing.
    ''' </summary>
    Public Property Thread() As String
        Get
            Return Me.threadField
        End Get
        Set(ByVal value As String)
            Me.threadField = value
        End Set
    End Property

    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                ' A separate serializer, so that Serialize here writes an IPE_ThreadedBolt
                ' root.
                sSerializer = New XmlSerializer(GetType(IPE_ThreadedBolt))
            End If
            Return sSerializer
        End Get
    End Property

#Region "XML Serialization"
#Region "Serialize"
    ''' <summary>
    ''' Serializes current IPE_ThreadedBolt object into an XML document
    ''' </summary>
    ''' <returns>string XML value</returns>
    Public Overridable Overloads Function Serialize(ByVal encoding As System.Text.Encoding) As String
        ' This is declared Overloads, not Overrides, so it hides IPE_Bolt.Serialize. Through
        ' an IPE_Bolt reference, the IPE_Bolt serializer writes this object under an IPE_Bolt
        ' root, marked with xsi:type.
        Dim xml As String = Nothing
        Dim sr As StreamReader = Nothing
        Dim stm As MemoryStream = Nothing
        Try
            stm = New MemoryStream()
            Dim xtwSettings As XmlWriterSettings = New XmlWriterSettings
            xtwSettings.Encoding = encoding
            Dim xtw As XmlWriter = XmlWriter.Create(stm, xtwSettings)
            Serializer.Serialize(xtw, Me)
            stm.Seek(0, SeekOrigin.Begin)
            sr = New StreamReader(stm, encoding)
            xml = sr.ReadToEnd()
        Finally
            If sr IsNot Nothing Then sr.Dispose()
            If stm IsNot Nothing Then stm.Dispose()
        End Try

        Return xml
    End Function

    ''' <summary>
    ''' Serializes current IPE_ThreadedBolt object into an XML document
    ''' </summary>
    ''' <returns>string XML value</returns>
    Public Overridable Overloads Function Serialize() As String
        Return Me.Serialize(System.Text.Encoding.UTF8)
    End Function
#End Region

#Region "Deserialize"
    ''' <summary>
    ''' Deserializes workflow markup into an IPE_ThreadedBolt object
    ''' </summary>
    ''' <param name="exception">If an exception occurs during serialization, an exception will be 
    ''' emitted into this parameter</param>
    ''' <returns>IPE_ThreadedBolt object</returns>
    Public Overloads Shared Function Deserialize(ByVal xml As String, ByRef obj As IPE_ThreadedBolt, ByRef exception As Exception) As Boolean
        ' Both outputs are cleared first, so on False obj is Nothing.
        exception = Nothing
        obj = Nothing
        Try
            obj = Deserialize(xml)
            Return True
        Catch ex As Exception
            exception = ex
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Deserializes workflow markup into an IPE_ThreadedBolt object
    ''' </summary>
    ''' <returns>IPE_ThreadedBolt object</returns>
    Public Overloads Shared Function Deserialize(ByVal xml As String, ByRef obj As IPE_ThreadedBolt) As Boolean
        Dim exception As Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    ''' <summary>
    ''' Deserializes workflow markup into an IPE_ThreadedBolt object
    ''' </summary>
    ''' <returns>IPE_ThreadedBolt object</returns>
    Public Overloads Shared Function Deserialize(ByVal xml As String) As IPE_ThreadedBolt
        ' This Shared method hides IPE_Bolt.Deserialize. The class named in the call decides
        ' which root element is accepted.
        Dim sr As StringReader = Nothing
        Try
            ' A Nothing xml throws here.
            sr = New StringReader(xml)
            Dim obj As IPE_ThreadedBolt = CType(Serializer.Deserialize(XmlReader.Create(sr)), IPE_ThreadedBolt)
            Return obj
        Finally
            If sr IsNot Nothing Then sr.Dispose()
        End Try
    End Function
#End Region

#Region "Save Methods"
    ''' <summary>
    ''' Serializes and saves the current IPE_ThreadedBolt object into a file
    ''' </summary>
    ''' <param name="fileName">The full path of the file to create</param>
    ''' <param name="exception">If an exception occurs during serialization, an exception will be 
    ''' emitted into this parameter</param>
    ''' <returns>true if success, false if failed</returns>
    Public Overridable Overloads Function SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As Exception) As Boolean
        exception = Nothing

        Try
            SaveToFile(fileName, encoding)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Serializes and saves the current IPE_ThreadedBolt object into a file
    ''' </summary>
    ''' <param name="fileName">The full path of the file to create</param>
    ''' <param name="exception">If an exception occurs during serialization, an exception will be 
    ''' emitted into this parameter</param>
    ''' <returns>true if success, false if failed</returns>
    Public Overridable Overloads Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
        Return SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function

    ''' <summary>
    ''' Serializes and saves the current IPE_ThreadedBolt object into a file
    ''' </summary>
    ''' <param name="fileName">The full path of the file to create</param>
    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String)
        SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub

    ''' <summary>
    ''' Serializes and saves the current IPE_ThreadedBolt object into a file
    ''' </summary>
    ''' <param name="fileName">The full path of the file to create</param>
    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
        Dim sw As StreamWriter = Nothing
        Try
            ' This resolves to the Serialize declared in this class, so the file gets an
            ' IPE_ThreadedBolt root.
            Dim s As String = Serialize(encoding)
            ' An existing file is overwritten. Its directory must exist.
            sw = New StreamWriter(fileName, False, encoding)
            sw.WriteLine(s)
            sw.Close()
        Finally
            If sw IsNot Nothing Then sw.Dispose()
        End Try
    End Sub
#End Region

#Region "Load Methods"
    ''' <summary>
    ''' Deserializes an xml file into an IPE_ThreadedBolt object
    ''' </summary>
    ''' <param name="fileName">The full path of the XML file to deserialize</param>
    ''' <param name="obj">Output IPE_ThreadedBolt object</param>
    ''' <param name="exception">output Exception value if deserialize failed</param>
    ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
    Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As IPE_ThreadedBolt, ByRef exception As Exception) As Boolean
        ' Both outputs are cleared first, so on False obj is Nothing.
        exception = Nothing
        obj = Nothing
        Try
            obj = LoadFromFile(fileName, encoding)
            Return True
        Catch ex As Exception
            exception = ex
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Deserializes an xml file into an IPE_ThreadedBolt object
    ''' </summary>
    ''' <param name="fileName">The full path of the XML file to deserialize</param>
    ''' <param name="obj">Output IPE_ThreadedBolt object</param>
    ''' <param name="exception">output Exception value if deserialize failed</param>
    ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
    Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As IPE_ThreadedBolt, ByRef exception As Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    ''' <summary>
    ''' Deserializes an xml file into an IPE_ThreadedBolt object
    ''' </summary>
    ''' <param name="fileName">The full path of the XML file to deserialize</param>
    ''' <param name="obj">Output IPE_ThreadedBolt object</param>
    ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
    Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As IPE_ThreadedBolt) As Boolean
        Dim exception As Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    ''' <summary>
    ''' Deserializes an xml file into an IPE_ThreadedBolt object
    ''' </summary>
    ''' <param name="fileName">The full path of the XML file to deserialize</param>
    ''' <returns>IPE_ThreadedBolt object</returns>
    Public Overloads Shared Function LoadFromFile(ByVal fileName As String) As IPE_ThreadedBolt
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Deserializes an xml file into an IPE_ThreadedBolt object
    ''' </summary>
    ''' <param name="fileName">The full path of the XML file to deserialize</param>
    ''' <returns>IPE_ThreadedBolt object</returns>
    Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As IPE_ThreadedBolt
        Dim fs As FileStream = Nothing
        Dim sr As StreamReader = Nothing
        Try
            ' Throws FileNotFoundException when the file is absent.
            fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            sr = New StreamReader(fs, encoding)
            Dim xml As String = sr.ReadToEnd()
            ' Closed before parsing.
            sr.Close()
            fs.Close()

            Return Deserialize(xml)
        Finally
            If fs IsNot Nothing Then fs.Dispose()
            If sr IsNot Nothing Then sr.Dispose()
        End Try
    End Function
#End Region
#End Region
End Class
#End Region
