Imports System.IO
Imports System.Xml.Serialization

Namespace Global.Common.SerializableCommentClasses.IPP_DMS

    ''' <summary>
    ''' Inspection files embedded in a part program: the comment after the label
    ''' Const_InspectionFiles_Comment holds this object as XML.
    ''' </summary>
    <Serializable>
    Public Class ClsInspectionFiles

        Public Enum ENUM_INPECTIONFILES_TYPE
            CSV_FILES
            FEATURE_FILES
        End Enum

        ''' <summary>
        ''' Label (ID) of the command that the inspection files comment follows.
        ''' </summary>
        Public Const Const_InspectionFiles_Comment As String = "INSPECTIONFILES"

        Public Property InspectionFilesType As ENUM_INPECTIONFILES_TYPE
        Public Property InspectionFileList As New List(Of ClsInspectionFile)

        ''' <summary>
        ''' Throws InvalidOperationException when the text is no ClsInspectionFiles XML.
        ''' </summary>
        Public Shared Function XmlDeserializeFromString(_Xml As String) As ClsInspectionFiles
            Using reader As New StringReader(_Xml)
                Return CType(New XmlSerializer(GetType(ClsInspectionFiles)).Deserialize(reader), ClsInspectionFiles)
            End Using
        End Function

    End Class

    ''' <summary>
    ''' One embedded inspection file: its lines.
    ''' </summary>
    <Serializable>
    Public Class ClsInspectionFile
        Public Property Content As New List(Of String)
    End Class

End Namespace
