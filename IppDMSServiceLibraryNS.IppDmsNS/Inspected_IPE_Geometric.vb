Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Xml.Serialization

''' <summary>
''' An abstraction of all geometric types like points, lines, surfaces, or bodies. 
''' Provides a common framework to represent anything in the 3D space.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"), _
 System.Serializable(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"), _
 System.Xml.Serialization.XmlRoot([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=False), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_RoundedEdgeJoint)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_Prismatic)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_Sphere)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_HemiSphere)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_Cone)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_TruncatedCone)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_Bolt)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_ThreadedBolt)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_Point)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_SymmetricPoint)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_SurfacePoint)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_HighestPoint)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_CurvePoint)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_VertexPoint)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_EdgePoint)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_CutPoint)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_Plane)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_LimitedPlane)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_SectionPlane)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_Annulus)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_Line)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_LimitedLine)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_Hole)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_RoundHole)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_ThreadedHole)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_Slot)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_KeyHole)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_FlangedSlot)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_FlangedRoundHole)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_RegularPolygonalHole)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_RectangularHole)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_RoundedRectangularHole)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_OblongHole)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_Freeform)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_Face)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_Curve)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_Circle))> _
Public MustInherit Class Inspected_IPE_Geometric
	Inherits Inspected_IPE_Single
	
	''' <summary>
	''' Orientation and Origin have no Specified flag. A Nothing value is omitted from the XML, and
	''' a missing element reads back as Nothing. Elements of derived types are written after these
	''' two.
	''' </summary>
	<System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
	Private orientationField As Vector3D
	
	<System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
	Private originField As Vector3D
	
	Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
	
	''' <summary>
	''' Holds the orientation of the geometric element. For points this does not make sense. Orientation is defined by Vector3Ds only since angle has no meaning.
	''' Default vertex = R-V2-V1. 
	''' </summary>
	Public Property Orientation() As Vector3D
		Get
			Return Me.orientationField
		End Get
		Set
			Me.orientationField = value
		End Set
	End Property
	
	''' <summary>
	''' Origin is the ZERO of the local coordinate system. Origin will not be shared between object but C_Vector 3D can be.
	''' </summary>
	Public Property Origin() As Vector3D
		Get
			Return Me.originField
		End Get
		Set
			Me.originField = value
		End Set
	End Property
	
	Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
		Get
			If (sSerializer Is Nothing) Then
				' This serializer works on the abstract type. A derived instance can pass through
				' it only if its type appears in the XmlInclude list on this class; otherwise
				' XmlSerializer throws InvalidOperationException.
				sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Inspected_IPE_Geometric))
			End If
			Return sSerializer
		End Get
	End Property
	
	#Region "Serialize/Deserialize"
	''' <summary>
	''' Serializes current Inspected_IPE_Geometric object into an XML document
	''' </summary>
	''' <returns>string XML value</returns>
	Public Overridable Function Serialize(ByVal encoding As System.Text.Encoding) As String
		' Me is always a derived instance because the class is MustInherit. The output root is
		' therefore Inspected_IPE_Geometric, with xsi:type naming the concrete class.
		Dim streamReader As System.IO.StreamReader = Nothing
		Dim memoryStream As System.IO.MemoryStream = Nothing
		Try
			memoryStream = New System.IO.MemoryStream
			Dim xmlWriterSettings As New System.Xml.XmlWriterSettings
			xmlWriterSettings.Encoding = encoding
			Dim xmlWriter As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(memoryStream, xmlWriterSettings)
			' Serializes current Inspected_IPE_Geometric object into an XML document
			Serializer.Serialize(xmlWriter, Me)
			' The rewind lets ReadToEnd see the document just written, instead of starting at the
			' end of the stream.
			memoryStream.Seek(0, SeekOrigin.Begin)
			streamReader = New System.IO.StreamReader(memoryStream, encoding)
			'Reads the serialized Inspected_IPE_Geometric object from the stream, and writes it to as string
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
	''' Serializes current Inspected_IPE_Geometric object into an XML document
	''' </summary>
	''' <returns>string XML value</returns>
	Public Overridable Function Serialize() As String
		Return Serialize(System.Text.Encoding.UTF8)
	End Function
	
	''' <summary>
	''' Deserializes workflow markup into an Inspected_IPE_Geometric object
	''' </summary>
	''' <param name="xml">string workflow markup to deserialize</param>
	''' <param name="obj">Output Inspected_IPE_Geometric object</param>
	''' <param name="exception">output Exception value if deserialize failed</param>
	''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
	Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Inspected_IPE_Geometric, ByRef exception As Exception) As Boolean
		' Both outputs are cleared first, so a failed parse leaves obj as Nothing and returns the
		' cause through exception.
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
	
	Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Inspected_IPE_Geometric) As Boolean
		Dim exception As Exception = Nothing
		Return Deserialize(xml, obj, exception)
	End Function
	
	Public Shared Function Deserialize(ByVal xml As String) As Inspected_IPE_Geometric
		Dim stringReader As System.IO.StringReader = Nothing
		Try
			stringReader = New System.IO.StringReader(xml)
			' The root must be Inspected_IPE_Geometric in the inspection-plusplus namespace and
			' carry an xsi:type naming an included type. Without xsi:type, the abstract class
			' cannot be created and InvalidOperationException is thrown. XML written by a
			' subclass's own Serialize has a root named after that subclass and is rejected here.
			Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(stringReader)),Inspected_IPE_Geometric)
		Finally
			If (Not (stringReader) Is Nothing) Then
				stringReader.Dispose
			End If
		End Try
	End Function
	
	''' <summary>
	''' Serializes current Inspected_IPE_Geometric object into file
	''' </summary>
	''' <param name="fileName">full path of outupt xml file</param>
	''' <param name="exception">output Exception value if failed</param>
	''' <returns>true if can serialize and save into file; otherwise, false</returns>
	Public Overridable Function SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As Exception) As Boolean
		exception = Nothing
		' Errors from serialization and from file access are both caught and returned through
		' exception.
		Try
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
			' Serialize sees the encoding argument. The file is also written in it,
			' overwriting any previous content.
			streamWriter = New System.IO.StreamWriter(fileName, false, encoding)
			streamWriter.WriteLine(xmlString)
			streamWriter.Close
		Finally
			If (Not (streamWriter) Is Nothing) Then
				streamWriter.Dispose
			End If
		End Try
	End Sub
	
	''' <summary>
	''' Deserializes workflow markup from file into an Inspected_IPE_Geometric object
	''' </summary>
	''' <param name="fileName">string xml file to load and deserialize</param>
	''' <param name="obj">Output Inspected_IPE_Geometric object</param>
	''' <param name="exception">output Exception value if deserialize failed</param>
	''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
	Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As Inspected_IPE_Geometric, ByRef exception As Exception) As Boolean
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
	
	Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Inspected_IPE_Geometric, ByRef exception As Exception) As Boolean
		Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
	End Function
	
	Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Inspected_IPE_Geometric) As Boolean
		Dim exception As Exception = Nothing
		Return LoadFromFile(fileName, obj, exception)
	End Function
	
	Public Shared Function LoadFromFile(ByVal fileName As String) As Inspected_IPE_Geometric
		Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
	End Function
	
	Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As Inspected_IPE_Geometric
		Dim file As System.IO.FileStream = Nothing
		Dim sr As System.IO.StreamReader = Nothing
		Try
			' Open mode requires the file to exist and throws FileNotFoundException otherwise.
			file = New System.IO.FileStream(fileName, FileMode.Open, FileAccess.Read)
			' When the file starts with a byte order mark, that mark decides the decoding instead
			' of the encoding argument.
			sr = New System.IO.StreamReader(file, encoding)
			Dim xmlString As String = sr.ReadToEnd
			' The file is closed before deserializing, so it is not locked while parsing. The
			' Finally block's Dispose calls then do nothing more.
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
