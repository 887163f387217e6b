Option Strict Off
Option Explicit On
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO
Imports System.Text
Imports System.ComponentModel

''' <remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class Generic_IPE_Type
    Inherits IppDMSentity
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private codeField() As DisplayID
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private generic_Attribute_TypeField() As Generic_Attribute_Type
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private iPE_GenericField As IPE_Generic
    
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
    
    '''<remarks/>
    <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=false)>  _
    Public Property Code() As DisplayID()
        Get
            Return Me.codeField
        End Get
        Set
            Me.codeField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("Generic_Attribute_Type")>  _
    Public Property Generic_Attribute_Type() As Generic_Attribute_Type()
        Get
            Return Me.generic_Attribute_TypeField
        End Get
        Set
            Me.generic_Attribute_TypeField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property IPE_Generic() As IPE_Generic
        Get
            Return Me.iPE_GenericField
        End Get
        Set
            Me.iPE_GenericField = value
        End Set
    End Property
    
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            ' The serializer is built on first use and then shared by every call. Building an
            ' XmlSerializer is costly because it generates serialization code for the type.
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Generic_IPE_Type))
            End If
            Return sSerializer
        End Get
    End Property
    
#Region "Serialize/Deserialize"
    ''' <summary>
    ''' Serializes current Generic_IPE_Type object into an XML document
    ''' </summary>
    ''' <returns>string XML value</returns>
    Public Overridable Shadows Function Serialize(ByVal encoding As System.Text.Encoding) As String
        Dim streamReader As StreamReader = Nothing
        Dim memoryStream As MemoryStream = Nothing
        Try
            memoryStream = New MemoryStream()
            Dim settings = New XmlWriterSettings
            settings.Encoding = encoding

            Dim xmlWriter As XmlWriter = XmlWriter.Create(memoryStream, settings)

            Serializer.Serialize(xmlWriter, Me)
            ' XmlSerializer.Serialize flushes the writer and leaves the stream position at the
            ' end, so the stream must be rewound before the reader can see the written bytes.
            memoryStream.Seek(0, SeekOrigin.Begin)
            ' The encoding is given here: the reader uses a byte order mark if there is one and
            ' that encoding otherwise. The returned text keeps the XML declaration that names
            ' the chosen encoding.
            streamReader = New StreamReader(memoryStream, encoding)
            Dim xmlString = streamReader.ReadToEnd()
            Return xmlString
        Finally
            If (Not (streamReader) Is Nothing) Then
                streamReader.Dispose()
            End If
            If (Not (memoryStream) Is Nothing) Then
                memoryStream.Dispose()
            End If
        End Try
    End Function
    Public Overridable Shadows Function Serialize() As String
        Return Serialize(System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Deserializes workflow markup into an Generic_IPE_Type object
    ''' </summary>
    ''' <param name="xml">string workflow markup to deserialize</param>
    ''' <param name="obj">Output Generic_IPE_Type object</param>
    ''' <param name="exception">output Exception value if deserialize failed</param>
    ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Generic_IPE_Type, ByRef exception As Exception) As Boolean
        ' Both outputs are reset first. On failure obj is Nothing and exception holds what was
        ' caught, never a value left by the caller.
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
    ''' The exception is dropped, so only the Boolean reports failure.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Generic_IPE_Type) As Boolean
        Dim exception As Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    Public Shared Function Deserialize(ByVal xml As String) As Generic_IPE_Type
        Dim stringReader As StringReader = Nothing
        Try
            ' A null xml makes this constructor throw ArgumentNullException before any parsing
            ' starts.
            stringReader = New StringReader(xml)
            ' Reading from a TextReader ignores the encoding named in the XML declaration, so text
            ' saved in any encoding parses the same way.
            Return CType(Serializer.Deserialize(XmlReader.Create(stringReader)), Generic_IPE_Type)
        Finally
            If (Not (stringReader) Is Nothing) Then
                stringReader.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Serializes current Generic_IPE_Type object into file
    ''' </summary>
    ''' <param name="fileName">full path of outupt xml file</param>
    ''' <param name="exception">output Exception value if failed</param>
    ''' <returns>true if can serialize and save into file; otherwise, false</returns>
    Public Overridable Shadows Function SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As Exception) As Boolean
        exception = Nothing
        Try
            SaveToFile(fileName, encoding)
            Return True
        Catch e As Exception
            exception = e
            Return False
        End Try
    End Function
    Public Overridable Shadows Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
        Return SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function
    Public Overridable Shadows Sub SaveToFile(ByVal fileName As String)
        SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub
    ''' <summary>
    ''' The file bytes are in the encoding argument, which the StreamWriter and Serialize both
    ''' use.
    ''' </summary>
    Public Overridable Shadows Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
        Dim streamWriter As StreamWriter = Nothing
        Try
            Dim xmlString As String = Serialize(encoding)
            streamWriter = New StreamWriter(fileName, False, encoding)
            ' WriteLine adds a line break after the closing tag.
            streamWriter.WriteLine(xmlString)
            streamWriter.Close()
        Finally
            If (Not (streamWriter) Is Nothing) Then
                streamWriter.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Deserializes xml markup from file into an Generic_IPE_Type object
    ''' </summary>
    ''' <param name="fileName">string xml file to load and deserialize</param>
    ''' <param name="obj">Output Generic_IPE_Type object</param>
    ''' <param name="exception">output Exception value if deserialize failed</param>
    ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As Generic_IPE_Type, ByRef exception As Exception) As Boolean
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
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Generic_IPE_Type, ByRef exception As Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Generic_IPE_Type) As Boolean
        Dim exception As Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String) As Generic_IPE_Type
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As Generic_IPE_Type
        Dim file As FileStream = Nothing
        Dim sr As StreamReader = Nothing
        Try
            ' FileMode.Open throws if the file does not exist. FileAccess.Read lets a read-only
            ' file load.
            file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            ' The encoding is only a fallback: a byte order mark in the file takes precedence.
            sr = New StreamReader(file, encoding)
            Dim xmlString As String = sr.ReadToEnd()
            sr.Close()
            file.Close()

            Return Deserialize(xmlString)
        Finally
            ' This covers the exception paths. After the Close calls above, disposing again has no
            ' effect.
            If (Not (file) Is Nothing) Then
                file.Dispose()
            End If
            If (Not (sr) Is Nothing) Then
                sr.Dispose()
            End If
        End Try
    End Function
#End Region

End Class
