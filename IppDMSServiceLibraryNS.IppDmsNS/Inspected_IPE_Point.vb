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
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_SymmetricPoint)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_SurfacePoint)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_HighestPoint)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_CurvePoint)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_VertexPoint)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_EdgePoint)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_CutPoint))> _
Public Class Inspected_IPE_Point
    Inherits Inspected_IPE_Geometric
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private mainAxisField As Vector3D
    
    ''' <summary>
    ''' Reference type: when Nothing the element is left out of the XML, and a document without it
    ''' reads back as Nothing.
    ''' </summary>
    Public Property MainAxis() As Vector3D
        Get
            Return Me.mainAxisField
        End Get
        Set
            Me.mainAxisField = value
        End Set
    End Property
    
    #Region "Serialize/Deserialize"
        ''' <summary>
        ''' Serializes current Inspected_IPE_Point object into an XML document
        ''' </summary>
        ''' <param name="encoding">Specifies which encoding to use.</param>
        ''' <returns>string XML value</returns>
        Public Overridable Overloads Function Serialize(encoding As System.Text.Encoding) As String
            Dim sr As StreamReader = Nothing
            Dim ms As MemoryStream = Nothing
            Try
                ms = New MemoryStream()
                Dim writerSettings As XmlWriterSettings = New XmlWriterSettings()
                ' Sets the encoding named in the XML declaration and used for the bytes in the
                ' memory stream.
                writerSettings.Encoding = encoding
                Dim writer As XmlWriter = XmlWriter.Create(ms, writerSettings)
                Serializer.Serialize(writer, Me)
                ' Rewind first; without it ReadToEnd starts after the written bytes and returns an
                ' empty string.
                ms.Seek(0, SeekOrigin.Begin)
                ' The reader takes the encoding from a byte order mark if one was
                ' written and otherwise uses the given one.
                sr = New StreamReader(ms, encoding)
                Return sr.ReadToEnd()
            Finally
                ' Disposing sr also closes ms, so the later Dispose on ms has no further effect.
                If (Not (sr) Is Nothing) Then
                    sr.Dispose()
                End If

                If (Not (ms) Is Nothing) Then
                    ms.Dispose()
                End If
            End Try
        End Function

        ''' <summary>
        ''' Serializes current Inspected_IPE_Point object into an XML document
        ''' </summary>
        ''' <returns>string XML value</returns>
        Public Overridable Overloads Function Serialize() As String
            Return Serialize(System.Text.Encoding.UTF8)
        End Function

        ''' <summary>
        ''' Deserializes workflow markup into an Inspected_IPE_Point object
        ''' </summary>
        ''' <param name="xml">string workflow markup to deserialize</param>
        ''' <param name="obj">Output Inspected_IPE_Point object</param>
        ''' <param name="exception">output Exception value if deserialize failed</param>
        ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
        Public Overloads Shared Function Deserialize(xml As String, ByRef obj As Inspected_IPE_Point, ByRef exception As System.Exception) As Boolean
            ' Both outputs are cleared first, so on failure obj is Nothing rather than whatever
            ' the caller passed in.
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

        Public Overloads Shared Function Deserialize(xml As String, ByRef obj As Inspected_IPE_Point) As Boolean
            Dim exception As System.Exception = Nothing
            Return Deserialize(xml, obj, exception)
        End Function

        ''' <summary>
        ''' Throws when the text is not well-formed or its root is not Inspected_IPE_Point in the
        ''' standard's namespace. A root carrying xsi:type for one of the point types listed in
        ''' XmlInclude comes back as that subtype.
        ''' </summary>
        Public Overloads Shared Function Deserialize(xml As String) As Inspected_IPE_Point
            Dim sr As StringReader = Nothing
            Try
                sr = New StringReader(xml)
                Return CType(Serializer.Deserialize(XmlReader.Create(sr)), Inspected_IPE_Point)
            Finally
                If (Not (sr) Is Nothing) Then
                    sr.Dispose()
                End If
            End Try
        End Function


        ''' <summary>
        ''' Built on first use and kept for the class, so later calls reuse one serializer. There is
        ''' no lock; concurrent first calls may each build one and the last assignment stays.
        ''' </summary>
        Private Shared ReadOnly Property Serializer() As XmlSerializer
            Get
                If (Inspected_IPE_Point.sSerializer Is Nothing) Then
                    Inspected_IPE_Point.sSerializer = New XmlSerializer(GetType(Inspected_IPE_Point))
                End If

                Return Inspected_IPE_Point.sSerializer
            End Get
        End Property
        Private Shared sSerializer As XmlSerializer
    #End Region

    #Region "Save/Load Methods"
        ''' <summary>
        ''' Saves contents of current Inspected_IPE_Point object into an XML document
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
        ''' The file is written in the encoding argument, which also affects the text from
        ''' Serialize, including the encoding its declaration names.
        ''' </summary>
        Public Overridable Overloads Sub SaveToFile(fileName As String, encoding As System.Text.Encoding)
            Dim sw As StreamWriter = Nothing
            Try
                Dim xml As String = Serialize(encoding)
                ' False overwrites an existing file instead of appending.
                sw = New StreamWriter(fileName, False, encoding)
                sw.WriteLine(xml)
                ' Close flushes the text to disk; the Dispose in Finally only matters when an
                ' earlier step threw.
                sw.Close()
            Finally
                If (Not (sw) Is Nothing) Then
                    sw.Dispose()
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Creates a new Inspected_IPE_Point object and initializes it from a XML file
        ''' </summary>
        ''' <param name="fileName">File path to read from.</param>
        ''' <param name="encoding">Specifies which encoding to use.</param>
        ''' <param name="obj">Output Inspected_IPE_Point object</param>
        ''' <param name="exception">output Exception value if failed</param>
        ''' <returns>true if can read from the file; otherwise, false</returns>
        Public Overloads Shared Function LoadFromFile(fileName As String, encoding As System.Text.Encoding, ByRef obj As Inspected_IPE_Point, ByRef exception As System.Exception) As Boolean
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

        Public Overloads Shared Function LoadFromFile(fileName As String, ByRef obj As Inspected_IPE_Point, ByRef exception As System.Exception) As Boolean
            Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
        End Function

        Public Overloads Shared Function LoadFromFile(fileName As String, ByRef obj As Inspected_IPE_Point) As Boolean
            Dim exception As System.Exception = Nothing
            Return LoadFromFile(fileName, obj, exception)
        End Function

        Public Overloads Shared Function LoadFromFile(fileName As String) As Inspected_IPE_Point
            Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
        End Function

        ''' <summary>
        ''' Throws when the file does not exist, since FileMode.Open never creates it, or when its
        ''' content fails to deserialize.
        ''' </summary>
        Public Overloads Shared Function LoadFromFile(fileName As String, encoding As System.Text.Encoding) As Inspected_IPE_Point
            Dim fs As FileStream = Nothing
            Dim sr As StreamReader = Nothing
            Try
                fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
                ' A byte order mark at the start of the file takes precedence over the given
                ' encoding.
                sr = New StreamReader(fs, encoding)
                Dim xml As String = sr.ReadToEnd()
                ' Both streams are closed before parsing, so the file is not held open during
                ' deserialization.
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
