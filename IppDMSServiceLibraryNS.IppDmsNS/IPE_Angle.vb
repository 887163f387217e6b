' Holds a set of optional angle values and converts the object to and from XML text or files in
' the inspection-plusplus namespace with XmlSerializer. Each value pairs a Double with a Boolean
' flag. The serializer writes an element only when its flag is True, and it sets the flag when
' reading finds that element. Every save and load path goes through Serialize(encoding) or
' Deserialize(xml), and both share one serializer cached for this class. The Boolean overloads
' wrap those calls and report failure through a return value and an exception out parameter
' instead of throwing.
Option Strict Off
Option Explicit On

Imports System.Xml.Serialization
Imports System.IO
Imports System.Text



''' <summary>
''' The root element takes the class name, IPE_Angle, in the inspection-plusplus namespace, so
''' Deserialize rejects XML whose root has another name or namespace. IsNullable False means the
''' root is never written as an xsi:nil element.
''' </summary>
<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class IPE_Angle
    Inherits IPE_Scalar
    
    ''' <summary>
    ''' Each value field below has a matching Specified flag, and both start at their defaults of
    ''' 0.0 and False. A newly created object therefore writes none of the angle elements declared
    ''' in this class.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private angleField As Double
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private angleFieldSpecified As Boolean
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private axisAngle_XField As Double
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private axisAngle_XFieldSpecified As Boolean
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private axisAngle_YField As Double
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private axisAngle_YFieldSpecified As Boolean
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private axisAngle_ZField As Double
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private axisAngle_ZFieldSpecified As Boolean
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private planeAngle_XYField As Double
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private planeAngle_XYFieldSpecified As Boolean
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private planeAngle_XZField As Double
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private planeAngle_XZFieldSpecified As Boolean
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private planeAngle_YZField As Double
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private planeAngle_YZFieldSpecified As Boolean
    
    ''' <summary>
    ''' Serializer fills this cache on first use, and every later Serialize and Deserialize call in
    ''' this class reuses it. Building an XmlSerializer is costly, so the cache avoids doing it on
    ''' each call.
    ''' </summary>
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
    
    ''' <summary>
    ''' This value is written only when AngleSpecified is True. For example, setting Angle = 30
    ''' alone leaves the element out, and reading that XML back yields Angle = 0 with AngleSpecified
    ''' False. Set both to emit the value.
    ''' </summary>
    Public Property Angle() As Double
        Get
            Return Me.angleField
        End Get
        Set
            Me.angleField = value
        End Set
    End Property
    
    ''' <summary>
    ''' XmlIgnore keeps the flag itself out of the XML. The serializer still finds the flag by its
    ''' Specified suffix, uses it to decide whether Angle is written, and sets it to True when an
    ''' Angle element is read.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property AngleSpecified() As Boolean
        Get
            Return Me.angleFieldSpecified
        End Get
        Set
            Me.angleFieldSpecified = value
        End Set
    End Property
    
    ''' <summary>
    ''' The three axis values and the three plane values below follow the same rule as Angle. Each
    ''' is gated by its own Specified flag, so any subset of them can be present in the XML.
    ''' </summary>
    Public Property AxisAngle_X() As Double
        Get
            Return Me.axisAngle_XField
        End Get
        Set
            Me.axisAngle_XField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property AxisAngle_XSpecified() As Boolean
        Get
            Return Me.axisAngle_XFieldSpecified
        End Get
        Set
            Me.axisAngle_XFieldSpecified = value
        End Set
    End Property
    
    Public Property AxisAngle_Y() As Double
        Get
            Return Me.axisAngle_YField
        End Get
        Set
            Me.axisAngle_YField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property AxisAngle_YSpecified() As Boolean
        Get
            Return Me.axisAngle_YFieldSpecified
        End Get
        Set
            Me.axisAngle_YFieldSpecified = value
        End Set
    End Property
    
    Public Property AxisAngle_Z() As Double
        Get
            Return Me.axisAngle_ZField
        End Get
        Set
            Me.axisAngle_ZField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property AxisAngle_ZSpecified() As Boolean
        Get
            Return Me.axisAngle_ZFieldSpecified
        End Get
        Set
            Me.axisAngle_ZFieldSpecified = value
        End Set
    End Property
    
    Public Property PlaneAngle_XY() As Double
        Get
            Return Me.planeAngle_XYField
        End Get
        Set
            Me.planeAngle_XYField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property PlaneAngle_XYSpecified() As Boolean
        Get
            Return Me.planeAngle_XYFieldSpecified
        End Get
        Set
            Me.planeAngle_XYFieldSpecified = value
        End Set
    End Property
    
    Public Property PlaneAngle_XZ() As Double
        Get
            Return Me.planeAngle_XZField
        End Get
        Set
            Me.planeAngle_XZField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property PlaneAngle_XZSpecified() As Boolean
        Get
            Return Me.planeAngle_XZFieldSpecified
        End Get
        Set
            Me.planeAngle_XZFieldSpecified = value
        End Set
    End Property
    
    Public Property PlaneAngle_YZ() As Double
        Get
            Return Me.planeAngle_YZField
        End Get
        Set
            Me.planeAngle_YZField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property PlaneAngle_YZSpecified() As Boolean
        Get
            Return Me.planeAngle_YZFieldSpecified
        End Get
        Set
            Me.planeAngle_YZFieldSpecified = value
        End Set
    End Property
    
    ''' <summary>
    ''' Creates the serializer for IPE_Angle on the first call and returns the cached one after
    ''' that. The field is Private Shared, so this cache is separate from the one kept by
    ''' IPE_Scalar.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(IPE_Angle))
            End If
            Return sSerializer
        End Get
    End Property
    
    ''' <summary>
    ''' Writes the object into an in-memory XML document and returns that document as a string.
    ''' Shadows hides IPE_Scalar's Serialize, so a call through an IPE_Scalar variable runs the base
    ''' version with the base serializer. The encoding is set on the writer so the XML declaration
    ''' names it, and the same encoding decodes the bytes back into text.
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
            ' Writing leaves the stream position at the end. Without rewinding, ReadToEnd would
            ' return an empty string.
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
    
    Public Overridable Shadows Function Serialize() As String
        ' Uses UTF-8 by default, so the returned XML declares encoding utf-8.
        Return Me.Serialize(System.Text.Encoding.UTF8)
    End Function
    
    ''' <summary>
    ''' Never lets a parse error escape. On success obj holds the result and exception is Nothing.
    ''' On any failure, including Nothing or malformed xml, obj stays Nothing, exception holds the
    ''' cause and the result is False. Both out parameters are cleared first so that values passed
    ''' in by the caller do not survive a failure.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As IPE_Angle, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = IPE_Angle.Deserialize(xml)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function
    
    ''' <summary>
    ''' Behaves like the three-argument overload but drops the exception, leaving only True or
    ''' False.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As IPE_Angle) As Boolean
        Dim exception As System.Exception = Nothing
        Return IPE_Angle.Deserialize(xml, obj, exception)
    End Function
    
    ''' <summary>
    ''' Parses xml through a StringReader and an XmlReader, and unlike the Boolean overloads it
    ''' throws on failure. For example, it raises InvalidOperationException when the text is not
    ''' well-formed or the root element does not match. Because the reader works on a string, any
    ''' encoding named in the XML declaration plays no part in decoding.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String) As IPE_Angle
        Dim oStringReader As System.IO.StringReader = Nothing
        Try
            oStringReader = New System.IO.StringReader(xml)

            Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(oStringReader)), IPE_Angle)
        Finally
            If (Not oStringReader Is Nothing) Then
                oStringReader.Dispose()
            End If
        End Try
    End Function
    
    ''' <summary>
    ''' Boolean wrapper for SaveToFile(fileName, encoding). It returns True after a successful
    ''' write, otherwise False with the cause in exception. The inner call is virtual, so a subclass
    ''' override of the two-argument Sub is the one that runs.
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
    
    ''' <summary>
    ''' Saves as UTF-8 and reports failure through exception instead of throwing.
    ''' </summary>
    Public Overridable Shadows Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        Return Me.SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function
    
    Public Overridable Shadows Sub SaveToFile(ByVal fileName As String)
        Me.SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub
    
    ''' <summary>
    ''' Serializes before opening the file, so an error leaves an existing file untouched.
    ''' Otherwise the file is replaced, written in the given encoding and ends with a line break.
    ''' </summary>
    Public Overridable Shadows Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
        Dim streamWriter As System.IO.StreamWriter = Nothing
        Try
            Dim xmlString As String = Me.Serialize(encoding)
            streamWriter = New System.IO.StreamWriter(fileName, False, encoding)
            streamWriter.WriteLine(xmlString)
            streamWriter.Close()
        Finally
            If (Not streamWriter Is Nothing) Then
                streamWriter.Dispose()
            End If
        End Try
    End Sub
    
    ''' <summary>
    ''' Loads the file and returns True, or returns False with obj set to Nothing and the cause in
    ''' exception. A missing file, an unreadable file and bad XML are all reported this way.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As IPE_Angle, ByRef exception As System.Exception) As Boolean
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
    
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As IPE_Angle, ByRef exception As System.Exception) As Boolean
        Return IPE_Angle.LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function
    
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As IPE_Angle) As Boolean
        Dim exception As System.Exception = Nothing
        Return IPE_Angle.LoadFromFile(fileName, obj, exception)
    End Function
    
    Public Shared Function LoadFromFile(ByVal fileName As String) As IPE_Angle
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function
    
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As IPE_Angle
        Dim file As System.IO.FileStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing
        Try
            ' FileMode.Open requires the file to exist, so a missing file raises
            ' FileNotFoundException here. FileAccess.Read opens it without write access.
            file = New System.IO.FileStream(fileName, FileMode.Open, FileAccess.Read)
            sr = New System.IO.StreamReader(file, encoding)
            ' Reads the whole file into memory and closes the file before parsing. The text is
            ' decoded with the given encoding unless a byte order mark in the file selects
            ' another.
            Dim xmlString As String = sr.ReadToEnd
            sr.Close()
            file.Close()

            ' Deserialize throws on bad XML, and the Finally block still releases the file and
            ' reader.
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
