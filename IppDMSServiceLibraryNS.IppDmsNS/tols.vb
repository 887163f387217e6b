' Gives five XML-serializable types of a tolerance model: a user-defined tolerance that holds a
' formal textual criterion, an abstract criterion base, and three criterion kinds. Each type can
' turn itself into an XML string in the inspection-plusplus namespace, parse such a string back,
' and write or read that XML as a file. Every class keeps its own lazily built XmlSerializer in a
' Shared field, and Serialize and Deserialize go through it. SaveToFile first calls Serialize and
' then writes the text, while LoadFromFile reads the whole file and hands the text to Deserialize.
' Each operation has a throwing form and Boolean forms that clear their output arguments, catch
' any exception and return False, with overloads lacking an encoding using UTF-8. Because the
' derived classes hide rather than override the base members, the declared type of the reference a
' call goes through decides which serializer and which root element are used.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization

''' Tol_UserDefined
<System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class Tol_UserDefined
    Inherits Tolerance
    
    ''' <summary>
    ''' Backing store for Criterion; it stays Nothing until assigned, and the XmlSerializer then
    ''' leaves the criterion element out of the output.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private criterionField As FormalTextualToleranceCriterion
    
    ''' <summary>
    ''' Serializer cache for this class alone; Tolerance and each criterion class hold separate
    ''' caches, so one built here is never reused for another type.
    ''' </summary>
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
    
    ''' <summary>
    ''' Typed as FormalTextualToleranceCriterion, so a scalar or natural-language criterion cannot
    ''' be attached to this tolerance.
    ''' </summary>
    Public Property Criterion() As FormalTextualToleranceCriterion
        Get
            Return Me.criterionField
        End Get
        Set
            Me.criterionField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Creates the XmlSerializer on first access and returns the same instance afterwards, because
    ''' building one reflects over the whole type and is costly; it reads and writes a
    ''' Tol_UserDefined root element.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Tol_UserDefined))
            End If
            Return sSerializer
        End Get
    End Property
    
    ''' <summary>
    ''' Writes into a MemoryStream instead of a StringWriter so that the requested encoding, not
    ''' UTF-16, decides the bytes and the declared encoding. The stream is then rewound and decoded
    ''' with the same encoding to give the string. Shadows hides the inherited member, so a call
    ''' made through a Tolerance reference does not reach this method.
    ''' </summary>
    Public Overridable Shadows Function Serialize(ByVal encoding As System.Text.Encoding) As String
        Dim reader As StreamReader = Nothing
        Dim memstream As MemoryStream = Nothing
        Try 
            memstream = New MemoryStream()
            Dim settings = New XmlWriterSettings() With {.Encoding = encoding}
            Dim writer = XmlWriter.Create(memstream, settings)
            Serializer.Serialize(writer, Me)
            ' Rewinding is required; without it ReadToEnd would start after the last written byte
            ' and return an empty string.
            memstream.Seek(0, SeekOrigin.Begin)
            ' A byte order mark written by the encoding is consumed here, so it does not show up
            ' as a leading character in the returned text.
            reader = New StreamReader(memstream, encoding)
            Return reader.ReadToEnd()
        Finally
            ' Disposing the reader already closes the memory stream, which makes the following
            ' Dispose of memstream a no-op on success; it matters only when the reader was never
            ' created.
            If (reader IsNot Nothing) Then  
                reader.Dispose()
            End If
            If (memstream IsNot Nothing) Then  
                memstream.Dispose()
            End If
        End Try
    End Function
    
    ''' <summary>
    ''' UTF-8 form of Serialize; the declaration in the result names utf-8.
    ''' </summary>
    Public Overridable Shadows Function Serialize() As String
        Return Serialize(System.Text.Encoding.UTF8)
    End Function
    
    ''' <summary>
    ''' Resets obj and exception to Nothing before trying, then catches any error. On failure obj
    ''' stays Nothing, exception holds the cause and the result is False; on success exception
    ''' remains Nothing.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Tol_UserDefined, ByRef [exception] As System.Exception) As Boolean
        [exception] = Nothing
        obj = Nothing
        Try 
            obj = Deserialize(xml)
            Return True
        Catch ex As System.Exception
            [exception] = ex
            Return False
        End Try
    End Function
    
    ''' <summary>
    ''' Same as the three-argument form but discards the exception, so only the Boolean and obj show
    ''' whether parsing worked.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Tol_UserDefined) As Boolean
        Dim ex As System.Exception = Nothing
        Return Deserialize(xml, obj, ex)
    End Function
    
    ''' <summary>
    ''' Parses with the cached serializer and casts to this class. A Nothing string makes the
    ''' StringReader constructor throw, and XML whose root is not Tol_UserDefined in the
    ''' inspection-plusplus namespace makes the serializer throw InvalidOperationException.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String) As Tol_UserDefined
        Dim reader As StringReader = Nothing
        Try 
            reader = New StringReader(xml)
            Return CType(Serializer.Deserialize(XmlReader.Create(reader)),Tol_UserDefined)
        Finally
            If (reader IsNot Nothing) Then  
                reader.Dispose()
            End If
        End Try
    End Function
    
    ''' <summary>
    ''' Wraps the throwing SaveToFile: exception is cleared, then set to whatever was caught, and
    ''' the result tells whether the file was fully written.
    ''' </summary>
    Public Overridable Shadows Function SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef [exception] As System.Exception) As Boolean
        [exception] = Nothing
        Try 
            SaveToFile(fileName, encoding)
            Return True
        Catch ex As System.Exception
            [exception] = ex
            Return False
        End Try
    End Function
    
    ''' <summary>
    ''' UTF-8 variant of the Boolean save.
    ''' </summary>
    Public Overridable Shadows Function SaveToFile(ByVal fileName As String, ByRef [exception] As System.Exception) As Boolean
        Return SaveToFile(fileName,  System.Text.Encoding.UTF8, [exception])
    End Function
    
    ''' <summary>
    ''' UTF-8 variant of the throwing save.
    ''' </summary>
    Public Overridable Shadows Sub SaveToFile(ByVal fileName As String)
        SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub
    
    ''' <summary>
    ''' Serializes before the file is opened, so an error while building the XML leaves any existing
    ''' file untouched. Once opened with append set to False, the file is truncated and replaced.
    ''' </summary>
    Public Overridable Shadows Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
        Dim writer As StreamWriter = nothing
        Try 
            Dim xml = Serialize(encoding)
            ' With Encoding.UTF8 the StreamWriter puts a byte order mark at the start of the file;
            ' LoadFromFile detects it when reading back.
            writer = New StreamWriter(fileName, false, encoding)
            ' WriteLine appends a line break, so the file holds the Serialize text plus one
            ' newline; XML parsing ignores this trailing whitespace.
            writer.WriteLine(xml)
            ' Close flushes the text to disk; the Dispose in Finally therefore only releases the
            ' file when an exception occurred before this line.
            writer.Close()
        Finally
            If (writer IsNot Nothing) Then  
                writer.Dispose()
            End If
        End Try
    End Sub
    
    ''' <summary>
    ''' Boolean load: obj is Nothing and exception is set whenever the file is missing, unreadable
    ''' or not valid XML for this type.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As Tol_UserDefined, ByRef [exception] As System.Exception) As Boolean
        [exception] = Nothing
        obj = Nothing
        Try 
            obj = LoadFromFile(fileName, encoding)
            Return True
        Catch ex As System.Exception
            [exception] = ex
            Return False
        End Try
    End Function
    
    ''' <summary>
    ''' UTF-8 variant that still reports the exception.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Tol_UserDefined, ByRef [exception] As System.Exception) As Boolean
        Return LoadFromFile(fileName,  System.Text.Encoding.UTF8, obj, [exception])
    End Function
    
    ''' <summary>
    ''' UTF-8 variant that drops the exception and keeps only the Boolean and obj.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Tol_UserDefined) As Boolean
        Dim ex As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, ex)
    End Function
    
    ''' <summary>
    ''' UTF-8 variant of the throwing load.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String) As Tol_UserDefined
        Return LoadFromFile(fileName,  System.Text.Encoding.UTF8)
    End Function
    
    ''' <summary>
    ''' Opens read-only with FileMode.Open, which throws if the file does not exist. It reads all
    ''' text and closes reader and stream before parsing, so the file is released even if
    ''' Deserialize then fails. The encoding is only a fallback, because a byte order mark in the
    ''' file takes precedence.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As Tol_UserDefined
        Dim stream As FileStream = Nothing
        Dim reader As StreamReader = Nothing
        Try 
            stream = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            reader = New StreamReader(stream, encoding)
            Dim xml = reader.ReadToEnd()
            reader.Close()
            stream.Close()
            Return Deserialize(xml)
        Finally
            ' After the explicit Close calls these Dispose calls do nothing; they release the
            ' handle only when opening or reading failed partway.
            If (stream IsNot Nothing) Then  
                stream.Dispose()
            End If
            If (reader IsNot Nothing) Then  
                reader.Dispose()
            End If
        End Try
    End Function
    
