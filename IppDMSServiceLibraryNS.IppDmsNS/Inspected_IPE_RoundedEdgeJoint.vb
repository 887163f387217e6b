Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Xml.Serialization

''' <summary>
''' Represents an edge with flash and or gap.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"), _
 System.Serializable(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"), _
 System.Xml.Serialization.XmlRoot([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=False)> _
Public Class Inspected_IPE_RoundedEdgeJoint
	Inherits Inspected_IPE_Geometric
	
	''' <summary>
	''' Each Double below that has a matching ...Specified flag is written to XML only while that
	''' flag is True. MainAxis has no flag and is left out while it is Nothing. XmlSerializer writes
	''' these members after those inherited from Inspected_IPE_Geometric, in the order the
	''' properties are declared here.
	''' </summary>
	<System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
	Private flashField As Double
	
	<System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
	Private flashFieldSpecified As Boolean
	
	<System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
	Private gapField As Double
	
	<System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
	Private gapFieldSpecified As Boolean
	
	<System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
	Private mainAxisField As Vector3D
	
	<System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
	Private radius1Field As Double
	
	<System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
	Private radius1FieldSpecified As Boolean
	
	<System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
	Private radius2Field As Double
	
	<System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
	Private radius2FieldSpecified As Boolean
	
	Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
	
	''' <summary>
	''' Flash is positive towards first face and negative towards second face.
	''' Not yet supported by calculation or LLM generator.
	''' </summary>
	Public Property Flash() As Double
		Get
			' Assigning Flash does not set FlashSpecified, so a value set on its own, zero
			' included, never reaches the XML.
			Return Me.flashField
		End Get
		Set
			Me.flashField = value
		End Set
	End Property
	
	''' <summary>
	''' XmlSerializer pairs this flag with Flash by name. It decides whether Flash is written, and
	''' reading sets it to True when the element is present. XmlIgnore keeps the flag itself out of
	''' the XML.
	''' </summary>
	<System.Xml.Serialization.XmlIgnoreAttribute()> _
	Public Property FlashSpecified() As Boolean
		Get
			Return Me.flashFieldSpecified
		End Get
		Set
			Me.flashFieldSpecified = value
		End Set
	End Property
	
	''' <summary>
	''' Distance between outermost points on both sides.
	''' Not yet supported by LLM generator.
	''' </summary>
	Public Property Gap() As Double
		Get
			Return Me.gapField
		End Get
		Set
			Me.gapField = value
		End Set
	End Property
	
	''' <summary>
	''' While this is False, Gap is dropped on write. After a read, False means the element was
	''' absent, not that the gap is zero.
	''' </summary>
	<System.Xml.Serialization.XmlIgnoreAttribute()> _
	Public Property GapSpecified() As Boolean
		Get
			Return Me.gapFieldSpecified
		End Get
		Set
			Me.gapFieldSpecified = value
		End Set
	End Property
	
	''' <summary>
	''' Direction of the edge (vector1 ^ vector2)
	''' </summary>
	Public Property MainAxis() As Vector3D
		Get
			Return Me.mainAxisField
		End Get
		Set
			Me.mainAxisField = value
		End Set
	End Property
	
	Public Property Radius1() As Double
		Get
			Return Me.radius1Field
		End Get
		Set
			Me.radius1Field = value
		End Set
	End Property
	
	''' <summary>
	''' Renaming Radius1 without renaming this flag to match breaks the pairing, and the value is
	''' then always written.
	''' </summary>
	<System.Xml.Serialization.XmlIgnoreAttribute()> _
	Public Property Radius1Specified() As Boolean
		Get
			Return Me.radius1FieldSpecified
		End Get
		Set
			Me.radius1FieldSpecified = value
		End Set
	End Property
	
	Public Property Radius2() As Double
		Get
			Return Me.radius2Field
		End Get
		Set
			Me.radius2Field = value
		End Set
	End Property
	
	<System.Xml.Serialization.XmlIgnoreAttribute()> _
	Public Property Radius2Specified() As Boolean
		Get
			Return Me.radius2FieldSpecified
		End Get
		Set
			Me.radius2FieldSpecified = value
		End Set
	End Property
	
	''' <summary>
	''' Built on first use and reused by every later call on this type. It reads and writes a root
	''' element named Inspected_IPE_RoundedEdgeJoint in the inspection-plusplus namespace.
	''' </summary>
	Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
		Get
			If (sSerializer Is Nothing) Then
				sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Inspected_IPE_RoundedEdgeJoint))
			End If
			Return sSerializer
		End Get
	End Property
	
	#Region "Serialize/Deserialize"
	''' <summary>
	''' Serializes current Inspected_IPE_RoundedEdgeJoint object into an XML document
	''' </summary>
	''' <returns>string XML value</returns>
	Public Overridable Function Serialize(ByVal encoding As System.Text.Encoding) As String
		' This method is declared without Overrides, so it hides the base method. When it is
		' called through an Inspected_IPE_Geometric reference, the base version runs and writes an
		' Inspected_IPE_Geometric root with xsi:type naming this class.
		Dim streamReader As System.IO.StreamReader = Nothing
		Dim memoryStream As System.IO.MemoryStream = Nothing
		Try
			memoryStream = New System.IO.MemoryStream
			Dim xmlWriterSettings As New System.Xml.XmlWriterSettings
			xmlWriterSettings.Encoding = encoding
			Dim xmlWriter As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(memoryStream, xmlWriterSettings)
			' Serializes current Inspected_IPE_RoundedEdgeJoint object into an XML document
			Serializer.Serialize(xmlWriter, Me)
			' Writing leaves the position at the end of the stream, so without this rewind
			' ReadToEnd would return an empty string.
			memoryStream.Seek(0, SeekOrigin.Begin)
			streamReader = New System.IO.StreamReader(memoryStream, encoding)
			'Reads the serialized Inspected_IPE_RoundedEdgeJoint object from the stream, and writes it to as string
			Serialize = streamReader.ReadToEnd
		Finally
			' Disposing the reader also closes memoryStream, so the second Dispose below does
			' nothing more.
			If (Not (streamReader) Is Nothing) Then
				streamReader.Dispose
			End If
			If (Not (memoryStream) Is Nothing) Then
				memoryStream.Dispose
			End If
		End Try
	End Function
	
	''' <summary>
	''' Serializes current Inspected_IPE_RoundedEdgeJoint object into an XML document
	''' </summary>
	''' <returns>string XML value</returns>
	Public Overridable Function Serialize() As String
		Return Serialize(System.Text.Encoding.UTF8)
	End Function
	
	''' <summary>
	''' Deserializes workflow markup into an Inspected_IPE_RoundedEdgeJoint object
	''' </summary>
	''' <param name="xml">string workflow markup to deserialize</param>
	''' <param name="obj">Output Inspected_IPE_RoundedEdgeJoint object</param>
	''' <param name="exception">output Exception value if deserialize failed</param>
	''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
	Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Inspected_IPE_RoundedEdgeJoint, ByRef exception As Exception) As Boolean
		' Both outputs are reset first, so on failure obj is Nothing and exception holds the
		' cause. Nothing is thrown to the caller.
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
	
	Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Inspected_IPE_RoundedEdgeJoint) As Boolean
		Dim exception As Exception = Nothing
		' The exception is discarded here, so only the Boolean reports failure.
		Return Deserialize(xml, obj, exception)
	End Function
	
	Public Shared Function Deserialize(ByVal xml As String) As Inspected_IPE_RoundedEdgeJoint
		Dim stringReader As System.IO.StringReader = Nothing
		Try
			' Passing Nothing for xml throws ArgumentNullException. An empty string, or a root
			' element with another name or namespace, makes the serializer throw
			' InvalidOperationException.
			stringReader = New System.IO.StringReader(xml)
			Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(stringReader)),Inspected_IPE_RoundedEdgeJoint)
		Finally
			If (Not (stringReader) Is Nothing) Then
				stringReader.Dispose
			End If
		End Try
	End Function
	
	''' <summary>
	''' Serializes current Inspected_IPE_RoundedEdgeJoint object into file
	''' </summary>
	''' <param name="fileName">full path of outupt xml file</param>
	''' <param name="exception">output Exception value if failed</param>
	''' <returns>true if can serialize and save into file; otherwise, false</returns>
	Public Overridable Function SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As Exception) As Boolean
		' Every exception from the save is caught, including a bad path or denied access, and
		' returned through exception.
		exception = Nothing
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
			' The encoding argument shapes the text built by Serialize. The file itself is
			' also written in it, and passing false overwrites any existing file.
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
	''' Deserializes workflow markup from file into an Inspected_IPE_RoundedEdgeJoint object
	''' </summary>
	''' <param name="fileName">string xml file to load and deserialize</param>
	''' <param name="obj">Output Inspected_IPE_RoundedEdgeJoint object</param>
	''' <param name="exception">output Exception value if deserialize failed</param>
	''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
	Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As Inspected_IPE_RoundedEdgeJoint, ByRef exception As Exception) As Boolean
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
	
	Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Inspected_IPE_RoundedEdgeJoint, ByRef exception As Exception) As Boolean
		Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
	End Function
	
	Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Inspected_IPE_RoundedEdgeJoint) As Boolean
		Dim exception As Exception = Nothing
		Return LoadFromFile(fileName, obj, exception)
	End Function
	
	Public Shared Function LoadFromFile(ByVal fileName As String) As Inspected_IPE_RoundedEdgeJoint
		Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
	End Function
	
	Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As Inspected_IPE_RoundedEdgeJoint
		Dim file As System.IO.FileStream = Nothing
		Dim sr As System.IO.StreamReader = Nothing
		Try
			' FileMode.Open throws FileNotFoundException for a missing file, so this method never
			' creates one.
			file = New System.IO.FileStream(fileName, FileMode.Open, FileAccess.Read)
			' A byte order mark in the file takes precedence over the encoding argument.
			sr = New System.IO.StreamReader(file, encoding)
			Dim xmlString As String = sr.ReadToEnd
			' The file is closed before parsing, so it is not held open during deserialization.
			' The Dispose calls in Finally then have no further effect.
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
