Option Strict On
Option Explicit On

Imports System.Xml.Serialization
Imports System.ComponentModel
Imports System.IO
Imports System.Text
Imports System.Xml


''' <summary>
''' Root of a document holding a flat sequence of InspectionProgram elements, all in the
''' inspection-plusplus namespace. Loading fails with an InvalidOperationException when the root
''' element has another name or namespace.
''' </summary>
<System.SerializableAttribute(),
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=False)>
Public Class InspectionProgramList

    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>
    Private inspectionProgramField() As InspectionProgram

    ''' <summary>
    ''' Each array item becomes its own InspectionProgram element directly under the root, with
    ''' no wrapping element. Nothing and an empty array produce the same output: a root with no
    ''' children.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("InspectionProgram")>
    Public Property InspectionProgram() As InspectionProgram()
        Get
            Return inspectionProgramField
        End Get
        Set(ByVal value As InspectionProgram())
            inspectionProgramField = value
        End Set
    End Property

#Region "Serialize/Deserialize"
    ''' <summary>
    ''' Serializes current object into an XML document
    ''' </summary>
    ''' <returns>string XML value</returns>
    Public Overridable Function Serialize(ByVal encoding As System.Text.Encoding) As String
        ' The document is first written as bytes in the chosen encoding and then read back
        ' into a string. The declaration at the top therefore names that encoding, even though
        ' the result is a .NET string.
        Dim xml As String
        Dim reader As StreamReader = Nothing
        Dim ms As MemoryStream = Nothing

        Try
            ' Serialize this instance into a MemoryStream
            ms = New MemoryStream()
            ' With default settings there is no indentation, so the whole document comes out
            ' on one line, preceded by an XML declaration.
            Dim settings As XmlWriterSettings = New XmlWriterSettings
            settings.Encoding = encoding
            Dim writer As XmlWriter = XmlWriter.Create(ms, settings)

            ' XmlSerializer also declares the xsi and xsd namespace prefixes on the root
            ' element.
            Serializer.Serialize(writer, Me)

            ' Reset the stream and read it into a StreamReader
            ms.Seek(0, SeekOrigin.Begin)
            ' After writing, the stream is positioned at its end, so the Seek above is what
            ' lets ReadToEnd return the document instead of an empty string. StreamReader
            ' decodes with the chosen encoding unless the stream starts with a byte-order mark,
            ' and it drops any mark, so the string begins at the declaration.
            reader = New StreamReader(ms, encoding)

            xml = reader.ReadToEnd()
        Finally
            ' Disposing the reader also disposes the memory stream, so the second Dispose
            ' below does nothing on the normal path.
            If Not (reader Is Nothing) Then
                reader.Dispose()
            End If

            If Not (ms Is Nothing) Then
                ms.Dispose()
            End If
        End Try

        Return xml
    End Function

    ''' <summary>
    ''' UTF-8 is the encoding for every overload that takes none.
    ''' </summary>
    Public Overridable Function Serialize() As String
        Return Serialize(System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Deserializes an XML document into an InspectionProgramList object.
    ''' </summary>
    ''' <param name="xml">XML string to deserialize</param>
    ''' <param name="obj">Output InspectionProgramList object</param>
    ''' <param name="exception">output Exception value if deserialize failed</param>
    ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As InspectionProgramList, ByRef exception As Exception) As Boolean
        ' Both outputs are cleared first. On failure obj is always Nothing and exception holds
        ' the cause; on success exception is Nothing.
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
    ''' The exception is discarded here; only the Boolean tells whether obj was filled.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As InspectionProgramList) As Boolean
        Dim exception As Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    Public Shared Function Deserialize(ByVal xml As String) As InspectionProgramList
        ' Throws on failure. A Nothing xml gives ArgumentNullException. Empty, malformed or
        ' mismatched XML gives InvalidOperationException, with the parse or mapping error as
        ' its inner exception.
        Dim stringReader As StringReader = Nothing
        Try
            stringReader = New StringReader(xml)
            ' The text is already decoded, so any encoding named in its declaration is not
            ' used. XmlReader.Create rejects a DOCTYPE by default, so input that has one
            ' fails.
            Return CType(Serializer.Deserialize(XmlReader.Create(stringReader)), InspectionProgramList)
        Finally
            If Not (stringReader Is Nothing) Then
                stringReader.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Serializes current object into file
    ''' </summary>
    ''' <param name="fileName">full path of output xml file</param>
    ''' <param name="exception">output Exception value if failed</param>
    ''' <returns>true if can serialize and save into file; otherwise, false</returns>
    Public Overridable Function SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As Exception) As Boolean
        ' Any failure while serializing or writing is returned in exception instead of being
        ' thrown.
        exception = Nothing
        Try
            SaveToFile(fileName, encoding)
            Return True
        Catch e As Exception
            exception = e
            Return False
        End Try
    End Function

    Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
        Return SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function

    ''' <summary>
    ''' All SaveToFile overloads end in SaveToFile(fileName, encoding), so overriding that one
    ''' changes the behaviour of all of them.
    ''' </summary>
    Public Overridable Sub SaveToFile(ByVal fileName As String)
        SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub

    Public Overridable Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
        Dim streamWriter As StreamWriter = Nothing
        Try
            ' Serialization runs before the file is opened, so a failure here leaves any
            ' existing file as it was.
            Dim xml As String = Serialize(encoding)

            ' False means an existing file is overwritten, not appended to; a missing file is
            ' created. The file is written in the chosen encoding, with any byte-order mark it defines.
            streamWriter = New StreamWriter(fileName, False, encoding)

            ' WriteLine adds a line break after the closing root tag.
            streamWriter.WriteLine(xml)
            streamWriter.Close()
        Finally
            ' After Close this Dispose does nothing; it only releases the file when writing
            ' throws.
            If Not (streamWriter Is Nothing) Then
                streamWriter.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Deserializes xml markup from file into an InspectionProgramList object
    ''' </summary>
    ''' <param name="fileName">Full path of input xml file</param>
    ''' <param name="exception">output Exception value if failed</param>
    ''' <returns>true if can read file and deserialize the object; otherwise, false</returns>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As InspectionProgramList, ByRef exception As Exception) As Boolean
        ' Both outputs are cleared first, so obj stays Nothing when opening, reading or
        ' parsing fails.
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As InspectionProgramList, ByRef exception As Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    ''' <summary>
    ''' The exception is discarded; only the Boolean reports success.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As InspectionProgramList) As Boolean
        Dim exception As Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String) As InspectionProgramList
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As InspectionProgramList
        ' Opening throws FileNotFoundException when the file is missing. The file is opened
        ' read-only.
        Dim file As FileStream = Nothing
        Dim sr As StreamReader = Nothing
        Try
            file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            ' The given encoding applies only when the file has no byte-order mark; a mark in
            ' the file takes precedence.
            sr = New StreamReader(file, encoding)
            ' The whole file is read into memory and both streams are closed before parsing,
            ' so the file is not held open during deserialization.
            Dim xml As String = sr.ReadToEnd()
            sr.Close()
            file.Close()

            ' Parse failures surface as they do in Deserialize(xml).
            Return Deserialize(xml)
        Finally
            ' On the normal path both streams are already closed and these calls do nothing.
            ' They matter only when opening or reading throws.
            If (Not file Is Nothing) Then
                file.Dispose()
            End If

            If (Not sr Is Nothing) Then
                sr.Dispose()
            End If
        End Try
    End Function

    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            ' Built on first use, then shared by every instance of this class for the life of
            ' the process.
            If sSerializer Is Nothing Then
                sSerializer = New XmlSerializer(GetType(InspectionProgramList))
            End If
            Return sSerializer
        End Get
    End Property

    Private Shared sSerializer As XmlSerializer
#End Region

End Class

''' <summary>
''' Root of a document holding a flat sequence of InspectionTask elements in the
''' inspection-plusplus namespace. A root with any other name or namespace fails to load.
''' </summary>
<System.SerializableAttribute(),
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=False)>
Public Class InspectionTaskList

    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>
    Private inspectionTaskField() As InspectionTask

    ''' <summary>
    ''' Items are written as repeated InspectionTask elements directly under the root. Nothing
    ''' and an empty array both give a root with no children.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("InspectionTask")>
    Public Property InspectionTask() As InspectionTask()
        Get
            Return inspectionTaskField
        End Get
        Set(ByVal value As InspectionTask())
            inspectionTaskField = value
        End Set
    End Property