End Class

''' FormalTextualToleranceCriterion
<System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class FormalTextualToleranceCriterion
    Inherits ToleranceCriterion
    
    ''' <summary>
    ''' Constraint text kept exactly as given; Nothing leaves the element out of the serialized
    ''' output.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private toleranceConstraintField As String
    
    ''' <summary>
    ''' Separate from the ToleranceCriterion cache; this serializer knows only this class and writes
    ''' it as its own root without an xsi:type attribute.
    ''' </summary>
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
    
    ''' <summary>
    ''' Only data this class adds to the base; it is read and written as a child element of the same
    ''' name.
    ''' </summary>
    Public Property ToleranceConstraint() As String
        Get
            Return Me.toleranceConstraintField
        End Get
        Set
            Me.toleranceConstraintField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Built lazily on first use; it expects the FormalTextualToleranceCriterion root element when
    ''' reading.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(FormalTextualToleranceCriterion))
            End If
            Return sSerializer
        End Get
    End Property
    
    ''' <summary>
    ''' Shadows hides the base Overridable Serialize instead of overriding it. Called through a
    ''' ToleranceCriterion reference, the base version runs and writes a ToleranceCriterion root
    ''' carrying xsi:type, while a call through this type writes a FormalTextualToleranceCriterion
    ''' root.
    ''' </summary>
    Public Overridable Shadows Function Serialize(ByVal encoding As System.Text.Encoding) As String
        Dim reader As StreamReader = Nothing
        Dim memstream As MemoryStream = Nothing
        Try 
            memstream = New MemoryStream()
            Dim settings = New XmlWriterSettings() With {.Encoding = encoding}
            Dim writer = XmlWriter.Create(memstream, settings)
            Serializer.Serialize(writer, Me)
            ' Rewind before reading, otherwise the reader starts at the end and returns nothing.
            memstream.Seek(0, SeekOrigin.Begin)
            reader = New StreamReader(memstream, encoding)
            Return reader.ReadToEnd()
        Finally
            If (reader IsNot Nothing) Then  
                reader.Dispose()
            End If
            If (memstream IsNot Nothing) Then  
                memstream.Dispose()
            End If
        End Try
    End Function
    
    ''' <summary>
    ''' UTF-8 form.
    ''' </summary>
    Public Overridable Shadows Function Serialize() As String
        Return Serialize(System.Text.Encoding.UTF8)
    End Function
    
    ''' <summary>
    ''' Clears obj and exception first; any error leaves obj Nothing, stores the cause and returns
    ''' False.
    ''' </summary>
    Public Shared Shadows Function Deserialize(ByVal xml As String, ByRef obj As FormalTextualToleranceCriterion, ByRef [exception] As System.Exception) As Boolean
        [exception] = Nothing
        obj = Nothing
        Try 
            obj = Deserialize(xml)
            Return True
        Catch ex As System.Exception
            [exception] = ex
            Return False
        End Try
    End Function
    
    ''' <summary>
    ''' Discards the exception detail.
    ''' </summary>
    Public Shared Shadows Function Deserialize(ByVal xml As String, ByRef obj As FormalTextualToleranceCriterion) As Boolean
        Dim ex As System.Exception = Nothing
        Return Deserialize(xml, obj, ex)
    End Function
    
    ''' <summary>
    ''' Accepts only a FormalTextualToleranceCriterion root. Text produced by the base Serialize,
    ''' whose root is ToleranceCriterion, makes this throw and must be read with
    ''' ToleranceCriterion.Deserialize instead.
    ''' </summary>
    Public Shared Shadows Function Deserialize(ByVal xml As String) As FormalTextualToleranceCriterion
        Dim reader As StringReader = Nothing
        Try 
            reader = New StringReader(xml)
            Return CType(Serializer.Deserialize(XmlReader.Create(reader)),FormalTextualToleranceCriterion)
        Finally
            If (reader IsNot Nothing) Then  
                reader.Dispose()
            End If
        End Try
    End Function
    
    ''' <summary>
    ''' Reports through the Boolean and exception instead of throwing.
    ''' </summary>
    Public Overridable Shadows Function SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef [exception] As System.Exception) As Boolean
        [exception] = Nothing
        Try 
            SaveToFile(fileName, encoding)
            Return True
        Catch ex As System.Exception
            [exception] = ex
            Return False
        End Try
    End Function
    
    ''' <summary>
    ''' UTF-8 variant.
    ''' </summary>
    Public Overridable Shadows Function SaveToFile(ByVal fileName As String, ByRef [exception] As System.Exception) As Boolean
        Return SaveToFile(fileName,  System.Text.Encoding.UTF8, [exception])
    End Function
    
    ''' <summary>
    ''' UTF-8 variant that throws on failure.
    ''' </summary>
    Public Overridable Shadows Sub SaveToFile(ByVal fileName As String)
        SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub
    
    ''' <summary>
    ''' Calls this class's Serialize because the call is made from inside this class, so the file
    ''' gets this type's root. The base SaveToFile, used through a base reference, writes the base
    ''' form instead.
    ''' </summary>
    Public Overridable Shadows Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
        Dim writer As StreamWriter = nothing
        Try 
            Dim xml = Serialize(encoding)
            writer = New StreamWriter(fileName, false, encoding)
            writer.WriteLine(xml)
            writer.Close()
        Finally
            If (writer IsNot Nothing) Then  
                writer.Dispose()
            End If
        End Try
    End Sub
    
    ''' <summary>
    ''' Resets outputs first, so a failed load never leaves an earlier object in obj.
    ''' </summary>
    Public Shared Shadows Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As FormalTextualToleranceCriterion, ByRef [exception] As System.Exception) As Boolean
        [exception] = Nothing
        obj = Nothing
        Try 
            obj = LoadFromFile(fileName, encoding)
            Return True
        Catch ex As System.Exception
            [exception] = ex
            Return False
        End Try
    End Function
    
    ''' <summary>
    ''' UTF-8 variant with exception detail.
    ''' </summary>
    Public Shared Shadows Function LoadFromFile(ByVal fileName As String, ByRef obj As FormalTextualToleranceCriterion, ByRef [exception] As System.Exception) As Boolean
        Return LoadFromFile(fileName,  System.Text.Encoding.UTF8, obj, [exception])
    End Function
    
    ''' <summary>
    ''' UTF-8 variant without exception detail.
    ''' </summary>
    Public Shared Shadows Function LoadFromFile(ByVal fileName As String, ByRef obj As FormalTextualToleranceCriterion) As Boolean
        Dim ex As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, ex)
    End Function
    
    ''' <summary>
    ''' UTF-8 variant that throws.
    ''' </summary>
    Public Shared Shadows Function LoadFromFile(ByVal fileName As String) As FormalTextualToleranceCriterion
        Return LoadFromFile(fileName,  System.Text.Encoding.UTF8)
    End Function
    
    ''' <summary>
    ''' Reads the whole file, closes it, then parses; a missing file throws from the FileStream
    ''' constructor before any parsing.
    ''' </summary>
    Public Shared Shadows Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As FormalTextualToleranceCriterion
        Dim stream As FileStream = Nothing
        Dim reader As StreamReader = Nothing
        Try 
            stream = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            reader = New StreamReader(stream, encoding)
            Dim xml = reader.ReadToEnd()
            reader.Close()
            stream.Close()
            Return Deserialize(xml)
        Finally
            If (stream IsNot Nothing) Then  
                stream.Dispose()
            End If
            If (reader IsNot Nothing) Then  
                reader.Dispose()
            End If
        End Try
    End Function
    
