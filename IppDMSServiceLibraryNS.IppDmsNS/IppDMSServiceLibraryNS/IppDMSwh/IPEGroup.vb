' Wraps an IPE_Group by copying its fields into a new instance and indexing its IPE_ref entries by
' uuid in ID4ReferencingDict. Any exception while copying is shown in a message box and not
' rethrown, so the object still exists with every field after the failing step left unset.
Imports IppDMSServiceLibraryNS.IppDmsNS
Imports System.Windows
Namespace Global.IppDMSServiceLibraryNS.IppDMSwh
    Public Class IPEGroup : Inherits IppDmsNS.IPE_Group

        Property ID4ReferencingDict As Dictionary(Of String, ID4Referencing)

        Public Sub New(_IPEGroup As IppDmsNS.IPE_Group)
            MyBase.New()
            Try
                If _IPEGroup.IPE_ref IsNot Nothing Then
                    ' The dictionary is only created when IPE_ref has entries to index; with no
                    ' IPE_ref it stays Nothing, so readers must check for Nothing.
                    ID4ReferencingDict = New Dictionary(Of String, ID4Referencing)
                    For Each ID4Referencing As ID4Referencing In _IPEGroup.IPE_ref
                        ' Add throws on a duplicate or Nothing uuid, which jumps to the catch and
                        ' skips copying all the fields below.
                        ID4ReferencingDict.Add(ID4Referencing.uuid, ID4Referencing)
                    Next
                End If
                Comment_ref = _IPEGroup.Comment_ref
                Description = _IPEGroup.Description
                DisplayID = _IPEGroup.DisplayID
                Extension = _IPEGroup.Extension
                [Function] = _IPEGroup.Function
                GroupType = _IPEGroup.GroupType
                History = _IPEGroup.History
                IPE_ref = _IPEGroup.IPE_ref 'this will be the actual IPieceKeyVariable(s)
                name = _IPEGroup.name
                SystemID = _IPEGroup.SystemID

            Catch ex As Exception
                MessageBox.Show(ex.Message, "IPEGroup - Sub New()", MessageBoxButton.OK, MessageBoxImage.Exclamation)

            End Try

        End Sub
    End Class
End Namespace
