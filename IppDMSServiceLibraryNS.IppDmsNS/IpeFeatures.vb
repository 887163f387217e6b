''' <summary>
''' Holds inspected edge points, cut points, planes and limited planes as XML-serializable classes.
''' Each class adds optional numbers or a vector to its base class and carries its own copy of the
''' same text and file round-trip members. Saving runs SaveToFile into Serialize, which writes
''' through a lazily built XmlSerializer cached in a shared field of that class. Loading runs
''' LoadFromFile into Deserialize, which parses the read text with that same serializer. The Boolean
''' overloads wrap the throwing ones and return any exception through a ByRef argument.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),
 System.SerializableAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.inspection-plusplus.org"),
 System.Xml.Serialization.XmlRootAttribute(Namespace:="http://www.inspection-plusplus.org", IsNullable:=False)>
Public Class Inspected_IPE_EdgePoint
    Inherits Inspected_IPE_CurvePoint

    ''' <summary>
    ''' Backing value of EdgeRadius, hidden from editor member lists so callers use the property.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>
    Private edgeRadiusField As Double

    ''' <summary>
    ''' Starts False, so a new point writes no EdgeRadius element until this flag is set.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>
    Private edgeRadiusFieldSpecified As Boolean

    ''' <summary>
    ''' Each class in this file declares its own shared field of this name, so this cache holds a
    ''' serializer only for Inspected_IPE_EdgePoint and is shared by all its instances.
    ''' </summary>
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

    ''' <summary>
    ''' Measured edge radius; for example EdgeRadius = 2.5 with EdgeRadiusSpecified = False produces
    ''' no element, and loading that XML gives 0 with the flag still False.
    ''' </summary>
    Public Property EdgeRadius() As Double
        Get
            Return Me.edgeRadiusField
        End Get
        Set(value As Double)
            Me.edgeRadiusField = value
        End Set
    End Property

    ''' <summary>
    ''' Follows the XmlSerializer Specified convention: the flag decides whether EdgeRadius is
    ''' emitted and is set True on load when the element is present, while XmlIgnore keeps the flag
    ''' itself out of the XML.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()>
    Public Property EdgeRadiusSpecified() As Boolean
        Get
            Return Me.edgeRadiusFieldSpecified
        End Get
        Set(value As Boolean)
            Me.edgeRadiusFieldSpecified = value
        End Set
    End Property

    ''' <summary>
    ''' Built on first access and then reused by every later Serialize and Deserialize call of this
    ''' class.
    ''' </summary>
    Private Shared ReadOnly Property Serializer As System.Xml.Serialization.XmlSerializer
        Get
            If sSerializer Is Nothing Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Inspected_IPE_EdgePoint))
            End If
            Return sSerializer
        End Get
    End Property

    ''' <summary>
    ''' Produces the XML text of this object. Shadows hides any base-class member named Serialize,
    ''' so a call through an Inspected_IPE_CurvePoint variable reaches the base version instead. The
    ''' encoding goes to the XmlWriter, which names it in the XML declaration, and is also used to
    ''' decode the bytes back into the returned string.
    ''' </summary>
    Public Shadows Overridable Function Serialize(encoding As System.Text.Encoding) As String
        Dim retVal As String
        Dim sReader As System.IO.StreamReader = Nothing
        Dim ms As System.IO.MemoryStream = Nothing

        Try
            ' Output goes to bytes in memory first so the chosen encoding shapes the result, and
            ' is decoded back afterwards.
            ms = New System.IO.MemoryStream()
            Dim wSettings As System.Xml.XmlWriterSettings = New System.Xml.XmlWriterSettings()
            wSettings.Encoding = encoding
            Dim iW As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(ms, wSettings)
            ' Writes a root element named after this class in the class's XML namespace; optional
            ' Doubles appear only when their Specified flag is True.
            Serializer.Serialize(iW, Me)
            ' Rewinds to the first byte the writer produced; without it ReadToEnd would start at
            ' the end and return an empty string.
            ms.Seek(0, System.IO.SeekOrigin.Begin)
            ' StreamReader picks the decoding from a byte-order mark when the writer emitted
            ' one, and otherwise reads with the chosen encoding.
            sReader = New System.IO.StreamReader(ms, encoding)
            retVal = sReader.ReadToEnd()

        Finally

            ' Both streams are released even when serialization throws; in that case the exception
            ' propagates and retVal is never returned.
            If (Not sReader Is Nothing) Then
                sReader.Dispose()

            End If

            If (Not ms Is Nothing) Then
                ms.Dispose()

            End If

        End Try
        Return retVal
    End Function

    ''' <summary>
    ''' Defaults to UTF-8, and because Serialize(encoding) is Overridable, a derived override of it
    ''' also changes what this overload returns.
    ''' </summary>
    Public Shadows Overridable Function Serialize() As String
        Return Serialize(System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Never throws. obj and exception are cleared first, so a failure leaves obj = Nothing, the
    ''' caught exception and False; on success obj holds the parsed point.
    ''' </summary>
    Public Shared Function Deserialize(xml As String, ByRef obj As Inspected_IPE_EdgePoint, ByRef exception As Exception) As Boolean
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
    ''' Same as the three-argument form but discards the error, leaving only False and obj = Nothing
    ''' to signal failure.
    ''' </summary>
    Public Shared Function Deserialize(xml As String, ByRef obj As Inspected_IPE_EdgePoint) As Boolean
        Dim exception As Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    ''' <summary>
    ''' Throwing parse used by the other overloads. The text must have an Inspected_IPE_EdgePoint
    ''' root in the class's namespace, otherwise XmlSerializer raises InvalidOperationException; a
    ''' Nothing string already fails in the StringReader constructor.
    ''' </summary>
    Public Shared Function Deserialize(xml As String) As Inspected_IPE_EdgePoint
        Dim sReader As System.IO.StringReader = Nothing
        Try
            sReader = New System.IO.StringReader(xml)
            ' Parsing from a string means the encoding named in the XML declaration plays no part;
            ' CType only narrows the Object the serializer returns.
            Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sReader)), Inspected_IPE_EdgePoint)

        Finally
            If (Not sReader Is Nothing) Then
                sReader.Dispose()

            End If

        End Try
    End Function

    ''' <summary>
    ''' Wraps the throwing save, so failures from serialization or file access come back through
    ''' exception with False.
    ''' </summary>
    Public Shadows Overridable Function SaveToFile(fileName As String, encoding As System.Text.Encoding, ByRef exception As Exception) As Boolean
        exception = Nothing

        Try
            SaveToFile(fileName, encoding)
            Return True
        Catch e As Exception
            exception = e
            Return False
        End Try
    End Function

    ''' <summary>
    ''' UTF-8 form of the error-returning save.
    ''' </summary>
    Public Shadows Overridable Function SaveToFile(fileName As String, ByRef exception As Exception) As Boolean
        Return SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function

    ''' <summary>
    ''' Throwing save in UTF-8.
    ''' </summary>
    Public Shadows Overridable Sub SaveToFile(fileName As String)
        SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub

    ''' <summary>
    ''' Serializes before the file is opened, so if serialization throws, the target file is neither
    ''' created nor truncated.
    ''' </summary>
    Public Shadows Overridable Sub SaveToFile(fileName As String, encoding As System.Text.Encoding)
        Dim sw As System.IO.StreamWriter = Nothing

        Try
            Dim xml As String = Serialize(encoding)
            ' The file bytes are in the encoding that was passed; that argument
            ' also affects the text produced by Serialize. False means an existing file is
            ' overwritten. WriteLine adds a line break after the document.
            sw = New System.IO.StreamWriter(fileName, False, encoding)
            sw.WriteLine(xml)
            ' Close flushes the text to disk; the Dispose in Finally matters only when the
            ' constructor or WriteLine failed, and after Close it has no further effect.
            sw.Close()
        Finally
            If (Not sw Is Nothing) Then
                sw.Dispose()
            End If

        End Try
    End Sub

    ''' <summary>
    ''' Non-throwing load: a missing file, unreadable bytes or invalid XML all end with obj =
    ''' Nothing, the exception set and a False result.
    ''' </summary>
    Public Shared Function LoadFromFile(fileName As String, encoding As System.Text.Encoding, ByRef obj As Inspected_IPE_EdgePoint, ByRef exception As Exception) As Boolean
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

    ''' <summary>
    ''' Supplies UTF-8; the two-argument form below passes through here, so every Boolean load ends
    ''' in the encoding-taking throwing overload.
    ''' </summary>
    Public Shared Function LoadFromFile(fileName As String, ByRef obj As Inspected_IPE_EdgePoint, ByRef exception As Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    Public Shared Function LoadFromFile(fileName As String, ByRef obj As Inspected_IPE_EdgePoint) As Boolean
        Dim exception As Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    ''' <summary>
    ''' Throwing load in UTF-8.
    ''' </summary>
    Public Shared Function LoadFromFile(fileName As String) As Inspected_IPE_EdgePoint
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Reads the whole file as text, then parses it. FileMode.Open requires the file to exist and
    ''' raises FileNotFoundException otherwise, and FileAccess.Read lets read-only files load.
    ''' </summary>
    Public Shared Function LoadFromFile(fileName As String, encoding As System.Text.Encoding) As Inspected_IPE_EdgePoint
        Dim file As System.IO.FileStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing

        Try
            file = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            ' This StreamReader constructor also detects a byte-order mark, so a file starting
            ' with a BOM is decoded by the mark rather than by the encoding argument.
            sr = New System.IO.StreamReader(file, encoding)
            Dim xml As String = sr.ReadToEnd()
            ' Closing before parsing releases the file handle while Deserialize runs, so a parse
            ' error cannot leave the file open.
            sr.Close()
            file.Close()
            Return Deserialize(xml)

        Finally

            ' Covers failures before the explicit closes, such as a read error; disposing a stream
            ' that is already closed does nothing further.
            If (Not file Is Nothing) Then
                file.Dispose()
            End If
            If (Not sr Is Nothing) Then
                sr.Dispose()
            End If
        End Try
    End Function