#Region "Serialize/Deserialize"
    ''' <summary>
    ''' Serializes current object into an XML document
    ''' </summary>
    ''' <returns>string XML value</returns>
    Public Overridable Function Serialize(ByVal encoding As System.Text.Encoding) As String
        ' Written as bytes in the chosen encoding and read back as a string, so the
        ' declaration names that encoding.
        Dim xml As String
        Dim reader As StreamReader = Nothing
        Dim ms As MemoryStream = Nothing

        Try
            ' Serialize this instance into a MemoryStream
            ms = New MemoryStream()
            Dim settings As XmlWriterSettings = New XmlWriterSettings
            settings.Encoding = encoding
            Dim writer As XmlWriter = XmlWriter.Create(ms, settings)

            Serializer.Serialize(writer, Me)

            ' Reset the stream and read it into a StreamReader
            ms.Seek(0, SeekOrigin.Begin)
            ' The Seek above rewinds the stream the writer left at its end; without it the
            ' result would be empty. StreamReader decodes with the chosen encoding unless a
            ' byte-order mark says otherwise, and strips the mark.
            reader = New StreamReader(ms, encoding)

            xml = reader.ReadToEnd()
        Finally
            If Not (reader Is Nothing) Then
                reader.Dispose()
            End If

            If Not (ms Is Nothing) Then
                ms.Dispose()
            End If
        End Try

        Return xml
    End Function

    Public Overridable Function Serialize() As String
        Return Serialize(System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Deserializes an XML document into an InspectionTaskList object.
    ''' </summary>
    ''' <param name="xml">XML string to deserialize</param>
    ''' <param name="obj">Output InspectionTaskList object</param>
    ''' <param name="exception">output Exception value if deserialize failed</param>
    ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As InspectionTaskList, ByRef exception As Exception) As Boolean
        ' Outputs are cleared first, so a failed call always leaves obj Nothing and exception
        ' set.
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

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As InspectionTaskList) As Boolean
        Dim exception As Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    Public Shared Function Deserialize(ByVal xml As String) As InspectionTaskList
        ' Throws ArgumentNullException for Nothing and InvalidOperationException for empty,
        ' malformed or mismatched XML.
        Dim stringReader As StringReader = Nothing
        Try
            stringReader = New StringReader(xml)
            ' Characters are already decoded here, so the declared encoding is ignored; a
            ' DOCTYPE is rejected by default.
            Return CType(Serializer.Deserialize(XmlReader.Create(stringReader)), InspectionTaskList)
        Finally
            If Not (stringReader Is Nothing) Then
                stringReader.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Serializes current object into file
    ''' </summary>
    ''' <param name="fileName">full path of output xml file</param>
    ''' <param name="exception">output Exception value if failed</param>
    ''' <returns>true if can serialize and save into file; otherwise, false</returns>
    Public Overridable Function SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As Exception) As Boolean
        exception = Nothing
        Try
            SaveToFile(fileName, encoding)
            Return True
        Catch e As Exception
            exception = e
            Return False
        End Try
    End Function

    Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
        Return SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function

    ''' <summary>
    ''' Every SaveToFile overload ends in SaveToFile(fileName, encoding), so an override there
    ''' affects them all.
    ''' </summary>
    Public Overridable Sub SaveToFile(ByVal fileName As String)
        SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub

    Public Overridable Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
        Dim streamWriter As StreamWriter = Nothing
        Try
            ' Serializing before opening the file means a serialization failure does not
            ' truncate an existing file.
            Dim xml As String = Serialize(encoding)

            ' Overwrites or creates the file in the chosen encoding, with any byte-order mark
            ' it defines, and ends with a line break.
            streamWriter = New StreamWriter(fileName, False, encoding)

            streamWriter.WriteLine(xml)
            streamWriter.Close()
        Finally
            If Not (streamWriter Is Nothing) Then
                streamWriter.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Deserializes xml markup from file into an InspectionTaskList object
    ''' </summary>
    ''' <param name="fileName">Full path of input xml file</param>
    ''' <param name="exception">output Exception value if failed</param>
    ''' <returns>true if can read file and deserialize the object; otherwise, false</returns>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As InspectionTaskList, ByRef exception As Exception) As Boolean
        ' Clears both outputs so that a failed open, read or parse leaves obj Nothing.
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As InspectionTaskList, ByRef exception As Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As InspectionTaskList) As Boolean
        Dim exception As Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String) As InspectionTaskList
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As InspectionTaskList
        Dim file As FileStream = Nothing
        Dim sr As StreamReader = Nothing
        Try
            ' A missing file throws FileNotFoundException; access is read-only.
            file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            ' A byte-order mark in the file overrides the encoding argument.
            sr = New StreamReader(file, encoding)
            ' The file is fully read and closed before parsing starts.
            Dim xml As String = sr.ReadToEnd()
            sr.Close()
            file.Close()

            Return Deserialize(xml)
        Finally
            If (Not file Is Nothing) Then
                file.Dispose()
            End If

            If (Not sr Is Nothing) Then
                sr.Dispose()
            End If
        End Try
    End Function

    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            ' Created on first use and shared by all instances for the life of the process.
            If sSerializer Is Nothing Then
                sSerializer = New XmlSerializer(GetType(InspectionTaskList))
            End If
            Return sSerializer
        End Get
    End Property

    Private Shared sSerializer As XmlSerializer
