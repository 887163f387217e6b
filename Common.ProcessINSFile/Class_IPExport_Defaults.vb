' Stores one export setting, LocationDimensionID, in an XML file and reads it back. XMLSerialize
' writes the current instance, and the shared XmlDeserialize builds a new instance from a file in
' the same format.
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO
Imports System.Windows

Public Class Class_IPExport_Defaults
    Public Property LocationDimensionID As String = ""
    ''' <summary>
    ''' Creates the file at Dateiname or overwrites it. Any failure shows in a warning box and is
    ''' not thrown, so the caller cannot tell whether the write succeeded.
    ''' </summary>
    Public Sub XMLSerialize(ByVal Dateiname As String)
        Dim xmlTextWriter As StreamWriter = Nothing
        Try
            Dim xmlSerializer As XmlSerializer = New XmlSerializer(GetType(Class_IPExport_Defaults))
            xmlTextWriter = New StreamWriter(Dateiname)
            xmlSerializer.Serialize(xmlTextWriter, Me)
        Catch ex As Exception
            Windows.MessageBox.Show(ex.Message, "Class_IPExport_Defaults - XMLSerialize()", MessageBoxButton.OK, MessageBoxImage.Warning)
        Finally
            If xmlTextWriter IsNot Nothing Then
                xmlTextWriter.Close()
            End If
        End Try
    End Sub
    Public Shared Function XmlDeserialize(ByVal Dateiname As String) As Class_IPExport_Defaults
        ' Stays Nothing when the file is missing or cannot be parsed, because the empty Catch
        ' swallows every error, so callers must test for Nothing.
        XmlDeserialize = Nothing
        Dim xmlTextReader As StreamReader = Nothing
        Try
            Dim xmlSerializer As XmlSerializer = New XmlSerializer(GetType(Class_IPExport_Defaults))
            xmlTextReader = New StreamReader(Dateiname)
            XmlDeserialize = CType(xmlSerializer.Deserialize(xmlTextReader), Class_IPExport_Defaults)
        Catch ex As Exception
        Finally
            If xmlTextReader IsNot Nothing Then
                xmlTextReader.Close()
            End If
        End Try
    End Function
End Class