End Class

''' <summary>
''' Inspected curve point that adds an optional trim difference; its save and load members mirror
''' those of Inspected_IPE_EdgePoint but use a serializer built for this type, so its XML root is
''' Inspected_IPE_CutPoint.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),
 System.SerializableAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.inspection-plusplus.org"),
 System.Xml.Serialization.XmlRootAttribute(Namespace:="http://www.inspection-plusplus.org", IsNullable:=False)>
Public Class Inspected_IPE_CutPoint
    Inherits Inspected_IPE_CurvePoint

    ''' <summary>
    ''' Backing value of TrimDiff, hidden from editor member lists.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>
    Private trimDiffField As Double

    ''' <summary>
    ''' Defaults to False, so a new cut point writes no TrimDiff element until this is set.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>
    Private trimDiffFieldSpecified As Boolean

    ''' <summary>
    ''' Serializer cache for this class only, separate from the same-named fields of the other
    ''' classes here.
    ''' </summary>
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

    ''' <summary>
    ''' Measured trim difference; for example TrimDiff = -0.4 with TrimDiffSpecified = True is
    ''' written as an element, while with the flag False it is dropped and reads back as 0.
    ''' </summary>
    Public Property TrimDiff() As Double
        Get
            Return Me.trimDiffField
        End Get
        Set(value As Double)
            Me.trimDiffField = value
        End Set
    End Property

    ''' <summary>
    ''' Specified flag for TrimDiff, set True by XmlSerializer on load when the element exists and
    ''' never written itself.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()>
    Public Property TrimDiffSpecified() As Boolean
        Get
            Return Me.trimDiffFieldSpecified
        End Get
        Set(value As Boolean)
            Me.trimDiffFieldSpecified = value
        End Set
    End Property

    ''' <summary>
    ''' Created on first use and reused by Serialize and Deserialize of this class.
    ''' </summary>
    Private Shared ReadOnly Property Serializer As System.Xml.Serialization.XmlSerializer
        Get
            If sSerializer Is Nothing Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Inspected_IPE_CutPoint))
            End If
            Return sSerializer
        End Get
    End Property

    ''' <summary>
    ''' Same steps as the edge point version: XmlWriter into memory with the given encoding, rewind,
    ''' decode back to a string. Because of Shadows, a cut point held in an Inspected_IPE_CurvePoint
    ''' variable serializes through the base member instead.
    ''' </summary>
    Public Shadows Overridable Function Serialize(encoding As System.Text.Encoding) As String
        Dim retVal As String
        Dim sReader As System.IO.StreamReader = Nothing
        Dim ms As System.IO.MemoryStream = Nothing

        Try
            ms = New System.IO.MemoryStream()
            Dim wSettings As System.Xml.XmlWriterSettings = New System.Xml.XmlWriterSettings()
            wSettings.Encoding = encoding
            Dim iW As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(ms, wSettings)
            Serializer.Serialize(iW, Me)
            ' Without the rewind the reader would see no bytes and the result would be empty.
            ms.Seek(0, System.IO.SeekOrigin.Begin)
            sReader = New System.IO.StreamReader(ms, encoding)
            retVal = sReader.ReadToEnd()

        Finally

            If (Not sReader Is Nothing) Then
                sReader.Dispose()

            End If

            If (Not ms Is Nothing) Then
                ms.Dispose()

            End If

        End Try
        Return retVal
    End Function

    Public Shadows Overridable Function Serialize() As String
        Return Serialize(System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Returns False instead of throwing, and obj stays Nothing unless parsing succeeded.
    ''' </summary>
    Public Shared Function Deserialize(xml As String, ByRef obj As Inspected_IPE_CutPoint, ByRef exception As Exception) As Boolean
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

    Public Shared Function Deserialize(xml As String, ByRef obj As Inspected_IPE_CutPoint) As Boolean
        Dim exception As Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    ''' <summary>
    ''' Expects an Inspected_IPE_CutPoint root, so XML written by Inspected_IPE_EdgePoint fails here
    ''' with InvalidOperationException because its root name differs.
    ''' </summary>
    Public Shared Function Deserialize(xml As String) As Inspected_IPE_CutPoint
        Dim sReader As System.IO.StringReader = Nothing
        Try
            sReader = New System.IO.StringReader(xml)
            Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sReader)), Inspected_IPE_CutPoint)

        Finally
            If (Not sReader Is Nothing) Then
                sReader.Dispose()

            End If

        End Try
    End Function

    ''' <summary>
    ''' Error-returning save; exception receives whatever the throwing SaveToFile raised.
    ''' </summary>
    Public Shadows Overridable Function SaveToFile(fileName As String, encoding As System.Text.Encoding, ByRef exception As Exception) As Boolean
        exception = Nothing

        Try
            SaveToFile(fileName, encoding)
            Return True
        Catch e As Exception
            exception = e
            Return False
        End Try
    End Function

    Public Shadows Overridable Function SaveToFile(fileName As String, ByRef exception As Exception) As Boolean
        Return SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function

    Public Shadows Overridable Sub SaveToFile(fileName As String)
        SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub

    ''' <summary>
    ''' XML is produced before the file is opened, so a serialization error leaves any existing file
    ''' intact.
    ''' </summary>
    Public Shadows Overridable Sub SaveToFile(fileName As String, encoding As System.Text.Encoding)
        Dim sw As System.IO.StreamWriter = Nothing

        Try
            Dim xml As String = Serialize(encoding)
            ' Written in the given encoding, and any existing file is overwritten.
            sw = New System.IO.StreamWriter(fileName, False, encoding)
            ' The line break added after the document is trailing whitespace, which the XML parser
            ' accepts when the file is loaded again.
            sw.WriteLine(xml)
            sw.Close()
        Finally

            If (Not sw Is Nothing) Then
                sw.Dispose()
            End If

        End Try
    End Sub

    ''' <summary>
    ''' Resets both outputs, then turns any load failure into False with the exception returned.
    ''' </summary>
    Public Shared Function LoadFromFile(fileName As String, encoding As System.Text.Encoding, ByRef obj As Inspected_IPE_CutPoint, ByRef exception As Exception) As Boolean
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

    Public Shared Function LoadFromFile(fileName As String, ByRef obj As Inspected_IPE_CutPoint, ByRef exception As Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    Public Shared Function LoadFromFile(fileName As String, ByRef obj As Inspected_IPE_CutPoint) As Boolean
        Dim exception As Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Public Shared Function LoadFromFile(fileName As String) As Inspected_IPE_CutPoint
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Reads the file fully, closes it, then hands the text to Deserialize; a missing file raises
    ''' FileNotFoundException from the FileStream constructor.
    ''' </summary>
    Public Shared Function LoadFromFile(fileName As String, encoding As System.Text.Encoding) As Inspected_IPE_CutPoint
        Dim file As System.IO.FileStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing

        Try
            file = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            sr = New System.IO.StreamReader(file, encoding)
            Dim xml As String = sr.ReadToEnd()
            sr.Close()
            file.Close()
            Return Deserialize(xml)

        Finally
            ' Only does work if an exception interrupted the reads before the explicit closes.
            If (Not file Is Nothing) Then
                file.Dispose()
            End If

            If (Not sr Is Nothing) Then
                sr.Dispose()

            End If
        End Try
    End Function

End Class

''' <summary>
''' Inspected plane with a main axis vector. The XmlInclude list lets this class's serializer also
''' write and read Inspected_IPE_LimitedPlane, Inspected_IPE_SectionPlane and Inspected_IPE_Annulus
''' objects, which it marks with an xsi:type attribute on the root.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),
 System.SerializableAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.inspection-plusplus.org"),
 System.Xml.Serialization.XmlRootAttribute(Namespace:="http://www.inspection-plusplus.org", IsNullable:=False),
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_LimitedPlane)),
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_SectionPlane)),
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_Annulus))>
Public Class Inspected_IPE_Plane
    Inherits Inspected_IPE_Geometric

    ''' <summary>
    ''' Backing value of MainAxis; unlike the Double values in this file, it has no Specified
    ''' partner.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>
    Private mainAxisField As Vector3D

    ''' <summary>
    ''' Serializer cache for Inspected_IPE_Plane; Inspected_IPE_LimitedPlane keeps its own, so a
    ''' limited plane saved through its own members gets a LimitedPlane root.
    ''' </summary>
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

    ''' <summary>
    ''' Main axis of the plane, written as a MainAxis element.
    ''' </summary>
    Public Property MainAxis() As Vector3D
        Get
            Return Me.mainAxisField
        End Get
        Set(value As Vector3D)
            Me.mainAxisField = value
        End Set
    End Property

    ''' <summary>
    ''' Built on first use for Inspected_IPE_Plane together with the derived types named in
    ''' XmlInclude.
    ''' </summary>
    Private Shared ReadOnly Property Serializer As System.Xml.Serialization.XmlSerializer
        Get
            If sSerializer Is Nothing Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Inspected_IPE_Plane))
            End If
            Return sSerializer
        End Get
    End Property

    ''' <summary>
    ''' If Me is a derived plane reached through an Inspected_IPE_Plane reference, this member runs
    ''' and the root stays Inspected_IPE_Plane with an xsi:type naming the derived class; the
    ''' derived class's own Serialize writes its own root instead.
    ''' </summary>
    Public Shadows Overridable Function Serialize(encoding As System.Text.Encoding) As String
        Dim retVal As String
        Dim sReader As System.IO.StreamReader = Nothing
        Dim ms As System.IO.MemoryStream = Nothing

        Try
            ms = New System.IO.MemoryStream()
            Dim wSettings As System.Xml.XmlWriterSettings = New System.Xml.XmlWriterSettings()
            wSettings.Encoding = encoding
            Dim iW As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(ms, wSettings)
            Serializer.Serialize(iW, Me)
            ' Rewinds before decoding so the whole document is read back.
            ms.Seek(0, System.IO.SeekOrigin.Begin)
            sReader = New System.IO.StreamReader(ms, encoding)
            retVal = sReader.ReadToEnd()

        Finally

            If (Not sReader Is Nothing) Then
                sReader.Dispose()

            End If

            If (Not ms Is Nothing) Then
                ms.Dispose()

            End If

        End Try
        Return retVal
    End Function

    Public Shadows Overridable Function Serialize() As String
        Return Serialize(System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Non-throwing parse; obj is Nothing and exception set whenever False is returned.
    ''' </summary>
    Public Shared Function Deserialize(xml As String, ByRef obj As Inspected_IPE_Plane, ByRef exception As Exception) As Boolean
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

    Public Shared Function Deserialize(xml As String, ByRef obj As Inspected_IPE_Plane) As Boolean
        Dim exception As Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    ''' <summary>
    ''' Accepts an Inspected_IPE_Plane root and can return a derived plane object when that root
    ''' carries a matching xsi:type; a document with an Inspected_IPE_LimitedPlane root fails here.
    ''' </summary>
    Public Shared Function Deserialize(xml As String) As Inspected_IPE_Plane
        Dim sReader As System.IO.StringReader = Nothing
        Try
            sReader = New System.IO.StringReader(xml)
            Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sReader)), Inspected_IPE_Plane)

        Finally
            If (Not sReader Is Nothing) Then
                sReader.Dispose()

            End If

        End Try
    End Function

    ''' <summary>
    ''' Error-returning save that catches everything the throwing overload raises.
    ''' </summary>
    Public Shadows Overridable Function SaveToFile(fileName As String, encoding As System.Text.Encoding, ByRef exception As Exception) As Boolean
        exception = Nothing

        Try
            SaveToFile(fileName, encoding)
            Return True
        Catch e As Exception
            exception = e
            Return False
        End Try
    End Function

    Public Shadows Overridable Function SaveToFile(fileName As String, ByRef exception As Exception) As Boolean
        Return SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function

    Public Shadows Overridable Sub SaveToFile(fileName As String)
        SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub

    ''' <summary>
    ''' Serializes first so the file is untouched if that step fails.
    ''' </summary>
    Public Shadows Overridable Sub SaveToFile(fileName As String, encoding As System.Text.Encoding)
        Dim sw As System.IO.StreamWriter = Nothing

        Try
            Dim xml As String = Serialize(encoding)
            ' Written in the given encoding, and any existing file is overwritten.
            sw = New System.IO.StreamWriter(fileName, False, encoding)
            sw.WriteLine(xml)
            sw.Close()
        Finally

            If (Not sw Is Nothing) Then
                sw.Dispose()
            End If

        End Try
    End Sub

    ''' <summary>
    ''' Clears obj and exception, then reports any load failure through them with False.
    ''' </summary>
    Public Shared Function LoadFromFile(fileName As String, encoding As System.Text.Encoding, ByRef obj As Inspected_IPE_Plane, ByRef exception As Exception) As Boolean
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

    Public Shared Function LoadFromFile(fileName As String, ByRef obj As Inspected_IPE_Plane, ByRef exception As Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    Public Shared Function LoadFromFile(fileName As String, ByRef obj As Inspected_IPE_Plane) As Boolean
        Dim exception As Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Public Shared Function LoadFromFile(fileName As String) As Inspected_IPE_Plane
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Reads the whole file as text, closes it, then parses; a BOM in the file overrides the
    ''' encoding argument.
    ''' </summary>
    Public Shared Function LoadFromFile(fileName As String, encoding As System.Text.Encoding) As Inspected_IPE_Plane
        Dim file As System.IO.FileStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing

        Try
            file = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            sr = New System.IO.StreamReader(file, encoding)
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

End Class

''' <summary>
''' Plane bounded by optional length and width. Its XmlInclude covers Inspected_IPE_SectionPlane
''' only, and its own serializer writes an Inspected_IPE_LimitedPlane root.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),
 System.SerializableAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.inspection-plusplus.org"),
 System.Xml.Serialization.XmlRootAttribute(Namespace:="http://www.inspection-plusplus.org", IsNullable:=False),
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_SectionPlane))>
Public Class Inspected_IPE_LimitedPlane
    Inherits Inspected_IPE_Plane

    ''' <summary>
    ''' Backing value of Length, hidden from editor member lists.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>
    Private lengthField As Double

    ''' <summary>
    ''' Starts False, so Length is omitted from the XML until set.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>
    Private lengthFieldSpecified As Boolean

    ''' <summary>
    ''' Backing value of Width, hidden from editor member lists.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>
    Private widthField As Double

    ''' <summary>
    ''' Starts False, so Width is omitted from the XML until set.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>
    Private widthFieldSpecified As Boolean

    ''' <summary>
    ''' Serializer cache separate from the one in Inspected_IPE_Plane.
    ''' </summary>
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

    ''' <summary>
    ''' Each dimension is written independently: Length = 120 with LengthSpecified = True and
    ''' WidthSpecified = False yields a Length element only, and reading it back gives Width = 0
    ''' with WidthSpecified False.
    ''' </summary>
    Public Property Length() As Double
        Get
            Return Me.lengthField
        End Get
        Set(value As Double)
            Me.lengthField = value
        End Set
    End Property

    ''' <summary>
    ''' XmlSerializer sets this True on load when a Length element is present; XmlIgnore keeps it
    ''' out of the XML.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()>
    Public Property LengthSpecified() As Boolean
        Get
            Return Me.lengthFieldSpecified
        End Get
        Set(value As Boolean)
            Me.lengthFieldSpecified = value
        End Set
    End Property

    ''' <summary>
    ''' Plane width, emitted only while WidthSpecified is True.
    ''' </summary>
    Public Property Width() As Double
        Get
            Return Me.widthField
        End Get
        Set(value As Double)
            Me.widthField = value
        End Set
    End Property

    ''' <summary>
    ''' Set True on load when a Width element is present and never written itself.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()>
    Public Property WidthSpecified() As Boolean
        Get
            Return Me.widthFieldSpecified
        End Get
        Set(value As Boolean)
            Me.widthFieldSpecified = value
        End Set
    End Property

    ''' <summary>
    ''' Built on first use for Inspected_IPE_LimitedPlane and reused afterwards.
    ''' </summary>
    Private Shared ReadOnly Property Serializer As System.Xml.Serialization.XmlSerializer
        Get
            If sSerializer Is Nothing Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Inspected_IPE_LimitedPlane))
            End If
            Return sSerializer
        End Get
    End Property

    ''' <summary>
    ''' Shadows the Inspected_IPE_Plane version, so a limited plane serialized through an
    ''' Inspected_IPE_LimitedPlane reference gets its own root, while through an Inspected_IPE_Plane
    ''' reference it gets the base root with xsi:type.
    ''' </summary>
    Public Shadows Overridable Function Serialize(encoding As System.Text.Encoding) As String
        Dim retVal As String
        Dim sReader As System.IO.StreamReader = Nothing
        Dim ms As System.IO.MemoryStream = Nothing

        Try
            ms = New System.IO.MemoryStream()
            Dim wSettings As System.Xml.XmlWriterSettings = New System.Xml.XmlWriterSettings()
            wSettings.Encoding = encoding
            Dim iW As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(ms, wSettings)
            Serializer.Serialize(iW, Me)
            ms.Seek(0, System.IO.SeekOrigin.Begin)
            sReader = New System.IO.StreamReader(ms, encoding)
            retVal = sReader.ReadToEnd()

        Finally

            If (Not sReader Is Nothing) Then
                sReader.Dispose()

            End If

            If (Not ms Is Nothing) Then
                ms.Dispose()

            End If

        End Try
        Return retVal
    End Function

    Public Shadows Overridable Function Serialize() As String
        Return Serialize(System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Never throws; failure leaves obj = Nothing and the exception set.
    ''' </summary>
    Public Shared Function Deserialize(xml As String, ByRef obj As Inspected_IPE_LimitedPlane, ByRef exception As Exception) As Boolean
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

    Public Shared Function Deserialize(xml As String, ByRef obj As Inspected_IPE_LimitedPlane) As Boolean
        Dim exception As Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    ''' <summary>
    ''' Expects an Inspected_IPE_LimitedPlane root in the class's namespace; other roots raise
    ''' InvalidOperationException.
    ''' </summary>
    Public Shared Function Deserialize(xml As String) As Inspected_IPE_LimitedPlane
        Dim sReader As System.IO.StringReader = Nothing
        Try
            sReader = New System.IO.StringReader(xml)
            Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sReader)), Inspected_IPE_LimitedPlane)

        Finally
            If (Not sReader Is Nothing) Then
                sReader.Dispose()

            End If

        End Try
    End Function

    ''' <summary>
    ''' Returns False with the exception instead of letting a save failure propagate.
    ''' </summary>
    Public Shadows Overridable Function SaveToFile(fileName As String, encoding As System.Text.Encoding, ByRef exception As Exception) As Boolean
        exception = Nothing

        Try
            SaveToFile(fileName, encoding)
            Return True
        Catch e As Exception
            exception = e
            Return False
        End Try
    End Function

    Public Shadows Overridable Function SaveToFile(fileName As String, ByRef exception As Exception) As Boolean
        Return SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function

    Public Shadows Overridable Sub SaveToFile(fileName As String)
        SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub

    ''' <summary>
    ''' The XML is built before the file is opened, so a failing serialization does not truncate an
    ''' existing file.
    ''' </summary>
    Public Shadows Overridable Sub SaveToFile(fileName As String, encoding As System.Text.Encoding)
        Dim sw As System.IO.StreamWriter = Nothing

        Try
            Dim xml As String = Serialize(encoding)
            ' Written in the given encoding, and any existing file is overwritten.
            sw = New System.IO.StreamWriter(fileName, False, encoding)
            sw.WriteLine(xml)
            sw.Close()
        Finally

            If (Not sw Is Nothing) Then
                sw.Dispose()
            End If

        End Try
    End Sub

    ''' <summary>
    ''' Resets both outputs, then maps any load failure to False with the exception returned.
    ''' </summary>
    Public Shared Function LoadFromFile(fileName As String, encoding As System.Text.Encoding, ByRef obj As Inspected_IPE_LimitedPlane, ByRef exception As Exception) As Boolean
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

    Public Shared Function LoadFromFile(fileName As String, ByRef obj As Inspected_IPE_LimitedPlane, ByRef exception As Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    Public Shared Function LoadFromFile(fileName As String, ByRef obj As Inspected_IPE_LimitedPlane) As Boolean
        Dim exception As Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Public Shared Function LoadFromFile(fileName As String) As Inspected_IPE_LimitedPlane
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Reads the file fully and closes it before parsing; FileMode.Open raises
    ''' FileNotFoundException when the file does not exist.
    ''' </summary>
    Public Shared Function LoadFromFile(fileName As String, encoding As System.Text.Encoding) As Inspected_IPE_LimitedPlane
        Dim file As System.IO.FileStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing

        Try
            file = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            sr = New System.IO.StreamReader(file, encoding)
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

End Class
