' Stores optional distance values, Distance and the five values AxisDist_A through AxisDist_Z, and
' converts them to and from XML in the inspection-plusplus namespace with XmlSerializer. Each
' Double travels with a Specified flag that decides whether its element appears in the output and
' records whether it appeared in the input. String and file conversions all end in
' Serialize(encoding) or Deserialize(xml), which share a serializer cached for this class. The
' Boolean overloads trap exceptions and hand them back through out parameters.
Option Strict Off
Option Explicit On

Imports System.Xml.Serialization
Imports System.IO
Imports System.Text



''' <summary>
''' The root element is IPE_Distance in the inspection-plusplus namespace, and Deserialize fails for
''' XML rooted elsewhere. Being listed in IPE_Scalar's XmlInclude lets the base serializer write
''' this class too, marked with xsi:type.
''' </summary>
<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class IPE_Distance
    Inherits IPE_Scalar
    
    ''' <summary>
    ''' Every Double field here pairs with a Boolean flag that defaults to False. Until a flag is
    ''' set, its value is kept in memory but left out of the XML.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private axisDist_AField As Double
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private axisDist_AFieldSpecified As Boolean
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private axisDist_BField As Double
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private axisDist_BFieldSpecified As Boolean
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private axisDist_XField As Double
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private axisDist_XFieldSpecified As Boolean
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private axisDist_YField As Double
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private axisDist_YFieldSpecified As Boolean
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private axisDist_ZField As Double
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private axisDist_ZFieldSpecified As Boolean
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private distanceField As Double
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private distanceFieldSpecified As Boolean
    
    ''' <summary>
    ''' Holds this class's own serializer. Serializer creates it lazily and all conversion methods
    ''' below reuse it.
    ''' </summary>
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
    
    ''' <summary>
    ''' Written only when AxisDist_ASpecified is True. For example, AxisDist_A = 2.5 with the flag
    ''' True gives an AxisDist_A element, but with the flag False the element is omitted and a
    ''' reload returns 0.
    ''' </summary>
    Public Property AxisDist_A() As Double
        Get
            Return Me.axisDist_AField
        End Get
        Set
            Me.axisDist_AField = value
        End Set
    End Property
    
    ''' <summary>
    ''' XmlIgnore keeps the flag out of the XML. After Deserialize the flag is True exactly when the
    ''' AxisDist_A element was present.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property AxisDist_ASpecified() As Boolean
        Get
            Return Me.axisDist_AFieldSpecified
        End Get
        Set
            Me.axisDist_AFieldSpecified = value
        End Set
    End Property
    
    ''' <summary>
    ''' AxisDist_B, AxisDist_X, AxisDist_Y and AxisDist_Z below follow the same pairing, each with
    ''' its own flag.
    ''' </summary>
    Public Property AxisDist_B() As Double
        Get
            Return Me.axisDist_BField
        End Get
        Set
            Me.axisDist_BField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property AxisDist_BSpecified() As Boolean
        Get
            Return Me.axisDist_BFieldSpecified
        End Get
        Set
            Me.axisDist_BFieldSpecified = value
        End Set
    End Property
    
    Public Property AxisDist_X() As Double
        Get
            Return Me.axisDist_XField
        End Get
        Set
            Me.axisDist_XField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property AxisDist_XSpecified() As Boolean
        Get
            Return Me.axisDist_XFieldSpecified
        End Get
        Set
            Me.axisDist_XFieldSpecified = value
        End Set
    End Property
    
    Public Property AxisDist_Y() As Double
        Get
            Return Me.axisDist_YField
        End Get
        Set
            Me.axisDist_YField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property AxisDist_YSpecified() As Boolean
        Get
            Return Me.axisDist_YFieldSpecified
        End Get
        Set
            Me.axisDist_YFieldSpecified = value
        End Set
    End Property
    
    Public Property AxisDist_Z() As Double
        Get
            Return Me.axisDist_ZField
        End Get
        Set
            Me.axisDist_ZField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property AxisDist_ZSpecified() As Boolean
        Get
            Return Me.axisDist_ZFieldSpecified
        End Get
        Set
            Me.axisDist_ZFieldSpecified = value
        End Set
    End Property
    
    ''' <summary>
    ''' A Distance of 0 can be told apart from an absent one only through DistanceSpecified. A
    ''' measured 0 must set the flag, or it is dropped on save.
    ''' </summary>
    Public Property Distance() As Double
        Get
            Return Me.distanceField
        End Get
        Set
            Me.distanceField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property DistanceSpecified() As Boolean
        Get
            Return Me.distanceFieldSpecified
        End Get
        Set
            Me.distanceFieldSpecified = value
        End Set
    End Property
    
    ''' <summary>
    ''' Builds the IPE_Distance serializer once and then returns the cached instance.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(IPE_Distance))
            End If
            Return sSerializer
        End Get
    End Property
    
    ''' <summary>
    ''' Serializes into a MemoryStream through an XmlWriter set to the given encoding, then decodes
    ''' the bytes back with that encoding. Shadows means a call made through an IPE_Scalar reference
    ''' runs IPE_Scalar's version rather than this one.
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
            ' Rewinds the stream so the reader starts at the first byte rather than at the end,
            ' where writing stopped.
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
    ''' Returns False instead of throwing. It clears obj and exception first, so on failure obj is
    ''' Nothing and exception holds the cause.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As IPE_Distance, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = IPE_Distance.Deserialize(xml)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function
    
    ''' <summary>
    ''' Same as the overload above, with the exception discarded.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As IPE_Distance) As Boolean
        Dim exception As System.Exception = Nothing
        Return IPE_Distance.Deserialize(xml, obj, exception)
    End Function
    
    ''' <summary>
    ''' Throws on malformed XML, on a wrong root element, or when xml is Nothing. The Boolean
    ''' overloads catch these cases.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String) As IPE_Distance
        Dim oStringReader As System.IO.StringReader = Nothing
        Try
            oStringReader = New System.IO.StringReader(xml)

            Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(oStringReader)), IPE_Distance)
        Finally
            If (Not oStringReader Is Nothing) Then
                oStringReader.Dispose()
            End If
        End Try
    End Function
    
    ''' <summary>
    ''' Turns any exception from the two-argument SaveToFile into a False result plus the exception,
    ''' and returns True otherwise.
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
    ''' Gives the same result whether the file is missing, unreadable or holds bad XML: False, obj
    ''' Nothing and the exception set.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As IPE_Distance, ByRef exception As System.Exception) As Boolean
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
    
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As IPE_Distance, ByRef exception As System.Exception) As Boolean
        Return IPE_Distance.LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function
    
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As IPE_Distance) As Boolean
        Dim exception As System.Exception = Nothing
        Return IPE_Distance.LoadFromFile(fileName, obj, exception)
    End Function
    
    Public Shared Function LoadFromFile(ByVal fileName As String) As IPE_Distance
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function
    
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As IPE_Distance
        Dim file As System.IO.FileStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing
        Try
            ' Opens the existing file for reading only, and a missing file throws here.
            file = New System.IO.FileStream(fileName, FileMode.Open, FileAccess.Read)
            sr = New System.IO.StreamReader(file, encoding)
            ' Decodes the whole file with the given encoding, unless a byte order mark overrides
            ' it, before any parsing starts.
            Dim xmlString As String = sr.ReadToEnd
            sr.Close()
            file.Close()

            ' Parses only after the file is closed. The Finally block still disposes both objects
            ' if reading throws.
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