#End Region

End Class

''' <summary>
''' Root of a document holding a flat sequence of KeyValueOperator elements in the
''' inspection-plusplus namespace. A root with another name or namespace fails to load.
''' </summary>
<System.SerializableAttribute(),
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=False)>
Public Class KeyValueOperatorList

    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>
    Private keyValueOperatorField() As KeyValueOperator

    ''' <summary>
    ''' Each item is its own KeyValueOperator element under the root, with no wrapper. Nothing
    ''' and an empty array serialize the same way.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("KeyValueOperator")>
    Public Property KeyValueOperator() As KeyValueOperator()
        Get
            Return keyValueOperatorField
        End Get
        Set(ByVal value As KeyValueOperator())
            keyValueOperatorField = value
        End Set
    End Property

#Region "Serialize/Deserialize"
    ''' <summary>
    ''' Serializes current object into an XML document
    ''' </summary>
    ''' <returns>string XML value</returns>
    Public Overridable Function Serialize(ByVal encoding As System.Text.Encoding) As String
        ' Bytes are written in the chosen encoding and decoded back, so the declaration names
        ' that encoding.
        Dim xml As String
        Dim reader As StreamReader = Nothing
        Dim ms As MemoryStream = Nothing

        Try
            ' Serialize this instance into a MemoryStream
            ms = New MemoryStream()
            Dim settings As XmlWriterSettings = New XmlWriterSettings
            settings.Encoding = encoding
            Dim writer As XmlWriter = XmlWriter.Create(ms, settings)

            Serializer.Serialize(writer, Me)

            ' Reset the stream and read it into a StreamReader
            ms.Seek(0, SeekOrigin.Begin)
            ' Reading starts at the beginning only because of the Seek above. The reader decodes
            ' with the chosen encoding unless a byte-order mark is present, and strips the mark.
            reader = New StreamReader(ms, encoding)

            xml = reader.ReadToEnd()
        Finally
            If Not (reader Is Nothing) Then
                reader.Dispose()
            End If

            If Not (ms Is Nothing) Then
                ms.Dispose()
            End If
        End Try

        Return xml
    End Function

    Public Overridable Function Serialize() As String
        Return Serialize(System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Deserializes an XML document into a KeyValueOperatorList object.
    ''' </summary>
    ''' <param name="xml">XML string to deserialize</param>
    ''' <param name="obj">Output KeyValueOperatorList object</param>
    ''' <param name="exception">output Exception value if deserialize failed</param>
    ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As KeyValueOperatorList, ByRef exception As Exception) As Boolean
        ' Outputs are reset before the attempt, so failure always means obj is Nothing and
        ' exception is set.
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

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As KeyValueOperatorList) As Boolean
        Dim exception As Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    Public Shared Function Deserialize(ByVal xml As String) As KeyValueOperatorList
        ' Nothing input throws ArgumentNullException; empty, malformed or mismatched XML
        ' throws InvalidOperationException.
        Dim stringReader As StringReader = Nothing
        Try
            stringReader = New StringReader(xml)
            ' The encoding named in the declaration is not used for already-decoded text, and
            ' a DOCTYPE makes the read fail.
            Return CType(Serializer.Deserialize(XmlReader.Create(stringReader)), KeyValueOperatorList)
        Finally
            If Not (stringReader Is Nothing) Then
                stringReader.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Serializes current object into file
    ''' </summary>
    ''' <param name="fileName">full path of output xml file</param>
    ''' <param name="exception">output Exception value if failed</param>
    ''' <returns>true if can serialize and save into file; otherwise, false</returns>
    Public Overridable Function SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As Exception) As Boolean
        exception = Nothing
        Try
            SaveToFile(fileName, encoding)
            Return True
        Catch e As Exception
            exception = e
            Return False
        End Try
    End Function

    Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
        Return SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function

    ''' <summary>
    ''' All SaveToFile overloads route to SaveToFile(fileName, encoding), so overriding it
    ''' changes every one of them.
    ''' </summary>
    Public Overridable Sub SaveToFile(ByVal fileName As String)
        SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub

    Public Overridable Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
        Dim streamWriter As StreamWriter = Nothing
        Try
            ' Serialization happens before the file is opened, so an existing file survives a
            ' serialization failure.
            Dim xml As String = Serialize(encoding)

            ' Replaces any existing file; the output is in the chosen encoding, with any
            ' byte-order mark it defines, and ends with a line break.
            streamWriter = New StreamWriter(fileName, False, encoding)

            streamWriter.WriteLine(xml)
            streamWriter.Close()
        Finally
            If Not (streamWriter Is Nothing) Then
                streamWriter.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Deserializes xml markup from file into a KeyValueOperatorList object
    ''' </summary>
    ''' <param name="fileName">Full path of input xml file</param>
    ''' <param name="exception">output Exception value if failed</param>
    ''' <returns>true if can read file and deserialize the object; otherwise, false</returns>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As KeyValueOperatorList, ByRef exception As Exception) As Boolean
        ' A failed open, read or parse leaves obj Nothing because it is cleared here first.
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As KeyValueOperatorList, ByRef exception As Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As KeyValueOperatorList) As Boolean
        Dim exception As Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String) As KeyValueOperatorList
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As KeyValueOperatorList
        Dim file As FileStream = Nothing
        Dim sr As StreamReader = Nothing
        Try
            ' Throws FileNotFoundException when the file does not exist; opened for reading
            ' only.
            file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            ' The encoding argument is used only when the file carries no byte-order mark.
            sr = New StreamReader(file, encoding)
            ' The whole file is buffered and the streams closed before parsing.
            Dim xml As String = sr.ReadToEnd()
            sr.Close()
            file.Close()

            Return Deserialize(xml)
        Finally
            If (Not file Is Nothing) Then
                file.Dispose()
            End If

            If (Not sr Is Nothing) Then
                sr.Dispose()
            End If
        End Try
    End Function

    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            ' Built on first use and then reused by every instance for the rest of the
            ' process.
            If sSerializer Is Nothing Then
                sSerializer = New XmlSerializer(GetType(KeyValueOperatorList))
            End If
            Return sSerializer
        End Get
    End Property

    Private Shared sSerializer As XmlSerializer
#End Region

End Class


''' <summary>
''' Root of a document holding a flat sequence of KeyValuePair elements in the
''' inspection-plusplus namespace. Any other root name or namespace fails to load.
''' </summary>
<System.SerializableAttribute(),
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=False)>
Public Class KeyValueList

    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>
    Private keyValuePairField() As KeyValuePair

    ''' <summary>
    ''' Items become repeated KeyValuePair elements directly under the root. Nothing and an
    ''' empty array both yield an empty root.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("KeyValuePair")>
    Public Property KeyValuePair() As KeyValuePair()
        Get
            Return keyValuePairField
        End Get
        Set(ByVal value As KeyValuePair())
            keyValuePairField = value
        End Set
    End Property

