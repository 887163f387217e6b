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
Public Class Inspected_IPE_ThreadedBolt
    Inherits Inspected_IPE_Bolt
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private standardConformityField As String
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private threadField As String
    
    ''' <summary>
    ''' Reference type: Nothing leaves the element out of the XML, and a document without it reads
    ''' back as Nothing.
    ''' </summary>
    Public Property StandardConformity() As String
        Get
            Return Me.standardConformityField
        End Get
        Set
            Me.standardConformityField = value
        End Set
    End Property
    
    ''' <summary>
    ''' As with StandardConformity, Nothing omits the element.
    ''' </summary>
    Public Property Thread() As String
        Get
            Return Me.threadField
        End Get
        Set
            Me.threadField = value
        End Set
    End Property
    
    #Region "Serialize/Deserialize"
        ''' <summary>
        ''' Serializes current Inspected_IPE_ThreadedBolt object into an XML document
        ''' </summary>
        ''' <param name="encoding">Specifies which encoding to use.</param>
        ''' <returns>string XML value</returns>
        Public Overridable Overloads Function Serialize(encoding As System.Text.Encoding) As String
            ' Declared Overloads, not Overrides, so it hides the Bolt method: code holding this
            ' object as Inspected_IPE_Bolt runs the Bolt version, which writes a Bolt root element
            ' with xsi:type.
            Dim sr As StreamReader = Nothing
            Dim ms As MemoryStream = Nothing
            Try
                ms = New MemoryStream()
                Dim writerSettings As XmlWriterSettings = New XmlWriterSettings()
                ' Sets the declared encoding and the byte encoding in ms.
                writerSettings.Encoding = encoding
                Dim writer As XmlWriter = XmlWriter.Create(ms, writerSettings)
                Serializer.Serialize(writer, Me)
                ' Rewind, or ReadToEnd returns an empty string.
                ms.Seek(0, SeekOrigin.Begin)
                ' Decodes by byte order mark if present, otherwise with the given encoding.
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
        ''' Serializes current Inspected_IPE_ThreadedBolt object into an XML document
        ''' </summary>
        ''' <returns>string XML value</returns>
        Public Overridable Overloads Function Serialize() As String
            Return Serialize(System.Text.Encoding.UTF8)
        End Function

        ''' <summary>
        ''' Deserializes workflow markup into an Inspected_IPE_ThreadedBolt object
        ''' </summary>
        ''' <param name="xml">string workflow markup to deserialize</param>
        ''' <param name="obj">Output Inspected_IPE_ThreadedBolt object</param>
        ''' <param name="exception">output Exception value if deserialize failed</param>
        ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
        Public Overloads Shared Function Deserialize(xml As String, ByRef obj As Inspected_IPE_ThreadedBolt, ByRef exception As System.Exception) As Boolean
            ' Outputs reset first, so obj stays Nothing on failure.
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

        Public Overloads Shared Function Deserialize(xml As String, ByRef obj As Inspected_IPE_ThreadedBolt) As Boolean
            Dim exception As System.Exception = Nothing
            Return Deserialize(xml, obj, exception)
        End Function

        Public Overloads Shared Function Deserialize(xml As String) As Inspected_IPE_ThreadedBolt
            Dim sr As StringReader = Nothing
            Try
                sr = New StringReader(xml)
                ' Requires an Inspected_IPE_ThreadedBolt root; a Bolt root with xsi:type, as the
                ' Bolt serializer writes, throws here and must be read via
                ' Inspected_IPE_Bolt.Deserialize.
                Return CType(Serializer.Deserialize(XmlReader.Create(sr)), Inspected_IPE_ThreadedBolt)
            Finally
                If (Not (sr) Is Nothing) Then
                    sr.Dispose()
                End If
            End Try
        End Function


        ''' <summary>
        ''' Created on first use, then reused; a race at first use may create two, and the last
        ''' assignment is kept.
        ''' </summary>
        Private Shared ReadOnly Property Serializer() As XmlSerializer
            Get
                If (Inspected_IPE_ThreadedBolt.sSerializer Is Nothing) Then
                    Inspected_IPE_ThreadedBolt.sSerializer = New XmlSerializer(GetType(Inspected_IPE_ThreadedBolt))
                End If

                Return Inspected_IPE_ThreadedBolt.sSerializer
            End Get
        End Property
        Private Shared sSerializer As XmlSerializer
    #End Region

    #Region "Save/Load Methods"
        ''' <summary>
        ''' Saves contents of current Inspected_IPE_ThreadedBolt object into an XML document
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
        ''' Writes in the encoding argument, which also shapes the XML text and its declaration.
        ''' </summary>
        Public Overridable Overloads Sub SaveToFile(fileName As String, encoding As System.Text.Encoding)
            Dim sw As StreamWriter = Nothing
            Try
                Dim xml As String = Serialize(encoding)
                ' False overwrites rather than appends.
                sw = New StreamWriter(fileName, False, encoding)
                sw.WriteLine(xml)
                ' Close flushes; Dispose in Finally only matters if a step before it threw.
                sw.Close()
            Finally
                If (Not (sw) Is Nothing) Then
                    sw.Dispose()
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Creates a new Inspected_IPE_ThreadedBolt object and initializes it from a XML file
        ''' </summary>
        ''' <param name="fileName">File path to read from.</param>
        ''' <param name="encoding">Specifies which encoding to use.</param>
        ''' <param name="obj">Output Inspected_IPE_ThreadedBolt object</param>
        ''' <param name="exception">output Exception value if failed</param>
        ''' <returns>true if can read from the file; otherwise, false</returns>
        Public Overloads Shared Function LoadFromFile(fileName As String, encoding As System.Text.Encoding, ByRef obj As Inspected_IPE_ThreadedBolt, ByRef exception As System.Exception) As Boolean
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

        Public Overloads Shared Function LoadFromFile(fileName As String, ByRef obj As Inspected_IPE_ThreadedBolt, ByRef exception As System.Exception) As Boolean
            Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
        End Function

        Public Overloads Shared Function LoadFromFile(fileName As String, ByRef obj As Inspected_IPE_ThreadedBolt) As Boolean
            Dim exception As System.Exception = Nothing
            Return LoadFromFile(fileName, obj, exception)
        End Function

        Public Overloads Shared Function LoadFromFile(fileName As String) As Inspected_IPE_ThreadedBolt
            Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
        End Function

        ''' <summary>
        ''' FileMode.Open throws when the file is missing; a byte order mark overrides the encoding
        ''' argument.
        ''' </summary>
        Public Overloads Shared Function LoadFromFile(fileName As String, encoding As System.Text.Encoding) As Inspected_IPE_ThreadedBolt
            Dim fs As FileStream = Nothing
            Dim sr As StreamReader = Nothing
            Try
                fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
                sr = New StreamReader(fs, encoding)
                Dim xml As String = sr.ReadToEnd()
                ' The file is closed before parsing starts.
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
