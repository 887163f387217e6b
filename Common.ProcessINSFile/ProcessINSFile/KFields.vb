' Models named string-value lists and reads them from trace field commands of a part program.
' KField pairs a name with a list of strings and a selected index. KFields is an observable
' collection of them, with linear lookups and XML file load and save through XmlSerializer.
' KFieldsFromTraceFieldCommand takes one trace field Command and reads its name and value texts.
' When the name contains QDAS_FLAG, it splits the value into one KFieldFromTraceFieldCommandByAxis
' per axis, each holding that axis's values. Lookups and parsing report exceptions in message
' boxes and return Nothing or False rather than throw.
Imports IppDMSServiceLibrary
Imports System.Windows
Imports System.Collections.ObjectModel
Imports System.IO
Imports System.Xml.Serialization

Imports PCDLRN

Imports Common.CommonEnumerations
Imports Common.Math
Imports Common.BasisKlassen
Imports Common.ProcessThePPCommands.ProcessThePPCommands
Imports Common.ProcessIPDFile.ProcessIPDFile
Imports Common.PCDWrapper
Imports Common.Helper
Imports Common.ChangeTextResource
Imports Common.Localization.CTextResource
Imports Common.Resources

Namespace ProcessINSFile

    Public Class KField
        Implements ICloneable

        Protected _Name As String
        ''' <summary>
        ''' Starts at 0 and is never checked against Values, so it can point past the end of an
        ''' empty or shorter list.
        ''' </summary>
        Protected _SelectedValueIndex As Integer = 0
        Protected _Values As List(Of String)

        Sub New()
            Try
                _Values = New List(Of String)
            Catch ex As Exception
                MessageBox.Show(ex.Message, "KFields - New()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
        End Sub

        Public Property Name As String
            Get
                Return _Name
            End Get
            Set(ByVal value As String)
                _Name = value
            End Set
        End Property

        Public Property SelectedValueIndex As Integer
            Get
                Return _SelectedValueIndex
            End Get
            Set(ByVal value As Integer)
                _SelectedValueIndex = value
            End Set
        End Property

        Public Property Values As List(Of String)
            Get
                Return _Values
            End Get
            Set(ByVal value As List(Of String))
                _Values = value
            End Set
        End Property

        ''' <summary>
        ''' MemberwiseClone copies only the fields, so the clone shares the same Values list. Adding
        ''' to one's Values shows up in the other.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return Me.MemberwiseClone
        End Function

    End Class

    ''' <summary>
    ''' Observable, so bound views see Add and Remove. Every lookup scans items in order and returns
    ''' the first hit.
    ''' </summary>
    Public Class KFields
        Inherits ObservableCollection(Of KField)
        Implements ICloneable

        ''' <summary>
        ''' Compares Name with ordinal, case-sensitive String.Equals. Returns the first match, or
        ''' Nothing when none matches or the collection is empty.
        ''' </summary>
        Public Function FindByID(sID As String) As KField
            Dim r As KField = Nothing
            Try
                For Each kField As KField In Me
                    If String.Equals(kField.Name, sID) = True Then
                        r = kField
                        Exit For
                    End If
                Next
            Catch ex As Exception
                MessageBox.Show(ex.Message, "KFields - FindByID()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
            Return r
        End Function

        ''' <summary>
        ''' Searches the Values of every KField in order and returns the stored string equal to sID.
        ''' In effect a hit returns a string equal to sID and a miss returns Nothing, so it works as
        ''' an existence test.
        ''' </summary>
        Public Function FindValueByID(sID As String) As String
            Dim r As String = Nothing
            Try
                For Each kField As KField In Me
                    For Each sValue As String In kField.Values
                        If String.Equals(sValue, sID) = True Then
                            r = sValue
                            Return r
                        End If
                    Next
                Next
            Catch ex As Exception
                MessageBox.Show(ex.Message, "KFields - FindValueByID()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
            Return r
        End Function

        ''' <summary>
        ''' Returns the first KField, in collection order, whose Values contain sUniqueValue. If the
        ''' value occurs in several KFields, only the earliest is found.
        ''' </summary>
        Public Function FindKFieldByUniqueValue(sUniqueValue As String) As KField
            Dim r As KField = Nothing
            Try
                For Each kField As KField In Me
                    For Each item As String In kField.Values
                        If String.Equals(item, sUniqueValue) = True Then
                            r = kField
                            Return r
                        End If
                    Next
                Next
            Catch ex As Exception
                MessageBox.Show(ex.Message, "KFields - FindKFieldByUniqueValue()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
            Return r
        End Function

        ''' <summary>
        ''' The new collection holds the same KField instances, not copies, so changing a KField
        ''' through the clone changes it in the original too.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim r As New KFields
            For Each kField As KField In Me
                r.Add(kField)
            Next
            Return r
        End Function

        ''' <summary>
        ''' Reads a whole KFields collection from an XML file. Any failure, such as a missing file
        ''' or malformed XML, is written to Trace and yields Nothing.
        ''' </summary>
        Public Shared Function XMLDeserializeFromFile(Dateiname As String) As KFields
            Dim ret As KFields = Nothing

            Dim serializer As XmlSerializer = Nothing
            Dim sR As StreamReader = Nothing
            Try
                Dim t As Type = GetType(KFields)

                serializer = New XmlSerializer(GetType(KFields))
                sR = New StreamReader(Dateiname)
                ret = serializer.Deserialize(sR)
            Catch ex As Exception
                System.Diagnostics.Trace.WriteLine(ex.Message)
            Finally
                If serializer IsNot Nothing Then
                    serializer = Nothing
                End If
                ' Closed in Finally so the file handle is released on success and on failure.
                If sR IsNot Nothing Then
                    sR.Close()
                    sR = Nothing
                End If
            End Try
            Return ret
        End Function

        ''' <summary>
        ''' Writes KFelder to the file, creating or overwriting it. Errors go only to Trace, so
        ''' callers can't tell whether the write succeeded.
        ''' </summary>
        Public Shared Sub XMLSerializeToFile(Dateiname As String, KFelder As KFields)
            Dim sW As StreamWriter = Nothing

            Try
                Dim serializer As XmlSerializer = New XmlSerializer(GetType(KFields))
                sW = New StreamWriter(Dateiname)
                serializer.Serialize(sW, KFelder)
            Catch ex As Exception
                System.Diagnostics.Trace.WriteLine(ex.Message)
            Finally
                ' Flush and Close run in Finally so buffered text reaches the file even when
                ' Serialize throws part way.
                If sW IsNot Nothing Then
                    sW.Flush()
                    sW.Close()
                End If
            End Try
        End Sub

    End Class


    ''' <summary>
    ''' Collection of per-axis entries parsed from one trace field command; the constructor fills
    ''' it. The trace name, value and feature ID stay in properties alongside.
    ''' </summary>
    Public Class KFieldsFromTraceFieldCommand
        Inherits Collection(Of KFieldFromTraceFieldCommandByAxis)

        Protected _TraceFieldName As String
        Protected _TraceFieldValue As String
        Protected _FeatureIDInTraceField As String
        Protected _TraceFieldCommandInPP As Command
        Protected _DimensionID As String

        Sub New(cmdTraceField As Command, ID As String)
            Try
                _DimensionID = ID
                _TraceFieldCommandInPP = cmdTraceField
                ' The parse's Boolean result isn't kept; a rejected axis letter shows only as a
                ' shorter collection.
                Me.Read_KFieldsFromSinglePCDTraceFielsCommand(cmdTraceField)
            Catch ex As Exception
                MessageBox.Show(ex.Message, "KFields - New()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
        End Sub

        Public Property TraceFieldName As String
            Get
                Return _TraceFieldName
            End Get
            Set(ByVal value As String)
                _TraceFieldName = value
            End Set
        End Property

        Public Property TraceFieldValue As String
            Get
                Return _TraceFieldValue
            End Get
            Set(ByVal value As String)
                _TraceFieldValue = value
            End Set
        End Property

        Public Property FeatureIDInTraceField As String
            Get
                Return _FeatureIDInTraceField
            End Get
            Set(ByVal value As String)
                _FeatureIDInTraceField = value
            End Set
        End Property

        Public Property TraceFieldCommandInPP As Command
            Get
                Return _TraceFieldCommandInPP
            End Get
            Set(ByVal value As Command)
                _TraceFieldCommandInPP = value
            End Set
        End Property

        Public Property DimensionID As String
            Get
                Return _DimensionID
            End Get
            Set(ByVal value As String)
                _DimensionID = value
            End Set
        End Property


        ''' <summary>
        ''' Example: name "QDAS_FLAG F12" with value "X = 1.5;2 | y=3" gives FeatureIDInTraceField
        ''' "F12" and two entries. One is Axis X with values 1.5 and 2; the other is Axis Y with
        ''' value 3. Returns True when parsing finishes, and False on an invalid axis letter or an
        ''' exception.
        ''' </summary>
        Private Function Read_KFieldsFromSinglePCDTraceFielsCommand(cmdTraceField As Command) As Boolean
            Dim r As Boolean = False

            Try
                ' get feature field content
                TraceFieldValue = cmdTraceField.GetText(ENUM_FIELD_TYPES.TRACE_VALUE, 0)
                TraceFieldName = cmdTraceField.GetText(ENUM_FIELD_TYPES.TRACE_NAME, 0)
                ' Names without QDAS_FLAG are not split; the collection stays empty and the method
                ' still returns True.
                If TraceFieldName.Contains("QDAS_FLAG") = True Then
                    Dim arFeature As String() = TraceFieldName.Split(" ")
                    ' Each pass overwrites the property, so it ends up holding the last
                    ' space-separated token of the name.
                    For i As Integer = 0 To arFeature.Length - 1
                        FeatureIDInTraceField = arFeature(i)
                    Next


                    ' get feature coordinates for each axis
                    Dim oKFieldsPerFeatureIDList As New List(Of ClsKFieldsPerAxis)
                    arFeature = TraceFieldValue.Split("|")
                    For i As Integer = 0 To arFeature.Length - 1
                        Dim arFeatureCoordinate As String() = arFeature(i).Trim.Split("=")
                        ' Segments without exactly one '=' (empty, or with several) are skipped
                        ' silently.
                        If arFeatureCoordinate.Length = 2 Then
                            Dim kField As New KFieldFromTraceFieldCommandByAxis(TraceFieldName)

                            ' Trimmed and upper-cased before validation, so "x" and " X" both
                            ' become X.
                            Dim sAxis As String = arFeatureCoordinate(0).Trim.ToUpper()
                            If Not VerifyIf.IsPCDAxisLetter(sAxis) Then
                                ' Leaves on the first bad axis. Entries already added stay in the
                                ' collection, and later segments are not read.
                                r = False : GoTo Label_Exit
                            End If
                            kField.Axis = sAxis

                            ' Values are split on ';' and trimmed but kept as text. Empty pieces,
                            ' for example from a trailing ';', are added as empty strings.
                            Dim arFeatureValues As String() = arFeatureCoordinate(1).Trim.Split(";")
                            For iFeatureValue As Integer = 0 To arFeatureValues.Length - 1
                                Dim sFeatureValue As String = arFeatureValues(iFeatureValue).Trim
                                kField.Values.Add(sFeatureValue)
                            Next

                            Me.Add(kField)
                        End If
                    Next
                End If


                ' get all k-Fields from dimension description
                Dim rgt As Text.RegularExpressions.Regex = New Text.RegularExpressions.Regex("K\d\d\d\d")
                Dim iCount As Integer = rgt.Matches(TraceFieldName).Count

                r = True
            Catch ex As Exception
                MessageBox.Show(ex.Message, "KFieldsFromTraceFieldCommand - Read_KFieldsFromSinglePCDTraceFielsCommand()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
Label_Exit:
            Return r
        End Function

        ''' <summary>
        ''' Ordinal, case-sensitive match against Axis. Since parsing stores axes upper-cased, pass
        ''' "X" rather than "x". Returns the first match or Nothing.
        ''' </summary>
        Public Function FindByAxisLetter(AxisLetter As String) As KFieldFromTraceFieldCommandByAxis
            Dim r As KFieldFromTraceFieldCommandByAxis = Nothing
            Try
                For Each kfield As KFieldFromTraceFieldCommandByAxis In Me
                    If String.Equals(kfield.Axis, AxisLetter) = True Then
                        r = kfield
                        Exit For
                    End If
                Next
            Catch ex As Exception
                MessageBox.Show(ex.Message, "KFieldsFromTraceFieldCommand - FindByAxisLetter()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
            Return r
        End Function

    End Class


    ''' <summary>
    ''' One axis's values from a trace field, tagged with the trace name they came from.
    ''' </summary>
    Public Class KFieldFromTraceFieldCommandByAxis
        <System.ComponentModel.Browsable(False)>
        Protected _TraceFieldName As String
        <System.ComponentModel.Browsable(False)>
        Protected _Axis As String
        <System.ComponentModel.Browsable(False)>
        Protected _Values As List(Of String)

        Public Sub New(_sTraceFieldName As String)
            Try
                _TraceFieldName = _sTraceFieldName
                _Values = New List(Of String)
            Catch ex As Exception
                MessageBox.Show(ex.Message, "KFieldFromTraceFieldCommandByAxis - New()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
        End Sub

        Public Property TraceFieldName As String
            Get
                Return _TraceFieldName
            End Get
            Set(ByVal value As String)
                _TraceFieldName = value
            End Set
        End Property

        Public Property Axis As String
            Get
                Return _Axis
            End Get
            Set(ByVal value As String)
                _Axis = value
            End Set
        End Property

        Public Property Values As List(Of String)
            Get
                Return _Values
            End Get
            Set(ByVal value As List(Of String))
                _Values = value
            End Set
        End Property
    End Class

End Namespace
