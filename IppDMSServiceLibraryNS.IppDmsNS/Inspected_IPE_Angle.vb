Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Xml.Serialization

''' <summary>
''' Represents an angle between vectors.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"), _
 System.Serializable(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"), _
 System.Xml.Serialization.XmlRoot([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=False)> _
Public Class Inspected_IPE_Angle
	Inherits Inspected_IPE_Scalar
	
	''' <summary>
	''' The seven angles are stored independently, and nothing here keeps them consistent with one
	''' another. Any subset may appear in the XML, each one controlled by its own Specified flag.
	''' </summary>
	<System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
	Private angleField As Double
	
	<System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
	Private angleFieldSpecified As Boolean
	
	<System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
	Private axisAngle_XField As Double
	
	<System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
	Private axisAngle_XFieldSpecified As Boolean
	
	<System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
	Private axisAngle_YField As Double
	
	<System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
	Private axisAngle_YFieldSpecified As Boolean
	
	<System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
	Private axisAngle_ZField As Double
	
	<System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
	Private axisAngle_ZFieldSpecified As Boolean
	
	<System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
	Private planeAngle_XYField As Double
	
	<System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
	Private planeAngle_XYFieldSpecified As Boolean
	
	<System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
	Private planeAngle_XZField As Double
	
	<System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
	Private planeAngle_XZFieldSpecified As Boolean
	
	<System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
	Private planeAngle_YZField As Double
	
	<System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
	Private planeAngle_YZFieldSpecified As Boolean
	
	Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
	
	''' <summary>
	''' General angle measure.
	''' </summary>
	''' <remarks>UNIT: Degree [-180 .. 180]. SI = Degree</remarks>
	Public Property Angle() As Double
		Get
			' The documented [-180 .. 180] range is not checked. Any Double, including NaN or 540,
			' is stored and serialized as given.
			Return Me.angleField
		End Get
		Set
			Me.angleField = value
		End Set
	End Property
	
	''' <summary>
	''' Setting Angle alone leaves this flag False, so the value is not written. Reading an XML
	''' document that contains an Angle element sets the flag to True.
	''' </summary>
	<System.Xml.Serialization.XmlIgnoreAttribute()> _
	Public Property AngleSpecified() As Boolean
		Get
			Return Me.angleFieldSpecified
		End Get
		Set
			Me.angleFieldSpecified = value
		End Set
	End Property
	
	''' <summary>
	''' Angle between current vector and a Axis X.
	''' </summary>
	''' <remarks>UNIT: Degree [-180 .. 180]. SI = Degree</remarks>
	Public Property AxisAngle_X() As Double
		Get
			Return Me.axisAngle_XField
		End Get
		Set
			Me.axisAngle_XField = value
		End Set
	End Property
	
	''' <summary>
	''' While AxisAngle_XSpecified is False, AxisAngle_X is omitted on write and reads back as 0.
	''' Test the flag rather than the value to tell a measured zero from a missing one.
	''' </summary>
	<System.Xml.Serialization.XmlIgnoreAttribute()> _
	Public Property AxisAngle_XSpecified() As Boolean
		Get
			Return Me.axisAngle_XFieldSpecified
		End Get
		Set
			Me.axisAngle_XFieldSpecified = value
		End Set
	End Property
	
	''' <summary>
	''' Angle between current vector and a Axis Y.
	''' </summary>
	''' <remarks>UNIT: Degree [-180 .. 180]. SI = Degree</remarks>
	Public Property AxisAngle_Y() As Double
		Get
			Return Me.axisAngle_YField
		End Get
		Set
			Me.axisAngle_YField = value
		End Set
	End Property
	
	''' <summary>
	''' XmlSerializer matches this flag to AxisAngle_Y by name, so renaming one property without the
	''' other breaks the pairing.
	''' </summary>
	<System.Xml.Serialization.XmlIgnoreAttribute()> _
	Public Property AxisAngle_YSpecified() As Boolean
		Get
			Return Me.axisAngle_YFieldSpecified
		End Get
		Set
			Me.axisAngle_YFieldSpecified = value
		End Set
	End Property
	
	''' <summary>
	''' Angle between current vector and a Axis Z.
	''' </summary>
	''' <remarks>UNIT: Degree [-180 .. 180]. SI = Degree</remarks>
	Public Property AxisAngle_Z() As Double
		Get
			Return Me.axisAngle_ZField
		End Get
		Set
			Me.axisAngle_ZField = value
		End Set
	End Property
	
	''' <summary>
	''' Clearing this flag drops AxisAngle_Z from the output without changing the stored number.
	''' </summary>
	<System.Xml.Serialization.XmlIgnoreAttribute()> _
	Public Property AxisAngle_ZSpecified() As Boolean
		Get
			Return Me.axisAngle_ZFieldSpecified
		End Get
		Set
			Me.axisAngle_ZFieldSpecified = value
		End Set
	End Property
	
	''' <summary>
	''' Angle between current plane normal and a Plane X-Y.
	''' </summary>
	''' <remarks>UNIT: Degree [-180 .. 180]. SI = Degree</remarks>
	Public Property PlaneAngle_XY() As Double
		Get
			Return Me.planeAngle_XYField
		End Get
		Set
			Me.planeAngle_XYField = value
		End Set
	End Property
	
	''' <summary>
	''' The flag must be set together with PlaneAngle_XY, or the plane angle is silently left out of
	''' the XML.
	''' </summary>
	<System.Xml.Serialization.XmlIgnoreAttribute()> _
	Public Property PlaneAngle_XYSpecified() As Boolean
		Get
			Return Me.planeAngle_XYFieldSpecified
		End Get
		Set
			Me.planeAngle_XYFieldSpecified = value
		End Set
	End Property
	
	''' <summary>
	''' Angle between current plane normal and a Plane X-Z.
	''' </summary>
	''' <remarks>UNIT: Degree [-180 .. 180]. SI = Degree</remarks>
	Public Property PlaneAngle_XZ() As Double
		Get
			Return Me.planeAngle_XZField
		End Get
		Set
			Me.planeAngle_XZField = value
		End Set
	End Property
	
	''' <summary>
	''' PlaneAngle_XZ reads back as 0 with this flag False whenever the element is missing from the
	''' input.
	''' </summary>
	<System.Xml.Serialization.XmlIgnoreAttribute()> _
	Public Property PlaneAngle_XZSpecified() As Boolean
		Get
			Return Me.planeAngle_XZFieldSpecified
		End Get
		Set
			Me.planeAngle_XZFieldSpecified = value
		End Set
	End Property
	
	''' <summary>
	''' Angle between current plane normal and a Plane Y-Z.
	''' </summary>
	''' <remarks>UNIT: Degree [-180 .. 180]. SI = Degree</remarks>
	Public Property PlaneAngle_YZ() As Double
		Get
			Return Me.planeAngle_YZField
		End Get
		Set
			Me.planeAngle_YZField = value
		End Set
	End Property
	
	''' <summary>
	''' XmlIgnore keeps this flag out of the document. Its state shows up only as the presence or
	''' absence of PlaneAngle_YZ.
	''' </summary>
	<System.Xml.Serialization.XmlIgnoreAttribute()> _
	Public Property PlaneAngle_YZSpecified() As Boolean
		Get
			Return Me.planeAngle_YZFieldSpecified
		End Get
		Set
			Me.planeAngle_YZFieldSpecified = value
		End Set
	End Property
	
	Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
		Get
			If (sSerializer Is Nothing) Then
				' The serializer is created on first use and kept for this type only. It expects
				' the root element Inspected_IPE_Angle in the inspection-plusplus namespace.
				sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Inspected_IPE_Angle))
			End If
			Return sSerializer
		End Get
	End Property
	
	#Region "Serialize/Deserialize"
	''' <summary>
	''' Serializes current Inspected_IPE_Angle object into an XML document
	''' </summary>
	''' <returns>string XML value</returns>
	Public Overridable Function Serialize(ByVal encoding As System.Text.Encoding) As String
		' This method produces a whole document with an XML declaration that names the given
		' encoding, not a fragment.
		Dim streamReader As System.IO.StreamReader = Nothing
		Dim memoryStream As System.IO.MemoryStream = Nothing
		Try
			memoryStream = New System.IO.MemoryStream
			Dim xmlWriterSettings As New System.Xml.XmlWriterSettings
			xmlWriterSettings.Encoding = encoding
			Dim xmlWriter As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(memoryStream, xmlWriterSettings)
			' Serializes current Inspected_IPE_Angle object into an XML document
			Serializer.Serialize(xmlWriter, Me)
			' Rewinding is required here because serialization leaves the stream positioned at its
			' end.
			memoryStream.Seek(0, SeekOrigin.Begin)
			streamReader = New System.IO.StreamReader(memoryStream, encoding)
			'Reads the serialized Inspected_IPE_Angle object from the stream, and writes it to as string
			Serialize = streamReader.ReadToEnd
		Finally
			If (Not (streamReader) Is Nothing) Then
				streamReader.Dispose
			End If
			If (Not (memoryStream) Is Nothing) Then
				memoryStream.Dispose
			End If
		End Try
	End Function
	
	''' <summary>
	''' Serializes current Inspected_IPE_Angle object into an XML document
	''' </summary>
	''' <returns>string XML value</returns>
	Public Overridable Function Serialize() As String
		Return Serialize(System.Text.Encoding.UTF8)
	End Function
	
	''' <summary>
	''' Deserializes workflow markup into an Inspected_IPE_Angle object
	''' </summary>
	''' <param name="xml">string workflow markup to deserialize</param>
	''' <param name="obj">Output Inspected_IPE_Angle object</param>
	''' <param name="exception">output Exception value if deserialize failed</param>
	''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
	Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Inspected_IPE_Angle, ByRef exception As Exception) As Boolean
		' Callers get False with the cause in exception instead of a thrown error, and obj stays
		' Nothing on failure.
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
	
	Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Inspected_IPE_Angle) As Boolean
		' The failure reason is lost with this overload, since only the Boolean comes back.
		Dim exception As Exception = Nothing
		Return Deserialize(xml, obj, exception)
	End Function
	
	Public Shared Function Deserialize(ByVal xml As String) As Inspected_IPE_Angle
		Dim stringReader As System.IO.StringReader = Nothing
		Try
			' Nothing for xml raises ArgumentNullException. Text that is not well-formed, or whose
			' root does not match, makes the serializer throw InvalidOperationException.
			stringReader = New System.IO.StringReader(xml)
			Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(stringReader)),Inspected_IPE_Angle)
		Finally
			If (Not (stringReader) Is Nothing) Then
				stringReader.Dispose
			End If
		End Try
	End Function
	
	''' <summary>
	''' Serializes current Inspected_IPE_Angle object into file
	''' </summary>
	''' <param name="fileName">full path of outupt xml file</param>
	''' <param name="exception">output Exception value if failed</param>
	''' <returns>true if can serialize and save into file; otherwise, false</returns>
	Public Overridable Function SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As Exception) As Boolean
		exception = Nothing
		Try
			' This catches every failure of the save, whether it happens in serialization or in
			' file access.
			SaveToFile(fileName, encoding)
			Return True
		Catch ex As Exception
			exception = ex
			Return False
		End Try
	End Function
	
	Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
		Return SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
	End Function
	
	Public Overridable Sub SaveToFile(ByVal fileName As String)
		SaveToFile(fileName, System.Text.Encoding.UTF8)
	End Sub
	
	Public Overridable Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
		Dim streamWriter As System.IO.StreamWriter = Nothing
		Try
			Dim xmlString As String = Serialize(encoding)
			' The file is encoded with the encoding argument, matching the XML declaration, and
			' existing content is replaced.
			streamWriter = New System.IO.StreamWriter(fileName, false, encoding)
			' WriteLine adds a line break after the closing tag.
			streamWriter.WriteLine(xmlString)
			streamWriter.Close
		Finally
			If (Not (streamWriter) Is Nothing) Then
				streamWriter.Dispose
			End If
		End Try
	End Sub
	
	''' <summary>
	''' Deserializes workflow markup from file into an Inspected_IPE_Angle object
	''' </summary>
	''' <param name="fileName">string xml file to load and deserialize</param>
	''' <param name="obj">Output Inspected_IPE_Angle object</param>
	''' <param name="exception">output Exception value if deserialize failed</param>
	''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
	Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As Inspected_IPE_Angle, ByRef exception As Exception) As Boolean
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
	
	Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Inspected_IPE_Angle, ByRef exception As Exception) As Boolean
		Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
	End Function
	
	Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Inspected_IPE_Angle) As Boolean
		Dim exception As Exception = Nothing
		Return LoadFromFile(fileName, obj, exception)
	End Function
	
	Public Shared Function LoadFromFile(ByVal fileName As String) As Inspected_IPE_Angle
		Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
	End Function
	
	Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As Inspected_IPE_Angle
		Dim file As System.IO.FileStream = Nothing
		Dim sr As System.IO.StreamReader = Nothing
		Try
			' A missing file throws FileNotFoundException, because FileMode.Open never creates
			' one.
			file = New System.IO.FileStream(fileName, FileMode.Open, FileAccess.Read)
			sr = New System.IO.StreamReader(file, encoding)
			Dim xmlString As String = sr.ReadToEnd
			' Closing before parsing releases the file early. The later Dispose calls are harmless
			' repeats.
			sr.Close
			file.Close
			Return Deserialize(xmlString)
		Finally
			If (Not (file) Is Nothing) Then
				file.Dispose
			End If
			If (Not (sr) Is Nothing) Then
				sr.Dispose
			End If
		End Try
	End Function
	#End Region
End Class