#Region "Serialize/Deserialize"
    ''' <summary>
    ''' Serializes current object into an XML document
    ''' </summary>
    ''' <returns>string XML value</returns>
    Public Overridable Function Serialize(ByVal encoding As System.Text.Encoding) As String
        ' The text is produced as bytes in the chosen encoding and decoded back, so the
        ' declaration names that encoding.
        Dim xml As String
        Dim reader As StreamReader = Nothing
        Dim ms As MemoryStream = Nothing

        Try
            ' Serialize this instance into a MemoryStream
            ms = New MemoryStream()
            Dim settings As XmlWriterSettings = New XmlWriterSettings
            settings.Encoding = encoding
            Dim writer As XmlWriter = XmlWriter.Create(ms, settings)

            Serializer.Serialize(writer, Me)

            ' Reset the stream and read it into a StreamReader
            ms.Seek(0, SeekOrigin.Begin)
            ' Without the Seek above, reading would start at the end and return nothing. The
            ' chosen encoding is used unless a byte-order mark is present, and any mark is removed.
            reader = New StreamReader(ms, encoding)

            xml = reader.ReadToEnd()
        Finally
            If Not (reader Is Nothing) Then
                reader.Dispose()
            End If

            If Not (ms Is Nothing) Then
                ms.Dispose()
            End If
        End Try

        Return xml
    End Function

    Public Overridable Function Serialize() As String
        Return Serialize(System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Deserializes an XML document into a KeyValueList object.
    ''' </summary>
    ''' <param name="xml">XML string to deserialize</param>
    ''' <param name="obj">Output KeyValueList object</param>
    ''' <param name="exception">output Exception value if deserialize failed</param>
    ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As KeyValueList, ByRef exception As Exception) As Boolean
        ' Both outputs are reset first, so a false return always comes with obj Nothing.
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

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As KeyValueList) As Boolean
        Dim exception As Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    Public Shared Function Deserialize(ByVal xml As String) As KeyValueList
        ' Nothing throws ArgumentNullException; empty, malformed or mismatched XML throws
        ' InvalidOperationException.
        Dim stringReader As StringReader = Nothing
        Try
            stringReader = New StringReader(xml)
            ' The declared encoding is ignored for this already-decoded text, and a DOCTYPE
            ' causes failure.
            Return CType(Serializer.Deserialize(XmlReader.Create(stringReader)), KeyValueList)
        Finally
            If Not (stringReader Is Nothing) Then
                stringReader.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Serializes current object into file
    ''' </summary>
    ''' <param name="fileName">full path of output xml file</param>
    ''' <param name="exception">output Exception value if failed</param>
    ''' <returns>true if can serialize and save into file; otherwise, false</returns>
    Public Overridable Function SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As Exception) As Boolean
        exception = Nothing
        Try
            SaveToFile(fileName, encoding)
            Return True
        Catch e As Exception
            exception = e
            Return False
        End Try
    End Function

    Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
        Return SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function

    ''' <summary>
    ''' Every SaveToFile overload goes through SaveToFile(fileName, encoding), so an override
    ''' there applies to all of them.
    ''' </summary>
    Public Overridable Sub SaveToFile(ByVal fileName As String)
        SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub

    Public Overridable Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
        Dim streamWriter As StreamWriter = Nothing
        Try
            ' An existing file is touched only after serialization has succeeded.
            Dim xml As String = Serialize(encoding)

            ' Overwrites or creates the file in the chosen encoding; WriteLine adds a
            ' trailing line break.
            streamWriter = New StreamWriter(fileName, False, encoding)

            streamWriter.WriteLine(xml)
            streamWriter.Close()
        Finally
            If Not (streamWriter Is Nothing) Then
                streamWriter.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Deserializes xml markup from file into a KeyValueList object
    ''' </summary>
    ''' <param name="fileName">Full path of input xml file</param>
    ''' <param name="exception">output Exception value if failed</param>
    ''' <returns>true if can read file and deserialize the object; otherwise, false</returns>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As KeyValueList, ByRef exception As Exception) As Boolean
        ' Cleared up front so that obj is Nothing whenever false is returned.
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As KeyValueList, ByRef exception As Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As KeyValueList) As Boolean
        Dim exception As Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String) As KeyValueList
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As KeyValueList
        Dim file As FileStream = Nothing
        Dim sr As StreamReader = Nothing
        Try
            ' A missing file throws FileNotFoundException; access is read-only.
            file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            ' A byte-order mark in the file wins over the encoding argument.
            sr = New StreamReader(file, encoding)
            ' The file is read completely and closed before parsing.
            Dim xml As String = sr.ReadToEnd()
            sr.Close()
            file.Close()

            Return Deserialize(xml)
        Finally
            If (Not file Is Nothing) Then
                file.Dispose()
            End If

            If (Not sr Is Nothing) Then
                sr.Dispose()
            End If
        End Try
    End Function

    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            ' Created once on first use and shared by all instances for the life of the
            ' process.
            If sSerializer Is Nothing Then
                sSerializer = New XmlSerializer(GetType(KeyValueList))
            End If
            Return sSerializer
        End Get
    End Property

    Private Shared sSerializer As XmlSerializer
