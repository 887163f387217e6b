Imports System.ComponentModel
Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Xml.Serialization

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_ThreadedBolt))>  _
Public Class Inspected_IPE_Bolt
    Inherits Inspected_IPE_Prismatic
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private diameterField As Double
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private diameterFieldSpecified As Boolean
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private lengthField As Double
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private lengthFieldSpecified As Boolean
    
    ''' <summary>
    ''' Written only when DiameterSpecified is True. Setting Diameter leaves that flag untouched, so
    ''' without it a measured value is left out of the XML.
    ''' </summary>
    Public Property Diameter() As Double
        Get
            Return Me.diameterField
        End Get
        Set
            Me.diameterField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Kept out of the XML by XmlIgnore; the serializer sets it True when reading a document that
    ''' contains Diameter, so it separates a read 0 from a missing value.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property DiameterSpecified() As Boolean
        Get
            Return Me.diameterFieldSpecified
        End Get
        Set
            Me.diameterFieldSpecified = value
        End Set
    End Property
    
    ''' <summary>
    ''' Same pairing as Diameter: only written while LengthSpecified is True.
    ''' </summary>
    Public Property Length() As Double
        Get
            Return Me.lengthField
        End Get
        Set
            Me.lengthField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Set True by the serializer when Length is read; a caller setting Length must set this too.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property LengthSpecified() As Boolean
        Get
            Return Me.lengthFieldSpecified
        End Get
        Set
            Me.lengthFieldSpecified = value
        End Set
    End Property
    
    #Region "Serialize/Deserialize"
        ''' <summary>
        ''' Serializes current Inspected_IPE_Bolt object into an XML document
        ''' </summary>
        ''' <param name="encoding">Specifies which encoding to use.</param>
        ''' <returns>string XML value</returns>
        Public Overridable Overloads Function Serialize(encoding As System.Text.Encoding) As String
            Dim sr As StreamReader = Nothing
            Dim ms As MemoryStream = Nothing
            Try
                ms = New MemoryStream()
                Dim writerSettings As XmlWriterSettings = New XmlWriterSettings()
                ' Names the encoding in the declaration and encodes the bytes written to ms.
                writerSettings.Encoding = encoding
                Dim writer As XmlWriter = XmlWriter.Create(ms, writerSettings)
                ' Me may be an Inspected_IPE_ThreadedBolt; the XmlInclude on this class lets this
                ' serializer write it as a Bolt root element with an xsi:type attribute.
                Serializer.Serialize(writer, Me)
                ' Without the rewind ReadToEnd would start at the end and return an empty string.
                ms.Seek(0, SeekOrigin.Begin)
                ' Decodes by byte order mark when present, the given encoding otherwise.
                sr = New StreamReader(ms, encoding)
                Return sr.ReadToEnd()
            Finally
                If (Not (sr) Is Nothing) Then
                    sr.Dispose()
                End If

                If (Not (ms) Is Nothing) Then
                    ms.Dispose()
                End If
            End Try
        End Function

        ''' <summary>
        ''' Serializes current Inspected_IPE_Bolt object into an XML document
        ''' </summary>
        ''' <returns>string XML value</returns>
        Public Overridable Overloads Function Serialize() As String
            Return Serialize(System.Text.Encoding.UTF8)
        End Function

        ''' <summary>
        ''' Deserializes workflow markup into an Inspected_IPE_Bolt object
        ''' </summary>
        ''' <param name="xml">string workflow markup to deserialize</param>
        ''' <param name="obj">Output Inspected_IPE_Bolt object</param>
        ''' <param name="exception">output Exception value if deserialize failed</param>
        ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
        Public Overloads Shared Function Deserialize(xml As String, ByRef obj As Inspected_IPE_Bolt, ByRef exception As System.Exception) As Boolean
            ' Cleared up front so obj is Nothing after any failure.
            exception = Nothing
            obj = Nothing
            Try
                obj = Deserialize(xml)
                Return True
            Catch ex As Exception
                exception = ex
                Return False
            End Try
        End Function

        Public Overloads Shared Function Deserialize(xml As String, ByRef obj As Inspected_IPE_Bolt) As Boolean
            Dim exception As System.Exception = Nothing
            Return Deserialize(xml, obj, exception)
        End Function

        Public Overloads Shared Function Deserialize(xml As String) As Inspected_IPE_Bolt
            Dim sr As StringReader = Nothing
            Try
                sr = New StringReader(xml)
                ' Throws for malformed text or any root other than Inspected_IPE_Bolt in the
                ' standard's namespace. A root with xsi:type for the threaded subtype returns an
                ' Inspected_IPE_ThreadedBolt.
                Return CType(Serializer.Deserialize(XmlReader.Create(sr)), Inspected_IPE_Bolt)
            Finally
                If (Not (sr) Is Nothing) Then
                    sr.Dispose()
                End If
            End Try
        End Function


        ''' <summary>
        ''' One serializer per class, created on first use and reused; no lock, so two threads at
        ''' first use may both create one and the last assignment wins.
        ''' </summary>
        Private Shared ReadOnly Property Serializer() As XmlSerializer
            Get
                If (Inspected_IPE_Bolt.sSerializer Is Nothing) Then
                    Inspected_IPE_Bolt.sSerializer = New XmlSerializer(GetType(Inspected_IPE_Bolt))
                End If

                Return Inspected_IPE_Bolt.sSerializer
            End Get
        End Property
        Private Shared sSerializer As XmlSerializer
    #End Region

    #Region "Save/Load Methods"
        ''' <summary>
        ''' Saves contents of current Inspected_IPE_Bolt object into an XML document
        ''' </summary>
        ''' <param name="fileName">File path to save into.</param>
        ''' <param name="encoding">Specifies which encoding to use.</param>
        ''' <param name="exception">output Exception value if failed</param>
        ''' <returns>true if can serialize and save into file; otherwise, false</returns>
        Public Overridable Overloads Function SaveToFile(fileName As String, encoding As System.Text.Encoding, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            Try
                SaveToFile(fileName, encoding)
                Return True
            Catch ex As Exception
                exception = ex
                Return False
            End Try
        End Function

        Public Overridable Overloads Function SaveToFile(fileName As String, ByRef exception As System.Exception) As Boolean
            Return SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
        End Function

        Public Overridable Overloads Sub SaveToFile(fileName As String)
            SaveToFile(fileName, System.Text.Encoding.UTF8)
        End Sub

        ''' <summary>
        ''' The file encoding is the argument, which also affects the XML text and the
        ''' encoding its declaration names.
        ''' </summary>
        Public Overridable Overloads Sub SaveToFile(fileName As String, encoding As System.Text.Encoding)
            Dim sw As StreamWriter = Nothing
            Try
                Dim xml As String = Serialize(encoding)
                ' False truncates an existing file rather than appending.
                sw = New StreamWriter(fileName, False, encoding)
                sw.WriteLine(xml)
                sw.Close()
            Finally
                If (Not (sw) Is Nothing) Then
                    sw.Dispose()
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Creates a new Inspected_IPE_Bolt object and initializes it from a XML file
        ''' </summary>
        ''' <param name="fileName">File path to read from.</param>
        ''' <param name="encoding">Specifies which encoding to use.</param>
        ''' <param name="obj">Output Inspected_IPE_Bolt object</param>
        ''' <param name="exception">output Exception value if failed</param>
        ''' <returns>true if can read from the file; otherwise, false</returns>
        Public Overloads Shared Function LoadFromFile(fileName As String, encoding As System.Text.Encoding, ByRef obj As Inspected_IPE_Bolt, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = LoadFromFile(fileName, encoding)
                Return True
            Catch ex As Exception
                exception = ex
                Return False
            End Try
        End Function

        Public Overloads Shared Function LoadFromFile(fileName As String, ByRef obj As Inspected_IPE_Bolt, ByRef exception As System.Exception) As Boolean
            Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
        End Function

        Public Overloads Shared Function LoadFromFile(fileName As String, ByRef obj As Inspected_IPE_Bolt) As Boolean
            Dim exception As System.Exception = Nothing
            Return LoadFromFile(fileName, obj, exception)
        End Function

        Public Overloads Shared Function LoadFromFile(fileName As String) As Inspected_IPE_Bolt
            Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
        End Function

        ''' <summary>
        ''' FileMode.Open throws if the file is absent. A byte order mark in the file overrides the
        ''' encoding argument.
        ''' </summary>
        Public Overloads Shared Function LoadFromFile(fileName As String, encoding As System.Text.Encoding) As Inspected_IPE_Bolt
            Dim fs As FileStream = Nothing
            Dim sr As StreamReader = Nothing
            Try
                fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
                sr = New StreamReader(fs, encoding)
                Dim xml As String = sr.ReadToEnd()
                ' Streams close before parsing, so the file handle is released first; the Finally
                ' disposals are no-ops unless reading threw.
                sr.Close()
                fs.Close()
                Return Deserialize(xml)
            Finally
                If (Not (fs) Is Nothing) Then
                    fs.Dispose()
                End If

                If (Not (sr) Is Nothing) Then
                    sr.Dispose()
                End If
            End Try
        End Function
    #End Region

End Class
