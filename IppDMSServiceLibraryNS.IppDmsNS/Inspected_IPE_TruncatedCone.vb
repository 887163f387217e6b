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
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class Inspected_IPE_TruncatedCone
    Inherits Inspected_IPE_Cone
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private effectiveLengthField As Double
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private effectiveLengthFieldSpecified As Boolean
    
    ''' <summary>
    ''' The serializer writes EffectiveLength only while EffectiveLengthSpecified is True; assigning
    ''' a value here does not set that flag, so set both or the value is dropped from the XML.
    ''' </summary>
    Public Property EffectiveLength() As Double
        Get
            Return Me.effectiveLengthField
        End Get
        Set
            Me.effectiveLengthField = value
        End Set
    End Property
    
    ''' <summary>
    ''' XmlIgnore keeps the flag out of the XML. On reading, the serializer sets it True when the
    ''' element is present, which is the only way to tell a read 0 from an absent value.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property EffectiveLengthSpecified() As Boolean
        Get
            Return Me.effectiveLengthFieldSpecified
        End Get
        Set
            Me.effectiveLengthFieldSpecified = value
        End Set
    End Property
    
    #Region "Serialize/Deserialize"
        ''' <summary>
        ''' Serializes current Inspected_IPE_TruncatedCone object into an XML document
        ''' </summary>
        ''' <param name="encoding">Specifies which encoding to use.</param>
        ''' <returns>string XML value</returns>
        Public Overridable Overloads Function Serialize(encoding As System.Text.Encoding) As String
            Dim sr As StreamReader = Nothing
            Dim ms As MemoryStream = Nothing
            Try
                ms = New MemoryStream()
                Dim writerSettings As XmlWriterSettings = New XmlWriterSettings()
                ' Governs both the declaration in the output and the bytes written to ms.
                writerSettings.Encoding = encoding
                Dim writer As XmlWriter = XmlWriter.Create(ms, writerSettings)
                Serializer.Serialize(writer, Me)
                ' Rewind so ReadToEnd sees the written document rather than nothing.
                ms.Seek(0, SeekOrigin.Begin)
                ' The reader detects a byte order mark and falls back to encoding otherwise.
                sr = New StreamReader(ms, encoding)
                Return sr.ReadToEnd()
            Finally
                ' sr owns ms here; disposing it closes ms, making the second Dispose a no-op.
                If (Not (sr) Is Nothing) Then
                    sr.Dispose()
                End If

                If (Not (ms) Is Nothing) Then
                    ms.Dispose()
                End If
            End Try
        End Function

        ''' <summary>
        ''' Serializes current Inspected_IPE_TruncatedCone object into an XML document
        ''' </summary>
        ''' <returns>string XML value</returns>
        Public Overridable Overloads Function Serialize() As String
            Return Serialize(System.Text.Encoding.UTF8)
        End Function

        ''' <summary>
        ''' Deserializes workflow markup into an Inspected_IPE_TruncatedCone object
        ''' </summary>
        ''' <param name="xml">string workflow markup to deserialize</param>
        ''' <param name="obj">Output Inspected_IPE_TruncatedCone object</param>
        ''' <param name="exception">output Exception value if deserialize failed</param>
        ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
        Public Overloads Shared Function Deserialize(xml As String, ByRef obj As Inspected_IPE_TruncatedCone, ByRef exception As System.Exception) As Boolean
            ' Reset outputs before trying, so a failed call never leaves a stale object in obj.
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

        ''' <summary>
        ''' Drops the exception detail; callers needing it use the three-argument overload.
        ''' </summary>
        Public Overloads Shared Function Deserialize(xml As String, ByRef obj As Inspected_IPE_TruncatedCone) As Boolean
            Dim exception As System.Exception = Nothing
            Return Deserialize(xml, obj, exception)
        End Function

        ''' <summary>
        ''' No XmlInclude on this class: the root must be Inspected_IPE_TruncatedCone in the
        ''' standard's namespace, otherwise this throws. A Nothing string also throws.
        ''' </summary>
        Public Overloads Shared Function Deserialize(xml As String) As Inspected_IPE_TruncatedCone
            Dim sr As StringReader = Nothing
            Try
                sr = New StringReader(xml)
                Return CType(Serializer.Deserialize(XmlReader.Create(sr)), Inspected_IPE_TruncatedCone)
            Finally
                If (Not (sr) Is Nothing) Then
                    sr.Dispose()
                End If
            End Try
        End Function


        ''' <summary>
        ''' Lazily built once per class and reused; not synchronized, so a race at first use can
        ''' build two, with the last one kept.
        ''' </summary>
        Private Shared ReadOnly Property Serializer() As XmlSerializer
            Get
                If (Inspected_IPE_TruncatedCone.sSerializer Is Nothing) Then
                    Inspected_IPE_TruncatedCone.sSerializer = New XmlSerializer(GetType(Inspected_IPE_TruncatedCone))
                End If

                Return Inspected_IPE_TruncatedCone.sSerializer
            End Get
        End Property
        Private Shared sSerializer As XmlSerializer
    #End Region

    #Region "Save/Load Methods"
        ''' <summary>
        ''' Saves contents of current Inspected_IPE_TruncatedCone object into an XML document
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
        ''' Output on disk is in the encoding passed; that argument also shapes
        ''' the XML text and its declaration.
        ''' </summary>
        Public Overridable Overloads Sub SaveToFile(fileName As String, encoding As System.Text.Encoding)
            Dim sw As StreamWriter = Nothing
            Try
                Dim xml As String = Serialize(encoding)
                sw = New StreamWriter(fileName, False, encoding)
                ' WriteLine adds a line break after the document.
                sw.WriteLine(xml)
                sw.Close()
            Finally
                If (Not (sw) Is Nothing) Then
                    sw.Dispose()
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Creates a new Inspected_IPE_TruncatedCone object and initializes it from a XML file
        ''' </summary>
        ''' <param name="fileName">File path to read from.</param>
        ''' <param name="encoding">Specifies which encoding to use.</param>
        ''' <param name="obj">Output Inspected_IPE_TruncatedCone object</param>
        ''' <param name="exception">output Exception value if failed</param>
        ''' <returns>true if can read from the file; otherwise, false</returns>
        Public Overloads Shared Function LoadFromFile(fileName As String, encoding As System.Text.Encoding, ByRef obj As Inspected_IPE_TruncatedCone, ByRef exception As System.Exception) As Boolean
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

        Public Overloads Shared Function LoadFromFile(fileName As String, ByRef obj As Inspected_IPE_TruncatedCone, ByRef exception As System.Exception) As Boolean
            Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
        End Function

        Public Overloads Shared Function LoadFromFile(fileName As String, ByRef obj As Inspected_IPE_TruncatedCone) As Boolean
            Dim exception As System.Exception = Nothing
            Return LoadFromFile(fileName, obj, exception)
        End Function

        Public Overloads Shared Function LoadFromFile(fileName As String) As Inspected_IPE_TruncatedCone
            Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
        End Function

        ''' <summary>
        ''' FileMode.Open throws if the file is missing; the encoding applies only when the file has
        ''' no byte order mark.
        ''' </summary>
        Public Overloads Shared Function LoadFromFile(fileName As String, encoding As System.Text.Encoding) As Inspected_IPE_TruncatedCone
            Dim fs As FileStream = Nothing
            Dim sr As StreamReader = Nothing
            Try
                fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
                sr = New StreamReader(fs, encoding)
                Dim xml As String = sr.ReadToEnd()
                ' Closing before Deserialize releases the file while parsing; the Finally
                ' disposals then do nothing unless reading failed.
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