#End Region

End Class


''' <summary>
''' A single key, operator and value triple. It can be a document root on its own or an item
''' inside KeyValueOperatorList, in the same namespace either way.
''' </summary>
<System.SerializableAttribute(),
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=False)>
Public Class KeyValueOperator

    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>
    Private keyField As String

    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>
    Private operatorField As String

    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>
    Private valueField As String

    ''' <summary>
    ''' Properties without attributes are written as child elements named Key, Operator and
    ''' Value, in declaration order. A property left Nothing writes no element.
    ''' </summary>
    Public Property Key() As String
        Get
            Return keyField
        End Get
        Set(ByVal value As String)
            keyField = value
        End Set
    End Property

    ''' <summary>
    ''' The brackets only escape the Visual Basic keyword; the element name is still Operator.
    ''' </summary>
    Public Property [Operator]() As String
        Get
            Return operatorField
        End Get
        Set(ByVal value As String)
            operatorField = value
        End Set
    End Property

    Public Property Value() As String
        Get
            Return valueField
        End Get
        Set(ByVal value As String)
            valueField = value
        End Set
    End Property

#Region "Serialize/Deserialize"
    ''' <summary>
    ''' Serializes current object into an XML document
    ''' </summary>
    ''' <returns>string XML value</returns>
    Public Overridable Function Serialize(ByVal encoding As System.Text.Encoding) As String
        ' Written as bytes in the chosen encoding and read back, so the declaration at the top
        ' names that encoding.
        Dim xml As String
        Dim reader As StreamReader = Nothing
        Dim ms As MemoryStream = Nothing

        Try
            ' Serialize this instance into a MemoryStream
            ms = New MemoryStream()
            Dim settings As XmlWriterSettings = New XmlWriterSettings
            settings.Encoding = encoding
            Dim writer As XmlWriter = XmlWriter.Create(ms, settings)

            Serializer.Serialize(writer, Me)

            ' Reset the stream and read it into a StreamReader
            ms.Seek(0, SeekOrigin.Begin)
            ' The Seek above is what makes ReadToEnd return the document. Decoding uses the
            ' chosen encoding unless a byte-order mark says otherwise, and the mark is dropped.
            reader = New StreamReader(ms, encoding)

            xml = reader.ReadToEnd()
        Finally
            If Not (reader Is Nothing) Then
                reader.Dispose()
            End If

            If Not (ms Is Nothing) Then
                ms.Dispose()
            End If
        End Try

        Return xml
    End Function

    Public Overridable Function Serialize() As String
        Return Serialize(System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Deserializes an XML document into a KeyValueOperator object.
    ''' </summary>
    ''' <param name="xml">XML string to deserialize</param>
    ''' <param name="obj">Output KeyValueOperator object</param>
    ''' <param name="exception">output Exception value if deserialize failed</param>
    ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As KeyValueOperator, ByRef exception As Exception) As Boolean
        ' Outputs are cleared first, so a false return always leaves obj Nothing and exception
        ' set.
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

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As KeyValueOperator) As Boolean
        Dim exception As Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    Public Shared Function Deserialize(ByVal xml As String) As KeyValueOperator
        ' Throws ArgumentNullException for Nothing and InvalidOperationException for empty,
        ' malformed or mismatched XML, including a root other than KeyValueOperator.
        Dim stringReader As StringReader = Nothing
        Try
            stringReader = New StringReader(xml)
            Return CType(Serializer.Deserialize(XmlReader.Create(stringReader)), KeyValueOperator)
        Finally
            If Not (stringReader Is Nothing) Then
                stringReader.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Serializes current object into file
    ''' </summary>
    ''' <param name="fileName">full path of output xml file</param>
    ''' <param name="exception">output Exception value if failed</param>
    ''' <returns>true if can serialize and save into file; otherwise, false</returns>
    Public Overridable Function SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As Exception) As Boolean
        exception = Nothing
        Try
            SaveToFile(fileName, encoding)
            Return True
        Catch e As Exception
            exception = e
            Return False
        End Try
    End Function

    Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
        Return SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function

    Public Overridable Sub SaveToFile(ByVal fileName As String)
        SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub

    ''' <summary>
    ''' Every SaveToFile overload funnels here, so an override of this one changes all of them.
    ''' </summary>
    Public Overridable Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
        Dim streamWriter As StreamWriter = Nothing
        Try
            ' Serializing first means a failure leaves an existing file untouched.
            Dim xml As String = Serialize(encoding)

            ' Overwrites or creates the file in the chosen encoding, with any byte-order mark
            ' it defines, ending with a line break.
            streamWriter = New StreamWriter(fileName, False, encoding)

            streamWriter.WriteLine(xml)
            streamWriter.Close()
        Finally
            If Not (streamWriter Is Nothing) Then
                streamWriter.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Deserializes xml markup from file into a KeyValueOperator object
    ''' </summary>
    ''' <param name="fileName">Full path of input xml file</param>
    ''' <param name="exception">output Exception value if failed</param>
    ''' <returns>true if can read file and deserialize the object; otherwise, false</returns>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As KeyValueOperator, ByRef exception As Exception) As Boolean
        ' Cleared first so that obj is Nothing on any failure.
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As KeyValueOperator, ByRef exception As Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As KeyValueOperator) As Boolean
        Dim exception As Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String) As KeyValueOperator
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As KeyValueOperator
        Dim file As FileStream = Nothing
        Dim sr As StreamReader = Nothing
        Try
            ' A missing file throws FileNotFoundException; access is read-only.
            file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            ' A byte-order mark in the file overrides the encoding argument.
            sr = New StreamReader(file, encoding)
            ' The file is read fully and closed before parsing begins.
            Dim xml As String = sr.ReadToEnd()
            sr.Close()
            file.Close()

            Return Deserialize(xml)
        Finally
            If (Not file Is Nothing) Then
                file.Dispose()
            End If

            If (Not sr Is Nothing) Then
                sr.Dispose()
            End If
        End Try
    End Function

    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            ' Created on first use and shared by all instances for the life of the process.
            If sSerializer Is Nothing Then
                sSerializer = New XmlSerializer(GetType(KeyValueOperator))
            End If
            Return sSerializer
        End Get
    End Property

    Private Shared sSerializer As XmlSerializer
#End Region

End Class
