Imports System
Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Xml.Serialization

''' <summary>
''' Base class for different alignment strategies
''' </summary>
<Xml.Serialization.XmlInclude(GetType(Alignment_RPS))>
<Xml.Serialization.XmlInclude(GetType(Alignment_FSS))>
<Xml.Serialization.XmlInclude(GetType(Alignment_Bestfit))>
<Xml.Serialization.XmlInclude(GetType(Alignment_321))>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0")>
<System.ComponentModel.DesignerCategoryAttribute("code")>
<Serializable(),
 XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),
 XmlRoot([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=False)>
Public MustInherit Class AlignmentStrategy
	Inherits IppDMSentity

	Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

	''' <summary>
	''' Protected because the class is abstract; only the concrete derived types are created when
	''' reading.
	''' </summary>
	Protected Sub New()
		MyBase.New()
	End Sub

#Region "Serialisation"
	''' <summary>
	''' Serializes current AlignmentStrategy Object into an XML document
	''' </summary>
	''' <param name="encoding">The encoding to use.</param>
	''' <returns>string XML value</returns>
	Public Overridable Shadows Function Serialize(ByVal encoding As Encoding) As String
		Dim xml As String
		Dim streamReader As StreamReader = Nothing
		Dim memoryStream As MemoryStream = Nothing
		Try
			memoryStream = New MemoryStream()
			Dim xmlWriterSettings As New XmlWriterSettings()
			' This changes only the bytes in the memory stream and the encoding named in the XML
			' declaration.
			xmlWriterSettings.Encoding = encoding
			Dim xmlWriter As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(memoryStream, xmlWriterSettings)
			Serializer.Serialize(xmlWriter, Me)
			memoryStream.Seek(0, SeekOrigin.Begin)
			' StreamReader checks for a byte order mark, so text from an encoding that writes one,
			' such as UTF-16, is decoded correctly. The declaration still names the chosen
			' encoding even though the result is a .NET string.
			streamReader = New StreamReader(memoryStream, encoding)
			xml = streamReader.ReadToEnd()
		Finally
			If Not streamReader Is Nothing Then
				streamReader.Dispose()
			End If
			If Not (memoryStream Is Nothing) Then
				memoryStream.Dispose()
			End If
		End Try
		Return xml
	End Function

	''' <summary>
	''' Serializes current AlignmentStrategy Object into an XML document
	''' </summary>
	''' <returns>string XML value</returns>
	Public Overridable Shadows Function Serialize() As String
		Return Serialize(Encoding.UTF8)
	End Function

	''' <summary>
	''' Deserializes workflow markup into an AlignmentStrategy Object
	''' </summary>
	''' <param name="xml">string workflow markup to deserialize</param>
	''' <param name="obj">Output AlignmentStrategy Object</param>
	''' <param name="exception">output Exception value if deserialize failed</param>
	''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
	Public Shared Function Deserialize(ByVal xml As String, ByRef obj As AlignmentStrategy, ByRef exception As Exception) As Boolean
		' Both outputs are cleared first, so a failure always leaves obj as Nothing and a success
		' always leaves exception as Nothing.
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
	''' Same as the three-argument form, but the reason for a failure is discarded.
	''' </summary>
	Public Shared Function Deserialize(ByVal xml As String, ByRef obj As AlignmentStrategy) As Boolean
		Dim exception As Exception = Nothing
		Return Deserialize(xml, obj, exception)
	End Function

	Public Shared Function Deserialize(ByVal xml As String) As AlignmentStrategy
		Dim stringReader As StringReader = Nothing
		Try
			' A Nothing string makes StringReader throw ArgumentNullException, which the flag
			' overloads report as False.
			stringReader = New StringReader(xml)
			' The cast accepts any of the included derived types; which one comes back depends on
			' the root element or xsi:type in the text.
			Return CType(Serializer.Deserialize(XmlReader.Create(stringReader)), AlignmentStrategy)
		Finally
			If Not (stringReader Is Nothing) Then
				stringReader.Dispose()
			End If
		End Try
	End Function

	''' <summary>
	''' Serializes current AlignmentStrategy Object into a file
	''' </summary>
	''' <param name="fileName">full path of outupt xml file</param>
	''' <param name="exception">output Exception value if failed</param>
	''' <returns>true if can serialize and save into file; otherwise, false</returns>
	Public Overridable Shadows Function SaveToFile(ByVal fileName As String, ByVal encoding As Encoding, ByRef exception As Exception) As Boolean
		' Cleared first so the caller never sees an exception from an earlier call after a
		' success.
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
		Return SaveToFile(fileName, Encoding.UTF8, exception)
	End Function

	Public Overridable Shadows Sub SaveToFile(ByVal fileName As String)
		SaveToFile(fileName, Encoding.UTF8)
	End Sub

	Public Overridable Shadows Sub SaveToFile(ByVal fileName As String, ByVal encoding As Encoding)
		Dim streamWriter As StreamWriter = Nothing
		Try
			' Serializing before the file is opened means a serialization failure leaves an
			' existing file untouched, since opening with append False truncates it.
			Dim xmlString = Serialize(encoding)
			' The file is written in the encoding argument, which also decides the encoding
			' named in the declaration inside the text. WriteLine also adds a line break after the
			' document.
			streamWriter = New StreamWriter(fileName, False, encoding)
			streamWriter.WriteLine(xmlString)
			streamWriter.Close()
		Finally
			If Not (streamWriter Is Nothing) Then
				streamWriter.Dispose()
			End If
		End Try
	End Sub

	''' <summary>
	''' Deserializes xml markup from file into an AlignmentStrategy Object
	''' </summary>
	''' <param name="fileName">string xml file to load and deserialize</param>
	''' <param name="obj">Output AlignmentStrategy Object</param>
	''' <param name="exception">output Exception value if deserialize failed</param>
	''' <returns>true if can deserialize AlignmentStrategy object from file; otherwise, false</returns>
	Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As Encoding, ByRef obj As AlignmentStrategy, ByRef exception As Exception) As Boolean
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

	Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As AlignmentStrategy, ByRef exception As Exception) As Boolean
		Return LoadFromFile(fileName, Encoding.UTF8, obj, exception)
	End Function

	Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As AlignmentStrategy) As Boolean
		Dim exception As Exception = Nothing
		Return LoadFromFile(fileName, obj, exception)
	End Function

	Public Shared Function LoadFromFile(ByVal fileName As String) As AlignmentStrategy
		Return LoadFromFile(fileName, Encoding.UTF8)
	End Function

	Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As Encoding) As AlignmentStrategy
		Dim file As FileStream = Nothing
		Dim sr As StreamReader = Nothing
		Try
			' FileMode.Open needs an existing file. A missing one throws, which the flag overloads
			' turn into False.
			file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
			' A byte order mark at the start of the file takes precedence over this encoding when
			' one is present.
			sr = New StreamReader(file, encoding)
			Dim xmlString As String = sr.ReadToEnd()
			sr.Close()
			file.Close()

			Return Deserialize(xmlString)
		Finally
			If file IsNot Nothing Then
				file.Dispose()
			End If
			If sr IsNot Nothing Then
				sr.Dispose()
			End If
		End Try
	End Function

	''' <summary>
	''' Built on first use and reused for every later call. The XmlInclude attributes on this class
	''' let it read and write all four derived strategies; a derived object written here gets an
	''' AlignmentStrategy root with an xsi:type attribute.
	''' </summary>
	Private Shared ReadOnly Property Serializer As System.Xml.Serialization.XmlSerializer
		Get
			If sSerializer Is Nothing Then
				sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(AlignmentStrategy))
			End If
			Return sSerializer
		End Get
	End Property
