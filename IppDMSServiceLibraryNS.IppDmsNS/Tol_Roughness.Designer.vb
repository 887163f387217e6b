Option Strict Off
Option Explicit On

Imports System
Imports System.Xml.Serialization

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute(Namespace:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Partial Public Class Tol_Roughness
    Inherits Tolerance
    
    Public Property Criterion() As ScalarToleranceCriterion
        Get
            Return Me.criterionField
        End Get
        Set
            Me.criterionField = value
        End Set
    End Property
    
#Region "Serialize/Deserialize"
    '''<summary>
    '''Serializes current Tol_Roughness object into an XML document
    '''</summary>
    '''<returns>string XML value</returns>
    Public Overridable Function Serialize(ByVal encoding As System.Text.Encoding) As String
        Dim sr As System.IO.StreamReader = Nothing
        Dim ms As System.IO.MemoryStream = Nothing
        Dim xmlDoc As String
        Try
            ms = New System.IO.MemoryStream
            
            Dim wSettings As System.Xml.XmlWriterSettings = New System.Xml.XmlWriterSettings()
            wSettings.Encoding = encoding
            
            Dim writer As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(ms, wSettings)
            
            Serializer.Serialize(writer, Me)
            ms.Seek(0, System.IO.SeekOrigin.Begin)
            
            sr = New System.IO.StreamReader(ms, encoding)
            xmlDoc = sr.ReadToEnd
        Finally
            If (Not (sr) Is Nothing) Then
                sr.Dispose
            End If
            If (Not (ms) Is Nothing) Then
                ms.Dispose
            End If
        End Try
        Return xmlDoc
    End Function
    
    '''<summary>
    '''Serializes current Tol_Roughness object into an XML document
    '''</summary>
    '''<returns>string XML value</returns>
    Public Overridable Function Serialize() As String
        Return Serialize(System.Text.Encoding.UTF8)
    End Function
    
    '''<summary>
    '''Deserializes workflow markup into an Tol_Roughness object
    '''</summary>
    '''<param name="exception">out Exception value if deserialize failed</param>
    '''<returns> Tol_Roughness object</returns>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Tol_Roughness, ByRef exception As System.Exception) As Boolean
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
    
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Tol_Roughness) As Boolean
        Dim exception As System.Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function
    
    Public Shared Function Deserialize(ByVal xml As String) As Tol_Roughness
        Dim sr As System.IO.StringReader = Nothing
        Try
            sr = New System.IO.StringReader(xml)
            Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)),Tol_Roughness)
        Finally
            If (Not (sr) Is Nothing) Then
                sr.Dispose
            End If
        End Try
    End Function
    
    '''<summary>
    '''Serializes current Tol_Roughness object into file
    '''</summary>
    '''<param name="fileName">full path of outupt xml file</param>
    '''<param name="exception">out Exception value if failed</param>
    '''<returns>true if can serialize and save into file; otherwise, false</returns>
    Public Overridable Function SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        Try
            SaveToFile(fileName, encoding)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function
    
    Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        Return SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function
    
    Public Overridable Sub SaveToFile(ByVal fileName As String)
        SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub
    
    Public Overridable Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
        Dim sw As System.IO.StreamWriter = Nothing
        Try
            Dim xmlString As String = Serialize(encoding)
            sw = New System.IO.StreamWriter(fileName, false, encoding)
            sw.WriteLine(xmlString)
            sw.Close
        Finally
            If (Not (sw) Is Nothing) Then
                sw.Dispose
            End If
        End Try
    End Sub
    
    '''<summary>
    '''Deserializes xml markup from file into an Tol_Roughness object
    '''</summary>
    '''<param name="fileName">string xml file to load and deserialize</param>
    '''<param name="exception">out Exception value if deserialize failed</param>
    '''<returns>Tol_Roughness object</returns>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As Tol_Roughness, ByRef exception As System.Exception) As Boolean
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
    
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Tol_Roughness, ByRef exception As System.Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function
    
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Tol_Roughness) As Boolean
        Dim exception As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function
    
    Public Shared Function LoadFromFile(ByVal fileName As String) As Tol_Roughness
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function
    
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As Tol_Roughness
        Dim fs As System.IO.FileStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing
        Try
            fs = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            sr = New System.IO.StreamReader(fs, encoding)
            Dim xmlString As String = sr.ReadToEnd
            sr.Close
            fs.Close
            
            Return Deserialize(xmlString)
        Finally
            If (Not (fs) Is Nothing) Then
                fs.Dispose
            End If
            If (Not (sr) Is Nothing) Then
                sr.Dispose
            End If
        End Try
    End Function
    
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Tol_Roughness))
            End If
            Return sSerializer
        End Get
    End Property
    #End Region
    
    #Region "Private fields"
    
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)>  _
    Private criterionField As ScalarToleranceCriterion
    
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
    
    #End Region
End Class