End Class

''' ToleranceCriterion
<System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(ScalarToleranceCriterion)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(NaturalLanguageToleranceCriterion)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IntervalToleranceCriterion)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(FormalTextualToleranceCriterion)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(DiscreteToleranceCriterion)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(BooleanToleranceCriterion))>  _
Public MustInherit Class ToleranceCriterion
    
    ''' <summary>
    ''' Built for the MustInherit base with six XmlInclude types registered, so one serializer can
    ''' write and read any of those concrete criteria.
    ''' </summary>
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
    
    ''' <summary>
    ''' Lazily created on first use, after which the Shared cache is reused.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(ToleranceCriterion))
            End If
            Return sSerializer
        End Get
    End Property
    
    ''' <summary>
    ''' Writes the runtime instance under a ToleranceCriterion root with an xsi:type attribute
    ''' naming the concrete class; for example, a ScalarToleranceCriterion serialized here yields a
    ''' ToleranceCriterion element typed as ScalarToleranceCriterion containing MinMax and
    ''' ToleranceValue.
    ''' </summary>
    Public Overridable Function Serialize(ByVal encoding As System.Text.Encoding) As String
        Dim reader As StreamReader = Nothing
        Dim memstream As MemoryStream = Nothing
        Try 
            memstream = New MemoryStream()
            Dim settings = New XmlWriterSettings() With {.Encoding = encoding}
            Dim writer = XmlWriter.Create(memstream, settings)
            ' Me is the concrete instance, so fields declared in the subclass are included along
            ' with the type tag.
            Serializer.Serialize(writer, Me)
            ' Rewinds so the reader sees the bytes just written.
            memstream.Seek(0, SeekOrigin.Begin)
            reader = New StreamReader(memstream, encoding)
            Return reader.ReadToEnd()
        Finally
            If (reader IsNot Nothing) Then  
                reader.Dispose()
            End If
            If (memstream IsNot Nothing) Then  
                memstream.Dispose()
            End If
        End Try
    End Function
    
    ''' <summary>
    ''' UTF-8 form; subclasses in this file shadow it, so only calls made through a
    ''' ToleranceCriterion reference end up here.
    ''' </summary>
    Public Overridable Function Serialize() As String
        Return Serialize(System.Text.Encoding.UTF8)
    End Function
    
    ''' <summary>
    ''' Clears outputs, catches any error and returns False, leaving obj Nothing.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ToleranceCriterion, ByRef [exception] As System.Exception) As Boolean
        [exception] = Nothing
        obj = Nothing
        Try 
            obj = Deserialize(xml)
            Return True
        Catch ex As System.Exception
            [exception] = ex
            Return False
        End Try
    End Function
    
    ''' <summary>
    ''' Keeps only the Boolean and obj.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ToleranceCriterion) As Boolean
        Dim ex As System.Exception = Nothing
        Return Deserialize(xml, obj, ex)
    End Function
    
    ''' <summary>
    ''' Returns the concrete subclass named by xsi:type. A root without xsi:type cannot be
    ''' materialized because the class is MustInherit, so the serializer throws.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String) As ToleranceCriterion
        Dim reader As StringReader = Nothing
        Try 
            reader = New StringReader(xml)
            Return CType(Serializer.Deserialize(XmlReader.Create(reader)),ToleranceCriterion)
        Finally
            If (reader IsNot Nothing) Then  
                reader.Dispose()
            End If
        End Try
    End Function
    
    ''' <summary>
    ''' Boolean save that stores the caught exception.
    ''' </summary>
    Public Overridable Function SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef [exception] As System.Exception) As Boolean
        [exception] = Nothing
        Try 
            SaveToFile(fileName, encoding)
            Return True
        Catch ex As System.Exception
            [exception] = ex
            Return False
        End Try
    End Function
    
    ''' <summary>
    ''' UTF-8 variant.
    ''' </summary>
    Public Overridable Function SaveToFile(ByVal fileName As String, ByRef [exception] As System.Exception) As Boolean
        Return SaveToFile(fileName,  System.Text.Encoding.UTF8, [exception])
    End Function
    
    ''' <summary>
    ''' UTF-8 variant that throws.
    ''' </summary>
    Public Overridable Sub SaveToFile(ByVal fileName As String)
        SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub
    
    ''' <summary>
    ''' Serialize(encoding) is dispatched virtually, but the subclasses in this file shadow instead
    ''' of override it. For their instances this still runs the base Serialize, so the file carries
    ''' the ToleranceCriterion root with xsi:type.
    ''' </summary>
    Public Overridable Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
        Dim writer As StreamWriter = nothing
        Try 
            Dim xml = Serialize(encoding)
            writer = New StreamWriter(fileName, false, encoding)
            writer.WriteLine(xml)
            writer.Close()
        Finally
            If (writer IsNot Nothing) Then  
                writer.Dispose()
            End If
        End Try
    End Sub
    
    ''' <summary>
    ''' Boolean load; obj is Nothing whenever the exception is set.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As ToleranceCriterion, ByRef [exception] As System.Exception) As Boolean
        [exception] = Nothing
        obj = Nothing
        Try 
            obj = LoadFromFile(fileName, encoding)
            Return True
        Catch ex As System.Exception
            [exception] = ex
            Return False
        End Try
    End Function
    
    ''' <summary>
    ''' UTF-8 variant with exception detail.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ToleranceCriterion, ByRef [exception] As System.Exception) As Boolean
        Return LoadFromFile(fileName,  System.Text.Encoding.UTF8, obj, [exception])
    End Function
    
    ''' <summary>
    ''' UTF-8 variant without exception detail.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ToleranceCriterion) As Boolean
        Dim ex As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, ex)
    End Function
    
    ''' <summary>
    ''' UTF-8 variant that throws.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String) As ToleranceCriterion
        Return LoadFromFile(fileName,  System.Text.Encoding.UTF8)
    End Function
    
    ''' <summary>
    ''' Reads base-rooted files only; a file whose root is a concrete class name, as written by a
    ''' subclass's own SaveToFile, fails in Deserialize.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As ToleranceCriterion
        Dim stream As FileStream = Nothing
        Dim reader As StreamReader = Nothing
        Try 
            stream = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            reader = New StreamReader(stream, encoding)
            Dim xml = reader.ReadToEnd()
            reader.Close()
            stream.Close()
            Return Deserialize(xml)
        Finally
            If (stream IsNot Nothing) Then  
                stream.Dispose()
            End If
            If (reader IsNot Nothing) Then  
                reader.Dispose()
            End If
        End Try
    End Function
    
End Class

''' ScalarToleranceCriterion
<System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class ScalarToleranceCriterion
    Inherits ToleranceCriterion
    
    ''' <summary>
    ''' Stored and serialized as given; nothing in this class checks or restricts its text.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private minMaxField As String
    
    ''' <summary>
    ''' Decimal keeps the exact decimal digits from the XML without binary rounding. As a value type
    ''' it is always written, and it is 0 when never set.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private toleranceValueField As Decimal
    
    ''' <summary>
    ''' Cache for this class's own serializer, separate from the base one.
    ''' </summary>
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
    
    ''' <summary>
    ''' Plain string with no validation; Nothing omits the element on output.
    ''' </summary>
    Public Property MinMax() As String
        Get
            Return Me.minMaxField
        End Get
        Set
            Me.minMaxField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Read back from text that must parse as xs:decimal, for example "0.05" becomes 0.05D.
    ''' </summary>
    Public Property ToleranceValue() As Decimal
        Get
            Return Me.toleranceValueField
        End Get
        Set
            Me.toleranceValueField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Lazily built; it expects a ScalarToleranceCriterion root element.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(ScalarToleranceCriterion))
            End If
            Return sSerializer
        End Get
    End Property
    
    ''' <summary>
    ''' Hides the base Serialize; only calls made through a ScalarToleranceCriterion reference
    ''' produce a ScalarToleranceCriterion root.
    ''' </summary>
    Public Overridable Shadows Function Serialize(ByVal encoding As System.Text.Encoding) As String
        Dim reader As StreamReader = Nothing
        Dim memstream As MemoryStream = Nothing
        Try 
            memstream = New MemoryStream()
            Dim settings = New XmlWriterSettings() With {.Encoding = encoding}
            Dim writer = XmlWriter.Create(memstream, settings)
            Serializer.Serialize(writer, Me)
            memstream.Seek(0, SeekOrigin.Begin)
            ' The reader picks its encoding from a byte order mark and otherwise uses the chosen one.
            ' The encoding argument also sets the encoding named in the XML declaration of the
            ' returned text.
            reader = New StreamReader(memstream, encoding)
            Return reader.ReadToEnd()
        Finally
            If (reader IsNot Nothing) Then  
                reader.Dispose()
            End If
            If (memstream IsNot Nothing) Then  
                memstream.Dispose()
            End If
        End Try
    End Function
    
    ''' <summary>
    ''' UTF-8 form.
    ''' </summary>
    Public Overridable Shadows Function Serialize() As String
        Return Serialize(System.Text.Encoding.UTF8)
    End Function
    
    ''' <summary>
    ''' Clears outputs, catches any error and reports it through exception and a False result.
    ''' </summary>
    Public Shared Shadows Function Deserialize(ByVal xml As String, ByRef obj As ScalarToleranceCriterion, ByRef [exception] As System.Exception) As Boolean
        [exception] = Nothing
        obj = Nothing
        Try 
            obj = Deserialize(xml)
            Return True
        Catch ex As System.Exception
            [exception] = ex
            Return False
        End Try
    End Function
    
    ''' <summary>
    ''' Drops the exception detail.
    ''' </summary>
    Public Shared Shadows Function Deserialize(ByVal xml As String, ByRef obj As ScalarToleranceCriterion) As Boolean
        Dim ex As System.Exception = Nothing
        Return Deserialize(xml, obj, ex)
    End Function
    
    ''' <summary>
    ''' Throws if the root is not ScalarToleranceCriterion or if ToleranceValue text is not a valid
    ''' decimal, such as "abc".
    ''' </summary>
    Public Shared Shadows Function Deserialize(ByVal xml As String) As ScalarToleranceCriterion
        Dim reader As StringReader = Nothing
        Try 
            reader = New StringReader(xml)
            Return CType(Serializer.Deserialize(XmlReader.Create(reader)),ScalarToleranceCriterion)
        Finally
            If (reader IsNot Nothing) Then  
                reader.Dispose()
            End If
        End Try
    End Function
    
    ''' <summary>
    ''' Boolean save with exception detail.
    ''' </summary>
    Public Overridable Shadows Function SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef [exception] As System.Exception) As Boolean
        [exception] = Nothing
        Try 
            SaveToFile(fileName, encoding)
            Return True
        Catch ex As System.Exception
            [exception] = ex
            Return False
        End Try
    End Function
    
    ''' <summary>
    ''' UTF-8 variant.
    ''' </summary>
    Public Overridable Shadows Function SaveToFile(ByVal fileName As String, ByRef [exception] As System.Exception) As Boolean
        Return SaveToFile(fileName,  System.Text.Encoding.UTF8, [exception])
    End Function
    
    ''' <summary>
    ''' UTF-8 variant that throws.
    ''' </summary>
    Public Overridable Shadows Sub SaveToFile(ByVal fileName As String)
        SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub
    
    ''' <summary>
    ''' Builds the XML first and only then truncates and rewrites the file.
    ''' </summary>
    Public Overridable Shadows Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
        Dim writer As StreamWriter = nothing
        Try 
            Dim xml = Serialize(encoding)
            writer = New StreamWriter(fileName, false, encoding)
            writer.WriteLine(xml)
            writer.Close()
        Finally
            If (writer IsNot Nothing) Then  
                writer.Dispose()
            End If
        End Try
    End Sub
    
    ''' <summary>
    ''' Boolean load; obj is reset to Nothing before the attempt.
    ''' </summary>
    Public Shared Shadows Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As ScalarToleranceCriterion, ByRef [exception] As System.Exception) As Boolean
        [exception] = Nothing
        obj = Nothing
        Try 
            obj = LoadFromFile(fileName, encoding)
            Return True
        Catch ex As System.Exception
            [exception] = ex
            Return False
        End Try
    End Function
    
    ''' <summary>
    ''' UTF-8 variant with exception detail.
    ''' </summary>
    Public Shared Shadows Function LoadFromFile(ByVal fileName As String, ByRef obj As ScalarToleranceCriterion, ByRef [exception] As System.Exception) As Boolean
        Return LoadFromFile(fileName,  System.Text.Encoding.UTF8, obj, [exception])
    End Function
    
    ''' <summary>
    ''' UTF-8 variant without exception detail.
    ''' </summary>
    Public Shared Shadows Function LoadFromFile(ByVal fileName As String, ByRef obj As ScalarToleranceCriterion) As Boolean
        Dim ex As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, ex)
    End Function
    
    ''' <summary>
    ''' UTF-8 variant that throws.
    ''' </summary>
    Public Shared Shadows Function LoadFromFile(ByVal fileName As String) As ScalarToleranceCriterion
        Return LoadFromFile(fileName,  System.Text.Encoding.UTF8)
    End Function
    
    ''' <summary>
    ''' Closes the file before parsing, so a decimal or root error in Deserialize does not keep the
    ''' file open.
    ''' </summary>
    Public Shared Shadows Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As ScalarToleranceCriterion
        Dim stream As FileStream = Nothing
        Dim reader As StreamReader = Nothing
        Try 
            stream = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            reader = New StreamReader(stream, encoding)
            Dim xml = reader.ReadToEnd()
            reader.Close()
            stream.Close()
            Return Deserialize(xml)
        Finally
            If (stream IsNot Nothing) Then  
                stream.Dispose()
            End If
            If (reader IsNot Nothing) Then  
                reader.Dispose()
            End If
        End Try
    End Function
    
End Class

''' NaturalLanguageToleranceCriterion
<System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class NaturalLanguageToleranceCriterion
    Inherits ToleranceCriterion
    
    ''' <summary>
    ''' Constraint text with the same shape as the formal textual one. It belongs to a separate XML
    ''' type, so text written by one class is not accepted by the other's Deserialize.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private toleranceConstraintField As String
    
    ''' <summary>
    ''' Per-class serializer cache, separate from the base and sibling caches.
    ''' </summary>
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
    
    ''' <summary>
    ''' Stored as given; Nothing omits the element on output.
    ''' </summary>
    Public Property ToleranceConstraint() As String
        Get
            Return Me.toleranceConstraintField
        End Get
        Set
            Me.toleranceConstraintField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Lazily built; it expects a NaturalLanguageToleranceCriterion root.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(NaturalLanguageToleranceCriterion))
            End If
            Return sSerializer
        End Get
    End Property
    
    ''' <summary>
    ''' Hides the base Serialize; through a ToleranceCriterion reference the base form with xsi:type
    ''' is written instead.
    ''' </summary>
    Public Overridable Shadows Function Serialize(ByVal encoding As System.Text.Encoding) As String
        Dim reader As StreamReader = Nothing
        Dim memstream As MemoryStream = Nothing
        Try 
            memstream = New MemoryStream()
            Dim settings = New XmlWriterSettings() With {.Encoding = encoding}
            Dim writer = XmlWriter.Create(memstream, settings)
            Serializer.Serialize(writer, Me)
            ' Rewind so ReadToEnd returns the written XML rather than an empty string.
            memstream.Seek(0, SeekOrigin.Begin)
            reader = New StreamReader(memstream, encoding)
            Return reader.ReadToEnd()
        Finally
            If (reader IsNot Nothing) Then  
                reader.Dispose()
            End If
            If (memstream IsNot Nothing) Then  
                memstream.Dispose()
            End If
        End Try
    End Function
    
    ''' <summary>
    ''' UTF-8 form.
    ''' </summary>
    Public Overridable Shadows Function Serialize() As String
        Return Serialize(System.Text.Encoding.UTF8)
    End Function
    
    ''' <summary>
    ''' Clears outputs, then reports any error through exception and a False result.
    ''' </summary>
    Public Shared Shadows Function Deserialize(ByVal xml As String, ByRef obj As NaturalLanguageToleranceCriterion, ByRef [exception] As System.Exception) As Boolean
        [exception] = Nothing
        obj = Nothing
        Try 
            obj = Deserialize(xml)
            Return True
        Catch ex As System.Exception
            [exception] = ex
            Return False
        End Try
    End Function
    
    ''' <summary>
    ''' Drops the exception detail.
    ''' </summary>
    Public Shared Shadows Function Deserialize(ByVal xml As String, ByRef obj As NaturalLanguageToleranceCriterion) As Boolean
        Dim ex As System.Exception = Nothing
        Return Deserialize(xml, obj, ex)
    End Function
    
    ''' <summary>
    ''' Rejects a root of ToleranceCriterion or of a sibling type by throwing.
    ''' </summary>
    Public Shared Shadows Function Deserialize(ByVal xml As String) As NaturalLanguageToleranceCriterion
        Dim reader As StringReader = Nothing
        Try 
            reader = New StringReader(xml)
            Return CType(Serializer.Deserialize(XmlReader.Create(reader)),NaturalLanguageToleranceCriterion)
        Finally
            If (reader IsNot Nothing) Then  
                reader.Dispose()
            End If
        End Try
    End Function
    
    ''' <summary>
    ''' Boolean save with exception detail.
    ''' </summary>
    Public Overridable Shadows Function SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef [exception] As System.Exception) As Boolean
        [exception] = Nothing
        Try 
            SaveToFile(fileName, encoding)
            Return True
        Catch ex As System.Exception
            [exception] = ex
            Return False
        End Try
    End Function
    
    ''' <summary>
    ''' UTF-8 variant.
    ''' </summary>
    Public Overridable Shadows Function SaveToFile(ByVal fileName As String, ByRef [exception] As System.Exception) As Boolean
        Return SaveToFile(fileName,  System.Text.Encoding.UTF8, [exception])
    End Function
    
    ''' <summary>
    ''' UTF-8 variant that throws.
    ''' </summary>
    Public Overridable Shadows Sub SaveToFile(ByVal fileName As String)
        SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub
    
    ''' <summary>
    ''' Serializes first, so a failure leaves the existing file intact; after that the file is
    ''' overwritten and gets a trailing newline.
    ''' </summary>
    Public Overridable Shadows Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
        Dim writer As StreamWriter = nothing
        Try 
            Dim xml = Serialize(encoding)
            writer = New StreamWriter(fileName, false, encoding)
            writer.WriteLine(xml)
            writer.Close()
        Finally
            If (writer IsNot Nothing) Then  
                writer.Dispose()
            End If
        End Try
    End Sub
    
    ''' <summary>
    ''' Boolean load; obj stays Nothing on any failure.
    ''' </summary>
    Public Shared Shadows Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As NaturalLanguageToleranceCriterion, ByRef [exception] As System.Exception) As Boolean
        [exception] = Nothing
        obj = Nothing
        Try 
            obj = LoadFromFile(fileName, encoding)
            Return True
        Catch ex As System.Exception
            [exception] = ex
            Return False
        End Try
    End Function
    
    ''' <summary>
    ''' UTF-8 variant with exception detail.
    ''' </summary>
    Public Shared Shadows Function LoadFromFile(ByVal fileName As String, ByRef obj As NaturalLanguageToleranceCriterion, ByRef [exception] As System.Exception) As Boolean
        Return LoadFromFile(fileName,  System.Text.Encoding.UTF8, obj, [exception])
    End Function
    
    ''' <summary>
    ''' UTF-8 variant without exception detail.
    ''' </summary>
    Public Shared Shadows Function LoadFromFile(ByVal fileName As String, ByRef obj As NaturalLanguageToleranceCriterion) As Boolean
        Dim ex As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, ex)
    End Function
    
    ''' <summary>
    ''' UTF-8 variant that throws.
    ''' </summary>
    Public Shared Shadows Function LoadFromFile(ByVal fileName As String) As NaturalLanguageToleranceCriterion
        Return LoadFromFile(fileName,  System.Text.Encoding.UTF8)
    End Function
    
    ''' <summary>
    ''' Read-only open that throws for a missing file; a byte order mark overrides the given
    ''' encoding, and the file is closed before Deserialize runs.
    ''' </summary>
    Public Shared Shadows Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As NaturalLanguageToleranceCriterion
        Dim stream As FileStream = Nothing
        Dim reader As StreamReader = Nothing
        Try 
            stream = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            reader = New StreamReader(stream, encoding)
            Dim xml = reader.ReadToEnd()
            reader.Close()
            stream.Close()
            Return Deserialize(xml)
        Finally
            If (stream IsNot Nothing) Then  
                stream.Dispose()
            End If
            If (reader IsNot Nothing) Then  
                reader.Dispose()
            End If
        End Try
    End Function
    
End Class
