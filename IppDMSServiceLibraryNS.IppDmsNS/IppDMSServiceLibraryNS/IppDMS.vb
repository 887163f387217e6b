' Five classes are bound to elements in one XML namespace through XmlSerializer attributes, and
' each offers the same persistence members. Saving runs from the object through a per-class shared
' XmlSerializer into an XmlWriter over a MemoryStream, back into a string, and then into a file.
' Loading runs from file bytes through a StreamReader into a string, then through an XmlReader
' back into a new object. Each serializer is built on first use and reused after that. The Boolean
' overloads wrap the throwing ones, clear their outputs first and hand back any caught exception;
' the overloads without an encoding use UTF-8.
Imports IppDMSServiceLibraryNS.IppDmsNS
Imports System.ComponentModel

Namespace Global.IppDMSServiceLibraryNS

    Namespace IppDmsNS


        <Serializable()> _
        <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
         System.ComponentModel.DesignerCategoryAttribute("code"),  _
         System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
         System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
        Partial Public Class Alignment_Bestfit
            Inherits AlignmentStrategy

            ''' <summary>
            ''' Backing field for TerminatingCondition; as a Double it holds 0 on a new object.
            ''' EditorBrowsable Never only hides it from IntelliSense, and XmlSerializer reads the
            ''' public property, not this private field.
            ''' </summary>
            <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
            Private terminatingConditionField As Double

            ''' <summary>
            ''' One serializer per class, held in a Shared field so that every instance and every
            ''' static Deserialize or LoadFromFile call reuses it. It stays Nothing until the
            ''' Serializer property first runs. Because it is Shared, it is not part of the instance
            ''' state that binary serialization under Serializable copies.
            ''' </summary>
            Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

            '''<remarks/>
            Public Property TerminatingCondition() As Double
                Get
                    Return Me.terminatingConditionField
                End Get
                Set
                    Me.terminatingConditionField = value
                End Set
            End Property

            '''<remarks/>
            Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
                Get
                    ' Building an XmlSerializer is costly because it generates reading and writing
                    ' code for the type, so it is built on the first call and the same object is
                    ' returned afterwards.
                    If (sSerializer Is Nothing) Then
                        ' GetType(Alignment_Bestfit) fixes the accepted root element, named after
                        ' the class by XmlRoot. Public read/write members inherited from
                        ' AlignmentStrategy are written alongside TerminatingCondition.
                        sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Alignment_Bestfit))
                    End If
                    Return sSerializer
                End Get
            End Property

            '''<summary>Serializes current Alignment_Bestfit object into an XML document</summary>
            '''<returns>string XML value</returns>
            Public Overloads Overridable Function Serialize(ByVal encoding As System.Text.Encoding) As String
                ' Both are declared as Nothing outside the Try, so the Finally block can tell
                ' which of them were created if a constructor or the serializer throws partway
                ' through.
                Dim streamReader As System.IO.StreamReader = Nothing
                Dim memoryStream As System.IO.MemoryStream = Nothing
                Try
                    memoryStream = New System.IO.MemoryStream
                    Dim xmlWriterSettings As System.Xml.XmlWriterSettings = New System.Xml.XmlWriterSettings
                    ' The writer turns characters into bytes with this encoding, and the
                    ' StreamReader below must use the same one to decode them. With UTF-8, for
                    ' example, the character ä becomes the two bytes C3 A4 and is read back as one
                    ' character.
                    xmlWriterSettings.Encoding = encoding
                    ' The other settings keep their defaults, so the XML declaration is written
                    ' and the output is not indented.
                    Dim xmlWriter As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(memoryStream, xmlWriterSettings)
                    ' Me is written as the root element; an exception thrown here reaches the
                    ' caller after the Finally block disposes the streams.
                    Serializer.Serialize(xmlWriter, Me)
                    ' Writing leaves the position at the end of the buffer; without rewinding,
                    ' ReadToEnd would start there and return an empty string.
                    memoryStream.Seek(0, System.IO.SeekOrigin.Begin)
                    ' A new StreamReader looks for a byte-order mark and otherwise decodes with
                    ' the chosen encoding. It turns the bytes written in that encoding back into a
                    ' .NET string.
                    streamReader = New System.IO.StreamReader(memoryStream, encoding)
                    ' ReadToEnd returns the whole document as one string. The Return inside Try
                    ' still runs the Finally block before the caller gets the value.
                    Return streamReader.ReadToEnd
                Finally
                    ' Disposing the StreamReader also closes the MemoryStream under it, so the
                    ' second Dispose only matters when the reader was never created; disposing a
                    ' stream twice does nothing more.
                    If (Not (streamReader) Is Nothing) Then
                        streamReader.Dispose
                    End If
                    If (Not (memoryStream) Is Nothing) Then
                        memoryStream.Dispose
                    End If
                End Try
            End Function

            '''<summary>Serializes current Alignment_Bestfit object into an XML document</summary>
            '''<returns>string XML value</returns>
            Public Overloads Overridable Function Serialize() As String
                ' Defaults to Encoding.UTF8, so the declaration in the result names utf-8.
                Return Me.Serialize(System.Text.Encoding.UTF8)
            End Function

            '''<summary>Deserializes workflow markup into an Alignment_Bestfit object</summary>
            '''<param name="xml">string workflow markup to deserialize</param>
            '''<param name="obj">Output Alignment_Bestfit object</param>
            '''<param name="exception">output Exception value if deserialize failed</param>
            '''<returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
            Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Alignment_Bestfit, ByRef exception As System.Exception) As Boolean
                ' Both outputs are cleared before the attempt. On failure obj is therefore
                ' Nothing, and the caller never sees a value left over from an earlier call.
                exception = Nothing
                obj = Nothing
                Try
                    ' Any exception from the throwing overload is caught here. That covers a
                    ' Nothing string, malformed XML or a root element that does not match this
                    ' class; the exception comes back through the exception argument and the
                    ' function returns false.
                    obj = Alignment_Bestfit.Deserialize(xml)
                    Return true
                Catch ex As System.Exception
                    exception = ex
                    Return false
                End Try
            End Function

            ''' <summary>
            ''' For callers that need only success or failure. The exception is caught into a local
            ''' and dropped, and obj is Nothing whenever the result is false.
            ''' </summary>
            Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Alignment_Bestfit) As Boolean
                Dim exception As System.Exception = Nothing
                Return Alignment_Bestfit.Deserialize(xml, obj, exception)
            End Function

            Public Shared Function Deserialize(ByVal xml As String) As Alignment_Bestfit
                Dim stringReader As System.IO.StringReader = Nothing
                Try
                    ' A Nothing xml makes the StringReader constructor throw
                    ' ArgumentNullException, which reaches the caller of this overload unchanged.
                    stringReader = New System.IO.StringReader(xml)
                    ' XmlReader.Create uses default settings. Deserialize throws
                    ' InvalidOperationException when the text is not well-formed or the root
                    ' element's name or namespace does not match this class. CType turns the
                    ' returned Object back into Alignment_Bestfit.
                    Return CType(Alignment_Bestfit.Serializer.Deserialize(System.Xml.XmlReader.Create(stringReader)),Alignment_Bestfit)
                Finally
                    ' Runs even when Deserialize throws, so the StringReader is released on every
                    ' path.
                    If (Not (stringReader) Is Nothing) Then
                        stringReader.Dispose
                    End If
                End Try
            End Function

            '''<summary>Serializes current Alignment_Bestfit object into file</summary>
            '''<param name="fileName">full path of outupt xml file</param>
            '''<param name="exception">output Exception value if failed</param>
            '''<returns>true if can serialize and save into file; otherwise, false</returns>
            Public Overloads Overridable Function SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As System.Exception) As Boolean
                ' Cleared first, so exception is Nothing after a true result.
                exception = Nothing
                Try
                    ' Failures from serializing, opening or writing the file all arrive here as
                    ' exceptions and become a false result.
                    Me.SaveToFile(fileName, encoding)
                    Return true
                Catch e As System.Exception
                    exception = e
                    Return false
                End Try
            End Function

            ''' <summary>
            ''' UTF-8 default for the exception-reporting form. It goes through the encoding
            ''' overload, so both forms share one Catch block.
            ''' </summary>
            Public Overloads Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
                Return Me.SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
            End Function

            ''' <summary>
            ''' Throwing form with UTF-8; callers handle file and serialization exceptions
            ''' themselves.
            ''' </summary>
            Public Overloads Overridable Sub SaveToFile(ByVal fileName As String)
                Me.SaveToFile(fileName, System.Text.Encoding.UTF8)
            End Sub

            Public Overloads Overridable Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
                Dim streamWriter As System.IO.StreamWriter = Nothing
                Try
                    ' The XML is built before the file is opened. If serialization throws, a file
                    ' at fileName is neither created nor truncated.
                    Dim xmlString As String = Me.Serialize(encoding)
                    ' The file bytes are written in the encoding passed, which Serialize also
                    ' names in the XML declaration. Passing false overwrites an existing file
                    ' instead of appending to it.
                    streamWriter = New System.IO.StreamWriter(fileName, false, encoding)
                    ' WriteLine adds a line terminator after the document, so the file ends with a
                    ' newline that the Serialize result lacks. For an encoding with a preamble,
                    ' such as Encoding.UTF8, the StreamWriter also writes that preamble at the
                    ' start of the new file.
                    streamWriter.WriteLine(xmlString)
                    ' Close flushes the buffered text and releases the file. The Dispose in
                    ' Finally then does nothing more on success and only matters when WriteLine
                    ' throws.
                    streamWriter.Close
                Finally
                    If (Not (streamWriter) Is Nothing) Then
                        streamWriter.Dispose
                    End If
                End Try
            End Sub

            '''<summary>Deserializes xml markup from file into an Alignment_Bestfit object</summary>
            '''<param name="fileName">string xml file to load and deserialize</param>
            '''<param name="encoding">Encoding of file</param>
            '''<param name="obj">Output Alignment_Bestfit object</param>
            '''<param name="exception">output Exception value if deserialize failed</param>
            '''<returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
            Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As Alignment_Bestfit, ByRef exception As System.Exception) As Boolean
                ' Outputs are reset before loading, so a failed load leaves obj as Nothing.
                exception = Nothing
                obj = Nothing
                Try
                    ' A missing file, a read error or XML that cannot be deserialized all end in
                    ' the Catch below, and false is returned.
                    obj = Alignment_Bestfit.LoadFromFile(fileName, encoding)
                    Return true
                Catch ex As System.Exception
                    exception = ex
                    Return false
                End Try
            End Function

            ''' <summary>
            ''' Assumes UTF-8 and forwards to the four-argument form, which does the catching.
            ''' </summary>
            Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Alignment_Bestfit, ByRef exception As System.Exception) As Boolean
                Return Alignment_Bestfit.LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
            End Function

            ''' <summary>
            ''' Drops the exception detail; the Boolean result and obj are all the caller gets.
            ''' </summary>
            Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Alignment_Bestfit) As Boolean
                Dim exception As System.Exception = Nothing
                Return Alignment_Bestfit.LoadFromFile(fileName, obj, exception)
            End Function

            ''' <summary>
            ''' Throwing form with UTF-8; exceptions propagate to the caller.
            ''' </summary>
            Public Shared Function LoadFromFile(ByVal fileName As String) As Alignment_Bestfit
                Return Alignment_Bestfit.LoadFromFile(fileName, System.Text.Encoding.UTF8)
            End Function

            Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As Alignment_Bestfit
                ' Declared outside the Try so Finally can release whichever of the two was opened.
                Dim file As System.IO.FileStream = Nothing
                Dim sr As System.IO.StreamReader = Nothing
                Try
                    ' FileMode.Open needs the file to exist, otherwise FileNotFoundException is
                    ' thrown. FileAccess.Read opens it without write access.
                    file = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                    ' This StreamReader constructor also checks for a byte-order mark. A file that
                    ' starts with a UTF-16 mark is therefore decoded as UTF-16 even when UTF-8 is
                    ' passed.
                    sr = New System.IO.StreamReader(file, encoding)
                    ' The whole file is read into one string before parsing, so memory use grows
                    ' with file size.
                    Dim xmlString As String = sr.ReadToEnd
                    ' Closing before Deserialize releases the file handle before parsing begins.
                    sr.Close
                    file.Close
                    ' Parsing goes through the string overload, so the same root-element and
                    ' well-formedness rules apply as for Deserialize(xml).
                    Return Alignment_Bestfit.Deserialize(xmlString)
                Finally
                    ' After the Close calls above, these Dispose calls do nothing more on success.
                    ' When an earlier step throws, they close the file.
                    If (Not (file) Is Nothing) Then
                        file.Dispose
                    End If
                    If (Not (sr) Is Nothing) Then
                        sr.Dispose
                    End If
                End Try
            End Function
        End Class

        <Serializable()> _
        <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
         System.ComponentModel.DesignerCategoryAttribute("code"),  _
         System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
         System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
        Partial Public Class AllPScontexts

            ''' <summary>
            ''' Each item of this array is written as a repeated ProductStructureContext element
            ''' directly under the root, with no wrapping element, because the property carries
            ''' XmlElementAttribute. A Nothing array writes no such elements.
            ''' </summary>
            <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
            Private productStructureContextField() As ProductStructureContext

            ''' <summary>
            ''' Backing array for Comment. Its items are written the same way, as sibling Comment
            ''' elements under the root.
            ''' </summary>
            <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
            Private commentField() As Comment

            ''' <summary>
            ''' Kept apart from the other classes' serializers, since each one is built for a single
            ''' root type.
            ''' </summary>
            Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

            '''<remarks/>
            <System.Xml.Serialization.XmlElementAttribute("ProductStructureContext")>  _
            Public Property ProductStructureContext() As ProductStructureContext()
                Get
                    Return Me.productStructureContextField
                End Get
                Set
                    Me.productStructureContextField = value
                End Set
            End Property

            '''<remarks/>
            <System.Xml.Serialization.XmlElementAttribute("Comment")>  _
            Public Property Comment() As Comment()
                Get
                    Return Me.commentField
                End Get
                Set
                    Me.commentField = value
                End Set
            End Property

            '''<remarks/>
            Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
                Get
                    ' Built once for AllPScontexts on first use; later calls return the cached
                    ' instance.
                    If (sSerializer Is Nothing) Then
                        ' GetType(AllPScontexts) makes AllPScontexts the only accepted root
                        ' element. A document whose root is another class from this namespace
                        ' fails in Deserialize.
                        sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(AllPScontexts))
                    End If
                    Return sSerializer
                End Get
            End Property

            '''<summary>Serializes current AllPScontexts object into an XML document</summary>
            '''<returns>string XML value</returns>
            Public Overridable Function Serialize(ByVal encoding As System.Text.Encoding) As String
                Dim streamReader As System.IO.StreamReader = Nothing
                Dim memoryStream As System.IO.MemoryStream = Nothing
                Try
                    ' A fresh buffer on each call, so repeated Serialize calls never share output.
                    memoryStream = New System.IO.MemoryStream
                    Dim xmlWriterSettings As System.Xml.XmlWriterSettings = New System.Xml.XmlWriterSettings
                    ' The same encoding is used again for the StreamReader below. The pair must
                    ' match so the bytes decode back to the same characters.
                    xmlWriterSettings.Encoding = encoding
                    Dim xmlWriter As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(memoryStream, xmlWriterSettings)
                    Serializer.Serialize(xmlWriter, Me)
                    ' Rewinds to byte 0 before reading, since the writer left the position at the
                    ' end.
                    memoryStream.Seek(0, System.IO.SeekOrigin.Begin)
                    streamReader = New System.IO.StreamReader(memoryStream, encoding)
                    ' Returning from inside Try still runs Finally, which disposes both streams
                    ' after the string is built.
                    Return streamReader.ReadToEnd
                Finally
                    If (Not (streamReader) Is Nothing) Then
                        streamReader.Dispose
                    End If
                    If (Not (memoryStream) Is Nothing) Then
                        memoryStream.Dispose
                    End If
                End Try
            End Function

            '''<summary>Serializes current AllPScontexts object into an XML document</summary>
            '''<returns>string XML value</returns>
            Public Overridable Function Serialize() As String
                ' UTF-8 default; the result is the same text that Serialize(Encoding.UTF8) gives.
                Return Me.Serialize(System.Text.Encoding.UTF8)
            End Function

            '''<summary>Deserializes workflow markup into an AllPScontexts object</summary>
            '''<param name="xml">string workflow markup to deserialize</param>
            '''<param name="obj">Output AllPScontexts object</param>
            '''<param name="exception">output Exception value if deserialize failed</param>
            '''<returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
            Public Shared Function Deserialize(ByVal xml As String, ByRef obj As AllPScontexts, ByRef exception As System.Exception) As Boolean
                ' Because both ByRef outputs are reset first, a caller can test obj for Nothing
                ' after a false result.
                exception = Nothing
                obj = Nothing
                Try
                    ' Success sets obj and returns true; any failure jumps to the Catch.
                    obj = AllPScontexts.Deserialize(xml)
                    Return true
                Catch ex As System.Exception
                    ' The caught exception object is handed back unchanged. For XML errors,
                    ' XmlSerializer wraps the underlying cause as its InnerException.
                    exception = ex
                    Return false
                End Try
            End Function

            ''' <summary>
            ''' Convenience form that discards the exception detail.
            ''' </summary>
            Public Shared Function Deserialize(ByVal xml As String, ByRef obj As AllPScontexts) As Boolean
                Dim exception As System.Exception = Nothing
                Return AllPScontexts.Deserialize(xml, obj, exception)
            End Function

            Public Shared Function Deserialize(ByVal xml As String) As AllPScontexts
                Dim stringReader As System.IO.StringReader = Nothing
                Try
                    ' xml must not be Nothing; the StringReader constructor rejects it with
                    ' ArgumentNullException.
                    stringReader = New System.IO.StringReader(xml)
                    ' ProductStructureContext and Comment elements under the root fill the two
                    ' arrays. CType converts the Object that Deserialize returns into
                    ' AllPScontexts.
                    Return CType(AllPScontexts.Serializer.Deserialize(System.Xml.XmlReader.Create(stringReader)),AllPScontexts)
                Finally
                    ' Released on success and on failure alike.
                    If (Not (stringReader) Is Nothing) Then
                        stringReader.Dispose
                    End If
                End Try
            End Function

            '''<summary>Serializes current AllPScontexts object into file</summary>
            '''<param name="fileName">full path of outupt xml file</param>
            '''<param name="exception">output Exception value if failed</param>
            '''<returns>true if can serialize and save into file; otherwise, false</returns>
            Public Overridable Function SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As System.Exception) As Boolean
                ' exception is Nothing after a successful save.
                exception = Nothing
                Try
                    ' Delegates to the throwing overload; everything it throws is caught below.
                    Me.SaveToFile(fileName, encoding)
                    Return true
                Catch e As System.Exception
                    exception = e
                    Return false
                End Try
            End Function

            ''' <summary>
            ''' UTF-8 default for the Boolean form.
            ''' </summary>
            Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
                Return Me.SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
            End Function

            ''' <summary>
            ''' Throwing form with UTF-8.
            ''' </summary>
            Public Overridable Sub SaveToFile(ByVal fileName As String)
                Me.SaveToFile(fileName, System.Text.Encoding.UTF8)
            End Sub

            Public Overridable Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
                Dim streamWriter As System.IO.StreamWriter = Nothing
                Try
                    ' Serializing first leaves an existing file untouched if XML generation fails.
                    Dim xmlString As String = Me.Serialize(encoding)
                    ' The file is written in the encoding argument, which the XML declaration
                    ' names.
                    streamWriter = New System.IO.StreamWriter(fileName, false, encoding)
                    ' The document is written followed by a line terminator.
                    streamWriter.WriteLine(xmlString)
                    ' Close flushes and releases the file; the Finally Dispose covers the case
                    ' where WriteLine throws first.
                    streamWriter.Close
                Finally
                    If (Not (streamWriter) Is Nothing) Then
                        streamWriter.Dispose
                    End If
                End Try
            End Sub

            '''<summary>Deserializes xml markup from file into an AllPScontexts object</summary>
            '''<param name="fileName">string xml file to load and deserialize</param>
            '''<param name="encoding">Encoding of file</param>
            '''<param name="obj">Output AllPScontexts object</param>
            '''<param name="exception">output Exception value if deserialize failed</param>
            '''<returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
            Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As AllPScontexts, ByRef exception As System.Exception) As Boolean
                ' Both outputs are cleared, so a failure never leaves an earlier object in obj.
                exception = Nothing
                obj = Nothing
                Try
                    ' Any exception from opening, reading or parsing is caught below.
                    obj = AllPScontexts.LoadFromFile(fileName, encoding)
                    Return true
                Catch ex As System.Exception
                    ' The exception goes back to the caller instead of being thrown.
                    exception = ex
                    Return false
                End Try
            End Function

            ''' <summary>
            ''' UTF-8 default; the four-argument form does the catching.
            ''' </summary>
            Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As AllPScontexts, ByRef exception As System.Exception) As Boolean
                Return AllPScontexts.LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
            End Function

            ''' <summary>
            ''' Exception detail discarded.
            ''' </summary>
            Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As AllPScontexts) As Boolean
                Dim exception As System.Exception = Nothing
                Return AllPScontexts.LoadFromFile(fileName, obj, exception)
            End Function

            ''' <summary>
            ''' Throwing form with UTF-8.
            ''' </summary>
            Public Shared Function LoadFromFile(ByVal fileName As String) As AllPScontexts
                Return AllPScontexts.LoadFromFile(fileName, System.Text.Encoding.UTF8)
            End Function

            Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As AllPScontexts
                Dim file As System.IO.FileStream = Nothing
                Dim sr As System.IO.StreamReader = Nothing
                Try
                    ' Opening with FileMode.Open throws when the path does not exist or cannot be
                    ' read.
                    file = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                    ' A byte-order mark at the start of the file, if present, overrides the
                    ' encoding passed.
                    sr = New System.IO.StreamReader(file, encoding)
                    ' The whole content is read at once before parsing.
                    Dim xmlString As String = sr.ReadToEnd
                    ' Reader and file are closed before parsing, so the handle is not held during
                    ' Deserialize.
                    sr.Close
                    file.Close
                    ' The text goes through Deserialize(xml), so a root element other than
                    ' AllPScontexts fails there.
                    Return AllPScontexts.Deserialize(xmlString)
                Finally
                    ' On the success path these Dispose calls follow Close and change nothing;
                    ' they close the file when an earlier step throws.
                    If (Not (file) Is Nothing) Then
                        file.Dispose
                    End If
                    If (Not (sr) Is Nothing) Then
                        sr.Dispose
                    End If
                End Try
            End Function
        End Class

        <Serializable()> _
        <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
         System.ComponentModel.DesignerCategoryAttribute("code"),  _
         System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
         System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
        Partial Public Class AnalysisTemplateList

            ''' <summary>
            ''' Each item is written as a sibling AnalysisTemplate element under the root, with no
            ''' wrapping element. A Nothing array writes no AnalysisTemplate elements.
            ''' </summary>
            <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
            Private analysisTemplateField() As AnalysisTemplate

            ''' <summary>
            ''' Shared serializer for AnalysisTemplateList, created lazily by the Serializer
            ''' property.
            ''' </summary>
            Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

            '''<remarks/>
            <System.Xml.Serialization.XmlElementAttribute("AnalysisTemplate")>  _
            Public Property AnalysisTemplate() As AnalysisTemplate()
                Get
                    Return Me.analysisTemplateField
                End Get
                Set
                    Me.analysisTemplateField = value
                End Set
            End Property

            '''<remarks/>
            Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
                Get
                    ' The first use builds the serializer and later calls reuse it, so the
                    ' generation cost is paid once for this class.
                    If (sSerializer Is Nothing) Then
                        sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(AnalysisTemplateList))
                    End If
                    Return sSerializer
                End Get
            End Property

            '''<summary>Serializes current AnalysisTemplateList object into an XML document</summary>
            '''<returns>string XML value</returns>
            Public Overridable Function Serialize(ByVal encoding As System.Text.Encoding) As String
                ' Nothing until created, so Finally disposes only what exists.
                Dim streamReader As System.IO.StreamReader = Nothing
                Dim memoryStream As System.IO.MemoryStream = Nothing
                Try
                    memoryStream = New System.IO.MemoryStream
                    Dim xmlWriterSettings As System.Xml.XmlWriterSettings = New System.Xml.XmlWriterSettings
                    ' Sets the encoding for the bytes in the buffer; the same encoding reads them
                    ' back below.
                    xmlWriterSettings.Encoding = encoding
                    Dim xmlWriter As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(memoryStream, xmlWriterSettings)
                    ' Writes this list, with every AnalysisTemplate in the array as a child
                    ' element.
                    Serializer.Serialize(xmlWriter, Me)
                    ' Without this rewind, ReadToEnd would return an empty string.
                    memoryStream.Seek(0, System.IO.SeekOrigin.Begin)
                    streamReader = New System.IO.StreamReader(memoryStream, encoding)
                    ' The decoded string is returned, and Finally then disposes the reader and the
                    ' stream.
                    Return streamReader.ReadToEnd
                Finally
                    If (Not (streamReader) Is Nothing) Then
                        streamReader.Dispose
                    End If
                    If (Not (memoryStream) Is Nothing) Then
                        memoryStream.Dispose
                    End If
                End Try
            End Function

            '''<summary>Serializes current AnalysisTemplateList object into an XML document</summary>
            '''<returns>string XML value</returns>
            Public Overridable Function Serialize() As String
                ' UTF-8 default.
                Return Me.Serialize(System.Text.Encoding.UTF8)
            End Function

            '''<summary>Deserializes workflow markup into an AnalysisTemplateList object</summary>
            '''<param name="xml">string workflow markup to deserialize</param>
            '''<param name="obj">Output AnalysisTemplateList object</param>
            '''<param name="exception">output Exception value if deserialize failed</param>
            '''<returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
            Public Shared Function Deserialize(ByVal xml As String, ByRef obj As AnalysisTemplateList, ByRef exception As System.Exception) As Boolean
                ' Outputs are cleared before the attempt, so false always comes with obj as
                ' Nothing.
                exception = Nothing
                obj = Nothing
                Try
                    ' Failures of any type go to the Catch.
                    obj = AnalysisTemplateList.Deserialize(xml)
                    Return true
                Catch ex As System.Exception
                    exception = ex
                    Return false
                End Try
            End Function

            Public Shared Function Deserialize(ByVal xml As String, ByRef obj As AnalysisTemplateList) As Boolean
                Dim exception As System.Exception = Nothing
                ' Exception detail discarded; only the Boolean and obj reach the caller.
                Return AnalysisTemplateList.Deserialize(xml, obj, exception)
            End Function

            Public Shared Function Deserialize(ByVal xml As String) As AnalysisTemplateList
                Dim stringReader As System.IO.StringReader = Nothing
                Try
                    ' A Nothing xml throws ArgumentNullException here.
                    stringReader = New System.IO.StringReader(xml)
                    ' A root element other than AnalysisTemplateList in this class's namespace
                    ' makes Deserialize throw InvalidOperationException.
                    Return CType(AnalysisTemplateList.Serializer.Deserialize(System.Xml.XmlReader.Create(stringReader)),AnalysisTemplateList)
                Finally
                    If (Not (stringReader) Is Nothing) Then
                        stringReader.Dispose
                    End If
                End Try
            End Function

            '''<summary>Serializes current AnalysisTemplateList object into file</summary>
            '''<param name="fileName">full path of outupt xml file</param>
            '''<param name="exception">output Exception value if failed</param>
            '''<returns>true if can serialize and save into file; otherwise, false</returns>
            Public Overridable Function SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As System.Exception) As Boolean
                ' Cleared first, so it is Nothing after success.
                exception = Nothing
                Try
                    ' Every failure of the throwing overload becomes a false result below.
                    Me.SaveToFile(fileName, encoding)
                    Return true
                Catch e As System.Exception
                    exception = e
                    Return false
                End Try
            End Function

            Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
                ' UTF-8 default for the Boolean form.
                Return Me.SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
            End Function

            Public Overridable Sub SaveToFile(ByVal fileName As String)
                ' Throwing form with UTF-8.
                Me.SaveToFile(fileName, System.Text.Encoding.UTF8)
            End Sub

            Public Overridable Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
                Dim streamWriter As System.IO.StreamWriter = Nothing
                Try
                    ' Building the string first means a serialization error leaves any existing
                    ' file unchanged.
                    Dim xmlString As String = Me.Serialize(encoding)
                    ' The file is written in the encoding passed, and false overwrites any
                    ' existing file.
                    streamWriter = New System.IO.StreamWriter(fileName, false, encoding)
                    ' A trailing line terminator is added after the document.
                    streamWriter.WriteLine(xmlString)
                    ' Flushes and closes the file; the Dispose in Finally handles failures in
                    ' WriteLine.
                    streamWriter.Close
                Finally
                    If (Not (streamWriter) Is Nothing) Then
                        streamWriter.Dispose
                    End If
                End Try
            End Sub

            '''<summary>Deserializes xml markup from file into an AnalysisTemplateList object</summary>
            '''<param name="fileName">string xml file to load and deserialize</param>
            '''<param name="encoding">Encoding of file</param>
            '''<param name="obj">Output AnalysisTemplateList object</param>
            '''<param name="exception">output Exception value if deserialize failed</param>
            '''<returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
            Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As AnalysisTemplateList, ByRef exception As System.Exception) As Boolean
                ' Resets both outputs so a failed load cannot leave a stale object.
                exception = Nothing
                obj = Nothing
                Try
                    ' Opening, reading and parsing errors all end in the Catch.
                    obj = AnalysisTemplateList.LoadFromFile(fileName, encoding)
                    Return true
                Catch ex As System.Exception
                    ' The caught exception goes back through the ByRef argument.
                    exception = ex
                    Return false
                End Try
            End Function

            Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As AnalysisTemplateList, ByRef exception As System.Exception) As Boolean
                ' Assumes UTF-8.
                Return AnalysisTemplateList.LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
            End Function

            Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As AnalysisTemplateList) As Boolean
                Dim exception As System.Exception = Nothing
                ' Exception detail discarded.
                Return AnalysisTemplateList.LoadFromFile(fileName, obj, exception)
            End Function

            Public Shared Function LoadFromFile(ByVal fileName As String) As AnalysisTemplateList
                ' Throwing form with UTF-8.
                Return AnalysisTemplateList.LoadFromFile(fileName, System.Text.Encoding.UTF8)
            End Function

            Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As AnalysisTemplateList
                Dim file As System.IO.FileStream = Nothing
                Dim sr As System.IO.StreamReader = Nothing
                Try
                    ' Needs an existing file, opened read-only; a missing path throws
                    ' FileNotFoundException.
                    file = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                    ' A byte-order mark in the file takes precedence over the encoding passed.
                    sr = New System.IO.StreamReader(file, encoding)
                    ' Reads the whole file into memory at once.
                    Dim xmlString As String = sr.ReadToEnd
                    ' Closes both before parsing, so the file is free again before Deserialize
                    ' runs.
                    sr.Close
                    file.Close
                    ' Same parsing path and root-element rule as Deserialize(xml).
                    Return AnalysisTemplateList.Deserialize(xmlString)
                Finally
                    ' After Close these do nothing; they release the file when an earlier step
                    ' throws.
                    If (Not (file) Is Nothing) Then
                        file.Dispose
                    End If
                    If (Not (sr) Is Nothing) Then
                        sr.Dispose
                    End If
                End Try
            End Function
        End Class

        <Serializable()> _
        <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
         System.ComponentModel.DesignerCategoryAttribute("code"),  _
         System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
         System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
        Partial Public Class InspectionList

            ''' <summary>
            ''' Items are written as sibling Inspection elements directly under the root. A Nothing
            ''' array writes none.
            ''' </summary>
            <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
            Private inspectionField() As Inspection

            ''' <summary>
            ''' Per-class shared serializer, Nothing until the Serializer property first runs.
            ''' </summary>
            Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

            '''<remarks/>
            <System.Xml.Serialization.XmlElementAttribute("Inspection")>  _
            Public Property Inspection() As Inspection()
                Get
                    Return Me.inspectionField
                End Get
                Set
                    Me.inspectionField = value
                End Set
            End Property

            '''<remarks/>
            Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
                Get
                    ' Lazy creation: built on the first call and reused by every later Serialize,
                    ' Deserialize and LoadFromFile call.
                    If (sSerializer Is Nothing) Then
                        ' The serializer is tied to InspectionList, so only that root element is
                        ' accepted when reading.
                        sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(InspectionList))
                    End If
                    Return sSerializer
                End Get
            End Property

            '''<summary>Serializes current InspectionList object into an XML document</summary>
            '''<returns>string XML value</returns>
            Public Overridable Function Serialize(ByVal encoding As System.Text.Encoding) As String
                Dim streamReader As System.IO.StreamReader = Nothing
                Dim memoryStream As System.IO.MemoryStream = Nothing
                Try
                    memoryStream = New System.IO.MemoryStream
                    Dim xmlWriterSettings As System.Xml.XmlWriterSettings = New System.Xml.XmlWriterSettings
                    ' The encoding for the buffered bytes; it must match the StreamReader's
                    ' encoding below for the round trip to keep every character.
                    xmlWriterSettings.Encoding = encoding
                    Dim xmlWriter As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(memoryStream, xmlWriterSettings)
                    ' Serializes this list and every Inspection in the array.
                    Serializer.Serialize(xmlWriter, Me)
                    ' Moves back to the start so the reader sees the written bytes.
                    memoryStream.Seek(0, System.IO.SeekOrigin.Begin)
                    streamReader = New System.IO.StreamReader(memoryStream, encoding)
                    ' Returning inside Try; Finally still disposes both streams.
                    Return streamReader.ReadToEnd
                Finally
                    If (Not (streamReader) Is Nothing) Then
                        streamReader.Dispose
                    End If
                    If (Not (memoryStream) Is Nothing) Then
                        memoryStream.Dispose
                    End If
                End Try
            End Function

            '''<summary>Serializes current InspectionList object into an XML document</summary>
            '''<returns>string XML value</returns>
            Public Overridable Function Serialize() As String
                ' Defaults to UTF-8.
                Return Me.Serialize(System.Text.Encoding.UTF8)
            End Function

            '''<summary>Deserializes workflow markup into an InspectionList object</summary>
            '''<param name="xml">string workflow markup to deserialize</param>
            '''<param name="obj">Output InspectionList object</param>
            '''<param name="exception">output Exception value if deserialize failed</param>
            '''<returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
            Public Shared Function Deserialize(ByVal xml As String, ByRef obj As InspectionList, ByRef exception As System.Exception) As Boolean
                ' Cleared before the attempt.
                exception = Nothing
                obj = Nothing
                Try
                    ' Any exception from the string overload is caught below.
                    obj = InspectionList.Deserialize(xml)
                    Return true
                Catch ex As System.Exception
                    ' The exception is stored instead of thrown, and false is returned.
                    exception = ex
                    Return false
                End Try
            End Function

            Public Shared Function Deserialize(ByVal xml As String, ByRef obj As InspectionList) As Boolean
                Dim exception As System.Exception = Nothing
                ' Forwards with a local exception that is then dropped.
                Return InspectionList.Deserialize(xml, obj, exception)
            End Function

            Public Shared Function Deserialize(ByVal xml As String) As InspectionList
                Dim stringReader As System.IO.StringReader = Nothing
                Try
                    ' Throws ArgumentNullException when xml is Nothing.
                    stringReader = New System.IO.StringReader(xml)
                    ' Throws InvalidOperationException for malformed XML or a root element that is
                    ' not InspectionList; otherwise CType returns the typed object.
                    Return CType(InspectionList.Serializer.Deserialize(System.Xml.XmlReader.Create(stringReader)),InspectionList)
                Finally
                    ' Disposes the StringReader on every path.
                    If (Not (stringReader) Is Nothing) Then
                        stringReader.Dispose
                    End If
                End Try
            End Function

            '''<summary>Serializes current InspectionList object into file</summary>
            '''<param name="fileName">full path of outupt xml file</param>
            '''<param name="exception">output Exception value if failed</param>
            '''<returns>true if can serialize and save into file; otherwise, false</returns>
            Public Overridable Function SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As System.Exception) As Boolean
                ' Nothing after a successful save.
                exception = Nothing
                Try
                    ' All failures from the throwing overload are caught below.
                    Me.SaveToFile(fileName, encoding)
                    Return true
                Catch e As System.Exception
                    exception = e
                    Return false
                End Try
            End Function

            Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
                ' UTF-8 default.
                Return Me.SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
            End Function

            Public Overridable Sub SaveToFile(ByVal fileName As String)
                ' Throwing form with UTF-8.
                Me.SaveToFile(fileName, System.Text.Encoding.UTF8)
            End Sub

            Public Overridable Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
                Dim streamWriter As System.IO.StreamWriter = Nothing
                Try
                    ' The XML is generated before the file is opened, so an existing file survives
                    ' a serialization failure.
                    Dim xmlString As String = Me.Serialize(encoding)
                    ' The file is written in the encoding argument, which the XML declaration
                    ' names.
                    streamWriter = New System.IO.StreamWriter(fileName, false, encoding)
                    ' The document is written followed by a newline.
                    streamWriter.WriteLine(xmlString)
                    ' Flushes and releases the file; Finally covers an earlier exception.
                    streamWriter.Close
                Finally
                    If (Not (streamWriter) Is Nothing) Then
                        streamWriter.Dispose
                    End If
                End Try
            End Sub

            '''<summary>Deserializes xml markup from file into an InspectionList object</summary>
            '''<param name="fileName">string xml file to load and deserialize</param>
            '''<param name="encoding">Encoding of file</param>
            '''<param name="obj">Output InspectionList object</param>
            '''<param name="exception">output Exception value if deserialize failed</param>
            '''<returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
            Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As InspectionList, ByRef exception As System.Exception) As Boolean
                ' Resets the outputs before loading.
                exception = Nothing
                obj = Nothing
                Try
                    ' A missing file, a read failure or bad XML all land in the Catch.
                    obj = InspectionList.LoadFromFile(fileName, encoding)
                    Return true
                Catch ex As System.Exception
                    ' The exception goes back to the caller instead of being thrown.
                    exception = ex
                    Return false
                End Try
            End Function

            Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As InspectionList, ByRef exception As System.Exception) As Boolean
                ' UTF-8 default.
                Return InspectionList.LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
            End Function

            Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As InspectionList) As Boolean
                Dim exception As System.Exception = Nothing
                ' Exception detail dropped.
                Return InspectionList.LoadFromFile(fileName, obj, exception)
            End Function

            Public Shared Function LoadFromFile(ByVal fileName As String) As InspectionList
                ' Throwing form with UTF-8.
                Return InspectionList.LoadFromFile(fileName, System.Text.Encoding.UTF8)
            End Function

            Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As InspectionList
                Dim file As System.IO.FileStream = Nothing
                Dim sr As System.IO.StreamReader = Nothing
                Try
                    ' Read-only open of an existing file; FileMode.Open throws if it is absent.
                    file = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                    ' A byte-order mark, if present, decides the decoding ahead of the encoding
                    ' argument.
                    sr = New System.IO.StreamReader(file, encoding)
                    ' The entire file becomes one string.
                    Dim xmlString As String = sr.ReadToEnd
                    ' The handle is released before parsing.
                    sr.Close
                    file.Close
                    ' Parsed through Deserialize(xml), with its root-element check.
                    Return InspectionList.Deserialize(xmlString)
                Finally
                    ' Closes the file only when an earlier step threw; otherwise it was already
                    ' closed.
                    If (Not (file) Is Nothing) Then
                        file.Dispose
                    End If
                    If (Not (sr) Is Nothing) Then
                        sr.Dispose
                    End If
                End Try
            End Function
        End Class


        <Serializable()> _
        <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
         System.ComponentModel.DesignerCategoryAttribute("code"),  _
         System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
         System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
        Partial Public Class InspectionPlanList

            ''' <summary>
            ''' Items are written as sibling InspectionPlan elements under the root, with no
            ''' wrapping element.
            ''' </summary>
            <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
            Private inspectionPlanField() As InspectionPlan

            ''' <summary>
            ''' Shared serializer for InspectionPlanList, built lazily.
            ''' </summary>
            Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

            '''<remarks/>
            <System.Xml.Serialization.XmlElementAttribute("InspectionPlan")>  _
            Public Property InspectionPlan() As InspectionPlan()
                Get
                    Return Me.inspectionPlanField
                End Get
                Set
                    Me.inspectionPlanField = value
                End Set
            End Property

            '''<remarks/>
            Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
                Get
                    ' Built once on the first call and reused afterwards.
                    If (sSerializer Is Nothing) Then
                        ' Tied to InspectionPlanList, which becomes the only accepted root
                        ' element.
                        sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(InspectionPlanList))
                    End If
                    Return sSerializer
                End Get
            End Property

            '''<summary>Serializes current InspectionPlanList object into an XML document</summary>
            '''<returns>string XML value</returns>
            Public Overridable Function Serialize(ByVal encoding As System.Text.Encoding) As String
                Dim streamReader As System.IO.StreamReader = Nothing
                Dim memoryStream As System.IO.MemoryStream = Nothing
                Try
                    memoryStream = New System.IO.MemoryStream
                    Dim xmlWriterSettings As System.Xml.XmlWriterSettings = New System.Xml.XmlWriterSettings
                    ' The same encoding decodes the buffer below, so the characters come back
                    ' unchanged.
                    xmlWriterSettings.Encoding = encoding
                    Dim xmlWriter As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(memoryStream, xmlWriterSettings)
                    ' Writes this list and its InspectionPlan items.
                    Serializer.Serialize(xmlWriter, Me)
                    ' Rewinds; otherwise ReadToEnd would return an empty string.
                    memoryStream.Seek(0, System.IO.SeekOrigin.Begin)
                    streamReader = New System.IO.StreamReader(memoryStream, encoding)
                    ' The Finally block runs after this Return and disposes both streams.
                    Return streamReader.ReadToEnd
                Finally
                    If (Not (streamReader) Is Nothing) Then
                        streamReader.Dispose
                    End If
                    If (Not (memoryStream) Is Nothing) Then
                        memoryStream.Dispose
                    End If
                End Try
            End Function

            '''<summary>Serializes current InspectionPlanList object into an XML document</summary>
            '''<returns>string XML value</returns>
            Public Overridable Function Serialize() As String
                ' UTF-8 default.
                Return Me.Serialize(System.Text.Encoding.UTF8)
            End Function

            '''<summary>Deserializes workflow markup into an InspectionPlanList object</summary>
            '''<param name="xml">string workflow markup to deserialize</param>
            '''<param name="obj">Output InspectionPlanList object</param>
            '''<param name="exception">output Exception value if deserialize failed</param>
            '''<returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
            Public Shared Function Deserialize(ByVal xml As String, ByRef obj As InspectionPlanList, ByRef exception As System.Exception) As Boolean
                ' Cleared so a failure leaves obj as Nothing.
                exception = Nothing
                obj = Nothing
                Try
                    ' Failures of any kind go to the Catch.
                    obj = InspectionPlanList.Deserialize(xml)
                    Return true
                Catch ex As System.Exception
                    exception = ex
                    Return false
                End Try
            End Function

            Public Shared Function Deserialize(ByVal xml As String, ByRef obj As InspectionPlanList) As Boolean
                Dim exception As System.Exception = Nothing
                ' Exception detail discarded.
                Return InspectionPlanList.Deserialize(xml, obj, exception)
            End Function

            Public Shared Function Deserialize(ByVal xml As String) As InspectionPlanList
                Dim stringReader As System.IO.StringReader = Nothing
                Try
                    ' A Nothing xml throws ArgumentNullException here.
                    stringReader = New System.IO.StringReader(xml)
                    ' Malformed XML or a mismatched root element throws InvalidOperationException;
                    ' otherwise CType gives the typed list.
                    Return CType(InspectionPlanList.Serializer.Deserialize(System.Xml.XmlReader.Create(stringReader)), InspectionPlanList)
                Finally
                    ' Released whether or not Deserialize succeeded.
                    If (Not (stringReader) Is Nothing) Then
                        stringReader.Dispose
                    End If
                End Try
            End Function

            '''<summary>Serializes current InspectionPlanList object into file</summary>
            '''<param name="fileName">full path of outupt xml file</param>
            '''<param name="exception">output Exception value if failed</param>
            '''<returns>true if can serialize and save into file; otherwise, false</returns>
            Public Overridable Function SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As System.Exception) As Boolean
                ' Nothing after success.
                exception = Nothing
                Try
                    ' Any exception from the throwing overload becomes false below.
                    Me.SaveToFile(fileName, encoding)
                    Return true
                Catch e As System.Exception
                    exception = e
                    Return false
                End Try
            End Function

            Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
                ' UTF-8 default.
                Return Me.SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
            End Function

            Public Overridable Sub SaveToFile(ByVal fileName As String)
                ' Throwing form with UTF-8.
                Me.SaveToFile(fileName, System.Text.Encoding.UTF8)
            End Sub

            Public Overridable Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
                Dim streamWriter As System.IO.StreamWriter = Nothing
                Try
                    ' Serialization happens before the file is touched, so a failure here leaves
                    ' an existing file intact.
                    Dim xmlString As String = Me.Serialize(encoding)
                    ' The file is written in the encoding passed, and false replaces any
                    ' existing file.
                    streamWriter = New System.IO.StreamWriter(fileName, false, encoding)
                    ' The document is written plus a trailing newline.
                    streamWriter.WriteLine(xmlString)
                    ' Flushes and closes; the Finally Dispose only acts if WriteLine threw.
                    streamWriter.Close
                Finally
                    If (Not (streamWriter) Is Nothing) Then
                        streamWriter.Dispose
                    End If
                End Try
            End Sub

            '''<summary>Deserializes xml markup from file into an InspectionPlanList object</summary>
            '''<param name="fileName">string xml file to load and deserialize</param>
            '''<param name="encoding">Encoding of file</param>
            '''<param name="obj">Output InspectionPlanList object</param>
            '''<param name="exception">output Exception value if deserialize failed</param>
            '''<returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
            Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As InspectionPlanList, ByRef exception As System.Exception) As Boolean
                ' Outputs are reset before loading.
                exception = Nothing
                obj = Nothing
                Try
                    ' Errors from opening, reading or parsing are all caught below.
                    obj = InspectionPlanList.LoadFromFile(fileName, encoding)
                    Return true
                Catch ex As System.Exception
                    exception = ex
                    Return false
                End Try
            End Function

            Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As InspectionPlanList, ByRef exception As System.Exception) As Boolean
                ' UTF-8 default.
                Return InspectionPlanList.LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
            End Function

            Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As InspectionPlanList) As Boolean
                Dim exception As System.Exception = Nothing
                ' The exception is discarded.
                Return InspectionPlanList.LoadFromFile(fileName, obj, exception)
            End Function

            Public Shared Function LoadFromFile(ByVal fileName As String) As InspectionPlanList
                ' Throwing form with UTF-8.
                Return InspectionPlanList.LoadFromFile(fileName, System.Text.Encoding.UTF8)
            End Function

            Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As InspectionPlanList
                Dim file As System.IO.FileStream = Nothing
                Dim sr As System.IO.StreamReader = Nothing
                Try
                    ' Read-only open; a missing file throws FileNotFoundException.
                    file = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                    ' A byte-order mark in the file overrides the encoding argument.
                    sr = New System.IO.StreamReader(file, encoding)
                    ' Loads the whole file into one string.
                    Dim xmlString As String = sr.ReadToEnd
                    ' Releases the file before parsing.
                    sr.Close
                    file.Close
                    ' Uses Deserialize(xml), so the root must be InspectionPlanList.
                    Return InspectionPlanList.Deserialize(xmlString)
                Finally
                    ' These Dispose calls only close something when an earlier step threw before
                    ' Close ran.
                    If (Not (file) Is Nothing) Then
                        file.Dispose
                    End If
                    If (Not (sr) Is Nothing) Then
                        sr.Dispose
                    End If
                End Try
            End Function
        End Class
    End Namespace

End Namespace