#End Region

End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0")>
<System.ComponentModel.DesignerCategoryAttribute("code")>
<Serializable(),
 XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),
 XmlRoot([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=False)>
Public Class Alignment_321
	Inherits AlignmentStrategy

	Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

	''' <summary>
	''' XmlSerializer needs this public parameterless constructor to create instances when reading.
	''' </summary>
	Public Sub New()
		MyBase.New()
	End Sub

#Region "Serialisation"
	''' <summary>
	''' Serializes current Alignment_321 Object into an XML document
	''' </summary>
	''' <param name="encoding">The encoding to use.</param>
	''' <returns>string XML value</returns>
	Public Overridable Shadows Function Serialize(ByVal encoding As Encoding) As String
		Dim xml As String
		Dim streamReader As StreamReader = Nothing
		Dim memoryStream As MemoryStream = Nothing
		Try
			memoryStream = New MemoryStream()
			Dim xmlWriterSettings As New XmlWriterSettings()
			xmlWriterSettings.Encoding = encoding
			Dim xmlWriter As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(memoryStream, xmlWriterSettings)
			Serializer.Serialize(xmlWriter, Me)
			memoryStream.Seek(0, SeekOrigin.Begin)
			streamReader = New StreamReader(memoryStream, encoding)
			xml = streamReader.ReadToEnd()
		Finally
			If Not streamReader Is Nothing Then
				streamReader.Dispose()
			End If
			If Not (memoryStream Is Nothing) Then
				memoryStream.Dispose()
			End If
		End Try
		Return xml
	End Function

	''' <summary>
	''' Serializes current Alignment_321 Object into an XML document
	''' </summary>
	''' <returns>string XML value</returns>
	Public Overridable Shadows Function Serialize() As String
		Return Serialize(Encoding.UTF8)
	End Function

	''' <summary>
	''' Deserializes workflow markup into an Alignment_321 Object
	''' </summary>
	''' <param name="xml">string workflow markup to deserialize</param>
	''' <param name="obj">Output Alignment_321 Object</param>
	''' <param name="exception">output Exception value if deserialize failed</param>
	''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
	Public Shared Shadows Function Deserialize(ByVal xml As String, ByRef obj As Alignment_321, ByRef exception As Exception) As Boolean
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

	Public Shared Shadows Function Deserialize(ByVal xml As String, ByRef obj As Alignment_321) As Boolean
		Dim exception As Exception = Nothing
		Return Deserialize(xml, obj, exception)
	End Function

	''' <summary>
	''' Text with an AlignmentStrategy root and xsi:type, as the base serializer writes, does not
	''' match this serializer's root and fails here; AlignmentStrategy.Deserialize reads that form.
	''' </summary>
	Public Shared Shadows Function Deserialize(ByVal xml As String) As Alignment_321
		Dim stringReader As StringReader = Nothing
		Try
			stringReader = New StringReader(xml)
			Return CType(Serializer.Deserialize(XmlReader.Create(stringReader)), Alignment_321)
		Finally
			If Not (stringReader Is Nothing) Then
				stringReader.Dispose()
			End If
		End Try
	End Function

	''' <summary>
	''' Serializes current Alignment_321 Object into a file
	''' </summary>
	''' <param name="fileName">full path of outupt xml file</param>
	''' <param name="exception">output Exception value if failed</param>
	''' <returns>true if can serialize and save into file; otherwise, false</returns>
	Public Overridable Shadows Function SaveToFile(ByVal fileName As String, ByVal encoding As Encoding, ByRef exception As Exception) As Boolean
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
		Return SaveToFile(fileName, Encoding.UTF8, exception)
	End Function

	Public Overridable Shadows Sub SaveToFile(ByVal fileName As String)
		SaveToFile(fileName, Encoding.UTF8)
	End Sub

	Public Overridable Shadows Sub SaveToFile(ByVal fileName As String, ByVal encoding As Encoding)
		Dim streamWriter As StreamWriter = Nothing
		Try
			Dim xmlString = Serialize(encoding)
			streamWriter = New StreamWriter(fileName, False, encoding)
			streamWriter.WriteLine(xmlString)
			streamWriter.Close()
		Finally
			If Not (streamWriter Is Nothing) Then
				streamWriter.Dispose()
			End If
		End Try
	End Sub

	''' <summary>
	''' Deserializes xml markup from file into an Alignment_321 Object
	''' </summary>
	''' <param name="fileName">string xml file to load and deserialize</param>
	''' <param name="obj">Output Alignment_321 Object</param>
	''' <param name="exception">output Exception value if deserialize failed</param>
	''' <returns>true if can deserialize Alignment_321 object from file; otherwise, false</returns>
	Public Shared Shadows Function LoadFromFile(ByVal fileName As String, ByVal encoding As Encoding, ByRef obj As Alignment_321, ByRef exception As Exception) As Boolean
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

	Public Shared Shadows Function LoadFromFile(ByVal fileName As String, ByRef obj As Alignment_321, ByRef exception As Exception) As Boolean
		Return LoadFromFile(fileName, Encoding.UTF8, obj, exception)
	End Function

	Public Shared Shadows Function LoadFromFile(ByVal fileName As String, ByRef obj As Alignment_321) As Boolean
		Dim exception As Exception = Nothing
		Return LoadFromFile(fileName, obj, exception)
	End Function

	Public Shared Shadows Function LoadFromFile(ByVal fileName As String) As Alignment_321
		Return LoadFromFile(fileName, Encoding.UTF8)
	End Function

	Public Shared Shadows Function LoadFromFile(ByVal fileName As String, ByVal encoding As Encoding) As Alignment_321
		Dim file As FileStream = Nothing
		Dim sr As StreamReader = Nothing
		Try
			file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
			sr = New StreamReader(file, encoding)
			Dim xmlString As String = sr.ReadToEnd()
			sr.Close()
			file.Close()

			Return Deserialize(xmlString)
		Finally
			If file IsNot Nothing Then
				file.Dispose()
			End If
			If sr IsNot Nothing Then
				sr.Dispose()
			End If
		End Try
	End Function

	''' <summary>
	''' Separate from the base serializer, so the root element it writes and expects is
	''' Alignment_321 itself.
	''' </summary>
	Private Shared Shadows ReadOnly Property Serializer As System.Xml.Serialization.XmlSerializer
		Get
			If sSerializer Is Nothing Then
				sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Alignment_321))
			End If
			Return sSerializer
		End Get
	End Property
#End Region


End Class
