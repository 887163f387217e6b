' Represents a group that carries a type string and a list of references, and converts it to and
' from XML in the inspection-plusplus namespace through XmlSerializer. Its members are reference
' types, so whether an element is written depends on Nothing rather than on Specified flags.
' Saving and loading pass through Serialize(encoding) and Deserialize(xml), which share a
' serializer cached for this class. The Boolean overloads catch exceptions and return them through
' out parameters.
Option Strict Off
Option Explicit On

Imports System.Xml.Serialization
Imports System.IO
Imports System.Text



''' <summary>
''' The root element is IPE_Group in the inspection-plusplus namespace. The class inherits IPE, not
''' IPE_Scalar, so IPE_Scalar's serializer does not cover it.
''' </summary>
<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class IPE_Group
    Inherits IPE
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private groupTypeField As String
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private iPE_refField() As ID4Referencing
    
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
    
    ''' <summary>
    ''' When GroupType is Nothing no element is written, while an empty string writes an empty
    ''' GroupType element.
    ''' </summary>
    Public Property GroupType() As String
        Get
            Return Me.groupTypeField
        End Get
        Set
            Me.groupTypeField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Each array entry becomes its own IPE_ref element directly under the group, with no wrapping
    ''' list element. For example, an array of 3 writes three sibling IPE_ref elements, and reading
    ''' collects them in document order. When the array is Nothing, no IPE_ref element is written.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("IPE_ref")>  _
    Public Property IPE_ref() As ID4Referencing()
        Get
            Return Me.iPE_refField
        End Get
        Set
            Me.iPE_refField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Creates the IPE_Group serializer on first use and returns the cached instance afterwards.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(IPE_Group))
            End If
            Return sSerializer
        End Get
    End Property
    
    ''' <summary>
    ''' Serializes through an XmlWriter whose encoding sets both the bytes and the XML declaration,
    ''' then reads the bytes back as a string. Shadows hides IPE's member of the same name, so the
    ''' version that runs depends on the declared type of the variable.
    ''' </summary>
    Public Overridable Shadows Function Serialize(ByVal encoding As System.Text.Encoding) As String
        Dim oStreamReader As System.IO.StreamReader = Nothing
        Dim oMemoryStream As System.IO.MemoryStream = Nothing

        Try
            oMemoryStream = New System.IO.MemoryStream

            Dim settings As New Xml.XmlWriterSettings
            settings.Encoding = encoding

            Dim writer As Xml.XmlWriter = Xml.XmlWriter.Create(oMemoryStream, settings)

            Serializer.Serialize(writer, Me)
            ' Rewinds to the start, because after writing, the stream position sits at the end and
            ' ReadToEnd would return an empty string.
            oMemoryStream.Seek(0, SeekOrigin.Begin)
            oStreamReader = New System.IO.StreamReader(oMemoryStream, encoding)

            Return oStreamReader.ReadToEnd
        Finally
            If (Not oStreamReader Is Nothing) Then
                oStreamReader.Dispose()
            End If
            If (Not oMemoryStream Is Nothing) Then
                oMemoryStream.Dispose()
            End If
        End Try
    End Function
    
    ''' <summary>
    ''' Uses UTF-8 by default.
    ''' </summary>
    Public Overridable Shadows Function Serialize() As String
        Return Me.Serialize(System.Text.Encoding.UTF8)
    End Function
    
    ''' <summary>
    ''' Catches every failure. It returns False with obj Nothing and the cause in exception, and
    ''' returns True with the parsed group otherwise.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As IPE_Group, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = IPE_Group.Deserialize(xml)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function
    
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As IPE_Group) As Boolean
        Dim exception As System.Exception = Nothing
        Return IPE_Group.Deserialize(xml, obj, exception)
    End Function
    
    ''' <summary>
    ''' Throws when xml is Nothing, is not well-formed, or has a root other than IPE_Group.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String) As IPE_Group
        Dim oStringReader As System.IO.StringReader = Nothing
        Try
            oStringReader = New System.IO.StringReader(xml)

            Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(oStringReader)), IPE_Group)
        Finally
            If (Not oStringReader Is Nothing) Then
                oStringReader.Dispose()
            End If
        End Try
    End Function
    
    ''' <summary>
    ''' Wraps the two-argument SaveToFile and turns an exception into a False result.
    ''' </summary>
    Public Overridable Shadows Function SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        Try
            SaveToFile(fileName, encoding)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function
    
    Public Overridable Shadows Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        Return Me.SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function
    
    Public Overridable Shadows Sub SaveToFile(ByVal fileName As String)
        Me.SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub
    
    Public Overridable Shadows Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
        Dim streamWriter As System.IO.StreamWriter = Nothing
        Try
            Dim xmlString As String = Me.Serialize(encoding)
            ' False replaces an existing file instead of appending to it. The bytes are
            ' written in the given encoding, matching the XML declaration.
            streamWriter = New System.IO.StreamWriter(fileName, False, encoding)
            ' WriteLine adds a line break after the root element. XML allows whitespace there, so
            ' loading is unaffected.
            streamWriter.WriteLine(xmlString)
            streamWriter.Close()
        Finally
            If (Not streamWriter Is Nothing) Then
                streamWriter.Dispose()
            End If
        End Try
    End Sub
    
    ''' <summary>
    ''' Returns False with obj Nothing and the exception set for a missing file, a read error or bad
    ''' XML.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As IPE_Group, ByRef exception As System.Exception) As Boolean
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
    
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As IPE_Group, ByRef exception As System.Exception) As Boolean
        Return IPE_Group.LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function
    
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As IPE_Group) As Boolean
        Dim exception As System.Exception = Nothing
        Return IPE_Group.LoadFromFile(fileName, obj, exception)
    End Function
    
    Public Shared Function LoadFromFile(ByVal fileName As String) As IPE_Group
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function
    
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As IPE_Group
        Dim file As System.IO.FileStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing
        Try
            ' FileMode.Open throws when the file does not exist, and FileAccess.Read opens it
            ' without write access.
            file = New System.IO.FileStream(fileName, FileMode.Open, FileAccess.Read)
            sr = New System.IO.StreamReader(file, encoding)
            Dim xmlString As String = sr.ReadToEnd
            sr.Close()
            file.Close()

            ' Parses the text only after the file is closed, and the Finally block still runs if
            ' parsing throws.
            Return Deserialize(xmlString)
        Finally
            If (Not file Is Nothing) Then
                file.Dispose()
            End If
            If (Not sr Is Nothing) Then
                sr.Dispose()
            End If
        End Try
    End Function
End Class
