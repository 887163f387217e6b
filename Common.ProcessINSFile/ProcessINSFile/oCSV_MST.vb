' Defines serializable data holders for entries read from a CSV instruction file: an alignment
' record with its list of reference-feature commands, a file record with an untyped list of
' entries, and a strategy entry that keeps its raw CSV line, its parameter name/value pairs, a set
' of named string values and change flags. Only the strategy entry has behaviour. Its lookups scan
' ParamPairs by parameter name, and dOffsetProbingPt reads one pair as a number. A
' reflection-based Clone copies it property by property, and Mirror swaps the feature ID held in
' TELRILIN_MEASURE_REF for its mirrored ID in both the pair and the raw line, then sets
' IsMirroredAlready. The lookups and Mirror catch exceptions and show them in a WPF message box
' instead of rethrowing them.
Imports System.Windows
Imports System.Text.RegularExpressions

Namespace ProcessINSFile


#Region "CSV_ALG INSTRUCTION"
    ''' <summary>
    ''' Marked for .NET binary serialization, so every field is written out, including the CSV_RFT
    ''' list, whose items must then be serializable as well.
    ''' </summary>
    <Serializable()> _
    Public Class CSV_ALG
        ''' <summary>
        ''' Raw CSV text for this alignment record; nothing in this class parses it, so whoever
        ''' fills the typed properties below keeps them in step with it.
        ''' </summary>
        Protected _CSVInputLine As String
        Protected _ReferenceSystenName As String
        ''' <summary>
        ''' Counts and conditions are kept as the text read from the file, not as numbers, so no
        ''' conversion can fail here and ToString shows them verbatim.
        ''' </summary>
        Protected _NumberOfReferenceFeatures As String
        Protected _NumberOfIterations As String
        Protected _TerminatingConditions As String '(CSV_ALG.TERMINATING_CONDITIONS)
        Protected _Type As String '(CSV_ALG.ALIGNMENT_TYPE)
        ''' <summary>
        ''' Created with the object, so Parameters is non-null unless a caller assigns Nothing
        ''' through the setter.
        ''' </summary>
        Protected _Parameters As New List(Of String)
        ''' <summary>
        ''' Null at field initialisation; the constructor fills it with an empty list.
        ''' </summary>
        Private _RFTFeatureCommandList As List(Of CSV_RFT)

        ''' <summary>
        ''' Example: ReferenceSystenName "RS1" and NumberOfReferenceFeatures "3" give "RS1, [3
        ''' Features]"; a null value is formatted as empty text.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return String.Format("{0}, [{1} Features]", Me.ReferenceSystenName, Me.NumberOfReferenceFeatures)
        End Function

        ''' <summary>
        ''' Assigns the empty command list through the property; an exception is shown in a message
        ''' box titled "CSV_ALG - Sub New()" instead of being thrown, so construction itself does
        ''' not fail.
        ''' </summary>
        Public Sub New()
            Dim sFncName As String = String.Format("{0} - {1}", "CSV_ALG", "Sub New()")
            Try
                RFTFeatureCommandList = New List(Of CSV_RFT)()
            Catch ex As Exception
                MessageBox.Show(ex.Message, sFncName, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
        End Sub

        Public Property CSVInputLine() As String
            Get
                Return _CSVInputLine
            End Get
            Set(ByVal value As String)
                _CSVInputLine = value
            End Set
        End Property

        Public Property ReferenceSystenName() As String
            Get
                Return _ReferenceSystenName
            End Get
            Set(ByVal value As String)
                _ReferenceSystenName = value
            End Set
        End Property

        Public Property NumberOfReferenceFeatures() As String
            Get
                Return _NumberOfReferenceFeatures
            End Get
            Set(ByVal value As String)
                _NumberOfReferenceFeatures = value
            End Set
        End Property

        Public Property NumberOfIterations() As String
            Get
                Return _NumberOfIterations
            End Get
            Set(ByVal value As String)
                _NumberOfIterations = value
            End Set
        End Property

        Public Property TerminatingConditions() As String
            Get
                Return _TerminatingConditions
            End Get
            Set(ByVal value As String)
                _TerminatingConditions = value
            End Set
        End Property

        Public Property Type() As String
            Get
                Return _Type
            End Get
            Set(ByVal value As String)
                _Type = value
            End Set
        End Property

        ''' <summary>
        ''' The setter keeps the caller's list instance, so later changes made through that
        ''' reference show up here too.
        ''' </summary>
        Public Property Parameters() As List(Of String)
            Get
                Return _Parameters
            End Get
            Set(ByVal value As List(Of String))
                _Parameters = value
            End Set
        End Property

        ''' <summary>
        ''' Holds the same list instance the caller assigns; items are added by callers, not by this
        ''' class.
        ''' </summary>
        Public Property RFTFeatureCommandList() As List(Of CSV_RFT)
            Get
                Return _RFTFeatureCommandList
            End Get
            Set(ByVal value As List(Of CSV_RFT))
                _RFTFeatureCommandList = value
            End Set
        End Property
    End Class
#End Region

#Region "CSV_FILE"
    ''' <summary>
    ''' Serializable, so the entries in OperationsOrFeatures must themselves be serializable for the
    ''' file record to be written out.
    ''' </summary>
    <Serializable()> _
    Public Class CSV_FILE
        Protected _FileName As String
        ''' <summary>
        ''' An untyped ArrayList: entries of any type can be added, so readers have to check each
        ''' item's type before casting it.
        ''' </summary>
        Protected _OperationsOrFeatures As New System.Collections.ArrayList()

        Public Property FileName() As String
            Get
                Return _FileName
            End Get
            Set(ByVal value As String)
                _FileName = value
            End Set
        End Property

        ''' <summary>
        ''' Overridable, so a derived class may replace both accessors and the list they expose.
        ''' </summary>
        Public Overridable Property OperationsOrFeatures() As System.Collections.ArrayList
            Get
                Return _OperationsOrFeatures
            End Get
            Set(ByVal value As System.Collections.ArrayList)
                _OperationsOrFeatures = value
            End Set
        End Property
    End Class
#End Region


#Region "ParamPair"

#Region "pair with TELRILIN_ prefix"
    <Serializable()> _
    Public Class oCSV_MST
        Implements System.ICloneable


        ''' <summary>
        ''' The single role whose member name matches a parameter name; the enum overload of
        ''' FindParamPairByRolename compares pairs against this name text.
        ''' </summary>
        Public Enum ENUM_ROLE
            TELRILIN_MEASURE_REF
        End Enum

        Protected _MSTName As String
        ''' <summary>
        ''' Replaced by the constructor with a new empty feature, so it is non-null after
        ''' construction unless a caller assigns Nothing.
        ''' </summary>
        Protected _CSVFeature As ClsCSVFeature
        Private _CSVInputLine As String 'Complete CSV Line read from CSV-File
        ''' <summary>
        ''' Position of this entry's line in the file, exposed through an Overridable property.
        ''' </summary>
        Protected _IndexOfLineInCSVFile As Integer
        ''' <summary>
        ''' Starts as False and is set to True by Mirror once it has run, whether or not a value was
        ''' replaced.
        ''' </summary>
        Protected _IsMirroredAlready As Boolean = False
        Protected _StrategyName As String
        Protected _StrategyNameInCSVFile As String 'StrategyNameInCSVFile
        ''' <summary>
        ''' Stored as Integer but exposed through a String property, so reads turn the number into
        ''' text and writes convert text to a number, throwing InvalidCastException for text such as
        ''' "abc".
        ''' </summary>
        Protected _NumberOfParameters As Integer
        Protected _ParamPairs As oParamPairs
        ''' <summary>
        ''' These TELRILIN_ values are plain fields that stay Nothing until a caller sets them;
        ''' Mirror and the lookup functions work on ParamPairs, not on these fields, so this class
        ''' does not keep the two in step.
        ''' </summary>
        Protected _TELRILIN_MEASURE_REF As String = Nothing
        Protected _TELRILIN_OFFSET_PROBING_PT As String = Nothing
        Protected _TELRILIN_DIST_PLANE_PT As String = Nothing
        Protected _TELRILIN_STANDARDPART As String = Nothing
        Protected _TELRILIN_OFFSET_PROBING_PT_AA As String = Nothing
        Protected _TELRILIN_DIAMETER As String = Nothing
        Protected _TELRILIN_DIST_FORM_PT1 As String = Nothing
        Protected _TELRILIN_DIST_PRE_PROBING_PT1 As String = Nothing
        Protected _TELRILIN_DIST_FORM_PT2 As String = Nothing
        Protected _TELRILIN_DIST_PRE_PROBING_PT2 As String = Nothing
        Protected _TELRILIN_DIST_FORM_PT_BK As String = Nothing
        Protected _TELRILIN_DIST_PRE_PROBING_PT_BK As String = Nothing
        Protected _TELRILIN_THREAD_PITCH As String = Nothing
        Protected _TELRILIN_THREAD_LENGTH As String = Nothing
        Protected _TELRILIN_THREAD_TYPE_ As String = Nothing
        Protected _TELRILIN_ADAPTER_TYPE As String = Nothing
        Protected _TELRILIN_ADAPTER_DIAMETER As String = Nothing
        Protected _TELRILIN_ADAPTER_LENGTH As String = Nothing
        Protected _TELRILIN_ADAPTER_ORIENTATION As String = Nothing
        Protected _TELRILIN_ADAPTER_WRENCH_WIDTH As String = Nothing
        Protected _TELRILIN_ADAPTER_WRENCH_LENGTH As String = Nothing
        Protected _TELRILIN_PROBE_BALL_RADIUS As String = Nothing
        Protected _TELRILIN_DIST_PLANE_PT_1 As String = Nothing
        Protected _TELRILIN_THREAD_TYPE As String = Nothing
        ''' <summary>
        ''' Change flags default to False; they are only stored here, and nothing in this class
        ''' reads them to decide anything.
        ''' </summary>
        Private _IsChangeOn_TELRILIN_OFFSET_PROBING_PT As Boolean
        Private _IsChangeOn_TELRILIN_DIST_PLANE_PT As Boolean
        Protected _IsChangeOn_TELRILIN_MEASURE_REF As Boolean
        Protected _IsChangeOn_TELRILIN_DIST_FORM_PT1 As Boolean
        Protected _IsChangeOn_TELRILIN_DIST_FORM_PT2 As Boolean
        Protected _IsChangeOn_TELRILIN_DIST_PRE_PROBING_PT1 As Boolean
        Protected _IsChangeOn_TELRILIN_DIST_PRE_PROBING_PT2 As Boolean
        Protected _IsChangeOn_TELRILIN_DIST_FORM_PT_BK As Boolean
        Protected _IsChangeOn_TELRILIN_DIST_PRE_PROBING_PT_BK As Boolean
        Protected _IsChangeOn_TELRILIN_STANDARDPART As Boolean

        ''' <summary>
        ''' Builds an empty feature and a pair collection that receives this entry as its owner;
        ''' Clone depends on this parameterless constructor through Activator.CreateInstance.
        ''' </summary>
        Public Sub New()
            _CSVFeature = New ClsCSVFeature()
            ParamPairs = New oParamPairs(Me)
        End Sub

        ''' <summary>
        ''' Name of Strategy, e.g. "CRC_TORUS"
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overridable Property MSTName() As String
            Get
                Return _MSTName
            End Get
            Set(ByVal Value As String)
                _MSTName = Value
            End Set
        End Property

        Public Property CSVFeature() As ClsCSVFeature
            Get
                Return _CSVFeature
            End Get
            Set(ByVal value As ClsCSVFeature)
                _CSVFeature = value
            End Set
        End Property

        ''' <summary>
        ''' Complete CSV Line read from CSV-File
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property CSVInputLine() As String
            Get
                Return _CSVInputLine
            End Get
            Set(ByVal value As String)
                _CSVInputLine = value
            End Set
        End Property

        Public Overridable Property IndexOfLineInCSVFile() As Integer
            Get
                ' Assigning to the property name sets the getter's return value, the same as
                ' Return.
                IndexOfLineInCSVFile = _IndexOfLineInCSVFile
            End Get
            Set(ByVal Value As Integer)
                _IndexOfLineInCSVFile = Value
            End Set
        End Property

#Region "new properties Version 190"
        Public Overridable Property IsMirroredAlready() As Boolean
            Get
                Return _IsMirroredAlready
            End Get
            Set(ByVal value As Boolean)
                _IsMirroredAlready = value
            End Set
        End Property


#End Region

#Region "Mirror"

        Public Overridable Property StrategyName() As String
            Get
                Return Me._StrategyName
            End Get
            Set(ByVal Value As String)
                Me._StrategyName = Value
            End Set
        End Property

        Public Overridable Property StrategyNameInCSVFile() As String
            Get
                Return _StrategyNameInCSVFile
            End Get
            Set(ByVal value As String)
                _StrategyNameInCSVFile = value
            End Set
        End Property

        Public Overridable Property NumberOfParameters() As String
            Get
                Return _NumberOfParameters
            End Get
            Set(ByVal Value As String)
                _NumberOfParameters = Value
            End Set
        End Property

        ''' <summary>
        ''' The setter swaps the whole collection object, dropping the one the constructor created
        ''' with this entry as owner.
        ''' </summary>
        Public Overridable Property ParamPairs() As oParamPairs
            Get
                Return _ParamPairs
            End Get
            Set(ByVal Value As oParamPairs)
                _ParamPairs = Value
            End Set
        End Property

        Public Property TELRILIN_MEASURE_REF() As String
            Get
                Return _TELRILIN_MEASURE_REF
            End Get
            Set(ByVal value As String)
                _TELRILIN_MEASURE_REF = value
            End Set
        End Property

        Public Property TELRILIN_OFFSET_PROBING_PT() As String
            Get
                Return _TELRILIN_OFFSET_PROBING_PT
            End Get
            Set(ByVal value As String)
                _TELRILIN_OFFSET_PROBING_PT = value
            End Set
        End Property

        Public Property TELRILIN_DIST_PLANE_PT() As String
            Get
                Return _TELRILIN_DIST_PLANE_PT
            End Get
            Set(ByVal value As String)
                _TELRILIN_DIST_PLANE_PT = value
            End Set
        End Property

        Public Property TELRILIN_STANDARDPART() As String
            Get
                Return _TELRILIN_STANDARDPART
            End Get
            Set(ByVal value As String)
                _TELRILIN_STANDARDPART = value
            End Set
        End Property

        Public Property TELRILIN_OFFSET_PROBING_PT_AA() As String
            Get
                Return _TELRILIN_OFFSET_PROBING_PT_AA
            End Get
            Set(ByVal value As String)
                _TELRILIN_OFFSET_PROBING_PT_AA = value
            End Set
        End Property

        Public Property TELRILIN_DIAMETER() As String
            Get
                Return _TELRILIN_DIAMETER
            End Get
            Set(ByVal value As String)
                _TELRILIN_DIAMETER = value
            End Set
        End Property

        Public Property TELRILIN_DIST_FORM_PT1() As String
            Get
                Return _TELRILIN_DIST_FORM_PT1
            End Get
            Set(ByVal value As String)
                _TELRILIN_DIST_FORM_PT1 = value
            End Set
        End Property

        Public Property TELRILIN_DIST_PRE_PROBING_PT1() As String
            Get
                Return _TELRILIN_DIST_PRE_PROBING_PT1
            End Get
            Set(ByVal value As String)
                _TELRILIN_DIST_PRE_PROBING_PT1 = value
            End Set
        End Property

        Public Property TELRILIN_DIST_FORM_PT2() As String
            Get
                Return _TELRILIN_DIST_FORM_PT2
            End Get
            Set(ByVal value As String)
                _TELRILIN_DIST_FORM_PT2 = value
            End Set
        End Property

        Public Property TELRILIN_DIST_PRE_PROBING_PT2() As String
            Get
                Return _TELRILIN_DIST_PRE_PROBING_PT2
            End Get
            Set(ByVal value As String)
                _TELRILIN_DIST_PRE_PROBING_PT2 = value
            End Set
        End Property

        Public Property TELRILIN_DIST_FORM_PT_BK() As String
            Get
                Return _TELRILIN_DIST_FORM_PT_BK
            End Get
            Set(ByVal value As String)
                _TELRILIN_DIST_FORM_PT_BK = value
            End Set
        End Property

        Public Property TELRILIN_DIST_PRE_PROBING_PT_BK() As String
            Get
                Return _TELRILIN_DIST_PRE_PROBING_PT_BK
            End Get
            Set(ByVal value As String)
                _TELRILIN_DIST_PRE_PROBING_PT_BK = value
            End Set
        End Property

        Public Property TELRILIN_THREAD_PITCH() As String
            Get
                Return _TELRILIN_THREAD_PITCH
            End Get
            Set(ByVal value As String)
                _TELRILIN_THREAD_PITCH = value
            End Set
        End Property

        Public Property TELRILIN_THREAD_LENGTH() As String
            Get
                Return _TELRILIN_THREAD_LENGTH
            End Get
            Set(ByVal value As String)
                _TELRILIN_THREAD_LENGTH = value
            End Set
        End Property

        ''' <summary>
        ''' Has its own field, separate from TELRILIN_THREAD_TYPE below; setting one leaves the
        ''' other unchanged.
        ''' </summary>
        Public Property TELRILIN_THREAD_TYPE_() As String
            Get
                Return _TELRILIN_THREAD_TYPE_
            End Get
            Set(ByVal value As String)
                _TELRILIN_THREAD_TYPE_ = value
            End Set
        End Property

        Public Property TELRILIN_ADAPTER_TYPE() As String
            Get
                Return _TELRILIN_ADAPTER_TYPE
            End Get
            Set(ByVal value As String)
                _TELRILIN_ADAPTER_TYPE = value
            End Set
        End Property

        Public Property TELRILIN_ADAPTER_DIAMETER() As String
            Get
                Return _TELRILIN_ADAPTER_DIAMETER
            End Get
            Set(ByVal value As String)
                _TELRILIN_ADAPTER_DIAMETER = value
            End Set
        End Property

        Public Property TELRILIN_ADAPTER_LENGTH() As String
            Get
                Return _TELRILIN_ADAPTER_LENGTH
            End Get
            Set(ByVal value As String)
                _TELRILIN_ADAPTER_LENGTH = value
            End Set
        End Property

        Public Property TELRILIN_ADAPTER_ORIENTATION() As String
            Get
                Return _TELRILIN_ADAPTER_ORIENTATION
            End Get
            Set(ByVal value As String)
                _TELRILIN_ADAPTER_ORIENTATION = value
            End Set
        End Property

        Public Property TELRILIN_ADAPTER_WRENCH_WIDTH() As String
            Get
                Return _TELRILIN_ADAPTER_WRENCH_WIDTH
            End Get
            Set(ByVal value As String)
                _TELRILIN_ADAPTER_WRENCH_WIDTH = value
            End Set
        End Property

        Public Property TELRILIN_ADAPTER_WRENCH_LENGTH() As String
            Get
                Return _TELRILIN_ADAPTER_WRENCH_LENGTH
            End Get
            Set(ByVal value As String)
                _TELRILIN_ADAPTER_WRENCH_LENGTH = value
            End Set
        End Property

        Public Property TELRILIN_PROBE_BALL_RADIUS() As String
            Get
                Return _TELRILIN_PROBE_BALL_RADIUS
            End Get
            Set(ByVal value As String)
                _TELRILIN_PROBE_BALL_RADIUS = value
            End Set
        End Property

        Public Property TELRILIN_DIST_PLANE_PT_1() As String
            Get
                Return _TELRILIN_DIST_PLANE_PT_1
            End Get
            Set(ByVal value As String)
                _TELRILIN_DIST_PLANE_PT_1 = value
            End Set
        End Property

        Public Property TELRILIN_THREAD_TYPE() As String
            Get
                Return _TELRILIN_THREAD_TYPE
            End Get
            Set(ByVal value As String)
                _TELRILIN_THREAD_TYPE = value
            End Set
        End Property

#Region "generic clone function"
        ''' <summary>
        ''' Recursive copy used by the public Clone: value types and strings are returned as they
        ''' are, while other objects are rebuilt as new instances of the same runtime type and
        ''' filled property by property. Nothing in gives Nothing out.
        ''' </summary>
        Private Function Clone(ByVal vObj As Object) As Object
            Clone = Nothing
            If Not vObj Is Nothing Then
                ' Value types are copied by assignment and strings cannot be changed, so returning
                ' the same value is enough for both.
                If vObj.GetType.IsValueType OrElse vObj.GetType Is System.Type.GetType("System.String") Then
                    Clone = vObj
                Else
                    ' Requires a public parameterless constructor; otherwise Activator throws, and
                    ' since this method has no Try the exception reaches the caller of Clone.
                    Clone = Activator.CreateInstance(vObj.GetType)
                    ' GetInterface with ignoreCase True matches interfaces by name; a type that is
                    ' both enumerable and cloneable uses its own Clone, and the instance just
                    ' created is discarded.
                    If Not Clone.GetType.GetInterface("IEnumerable", True) Is Nothing AndAlso _
                        Not Clone.GetType.GetInterface("ICloneable", True) Is Nothing Then
                        Clone = CType(vObj, System.ICloneable).Clone()
                    Else
                        ' Only public properties are visited, so private fields without a writable
                        ' property are left as the constructor set them; read-only properties such
                        ' as dOffsetProbingPt fail CanWrite and are skipped.
                        For Each obj In Clone.GetType.GetProperties
                            ' Property types implementing ICloneable, String among them, are
                            ' copied with their own Clone; a null value stays null, and
                            ' String.Clone returns the same instance.
                            If Not obj.PropertyType.GetInterface("ICloneable") Is Nothing Then
                                If obj.CanWrite Then
                                    Dim c As System.ICloneable = CType(obj.GetValue(vObj, Nothing), System.ICloneable)
                                    obj.SetValue(Clone, If(c Is Nothing, Nothing, c.Clone()), Nothing)
                                End If
                            ElseIf obj.CanWrite Then
                                ' Any other writable property is copied by recursing: Integer and
                                ' Boolean values come back unchanged, and reference types become
                                ' new objects built the same way.
                                obj.SetValue(Clone, Me.Clone(obj.GetValue(vObj, Nothing)), Nothing)
                            End If
                        Next
                    End If
                End If
            End If
        End Function
        ''' <summary>
        ''' Public ICloneable entry point; it passes Me to the private overload, which returns a new
        ''' oCSV_MST created by the constructor and then overwritten property by property.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return Clone(Me)
        End Function
#End Region

#Region "FindParamValueByRolename()"
        ''' <summary>
        ''' Returns the value of the "ParamPair" with the given role name, e.g. "TELRILIN_MEASURE_REF"
        ''' </summary>
        ''' <param name="ID"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function FindParamValueByRolename(ByVal ID As String) As String
            ' Empty text is returned when no pair has the name, so a missing pair and a pair with
            ' an empty value look the same; Mirror treats both alike with IsNullOrEmpty.
            Dim tmpValue As String = String.Empty

            Try
                ' Linear scan in collection order where the first match wins, so when names
                ' repeat, later pairs with the same name are never returned.
                For Each obj In ParamPairs
                    If obj.ParamName = ID Then
                        tmpValue = obj.ParamValue
                        Exit For
                    End If
                Next

            Catch ex As Exception
                ' After the message box the value found so far is returned, normally the empty
                ' default.
                MessageBox.Show(ex.Message, "FindMSTByID", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

            Return tmpValue
        End Function

#End Region

#Region "FindParamPairByRolename()"
        ''' <summary>
        ''' Find "ParamPair" by Role, e.g. "X_POS"
        ''' </summary>
        ''' <param name="ID"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function FindParamPairByRolename(ByVal ID As String) As oParamPair
            ' Stays Nothing when no pair matches or an exception is caught, so callers must check
            ' for Nothing before use, as Mirror does.
            Dim tmpParamPair As oParamPair = Nothing

            Try

                For Each obj In ParamPairs
                    If obj.ParamName = ID Then
                        tmpParamPair = obj
                        Exit For
                    End If
                Next

            Catch ex As Exception
                MessageBox.Show(ex.Message, "FindParamPairByRolename", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

            Return tmpParamPair
        End Function

        ''' <summary>
        ''' The same first-match search as the string overload, keyed by an enum member instead of
        ''' free text.
        ''' </summary>
        Public Function FindParamPairByRolename(ByVal _ENUM_ROLE As ENUM_ROLE) As oParamPair

            Dim tmpParamPair As oParamPair = Nothing

            Try

                For Each obj In ParamPairs
                    ' Matches on the enum member's name, e.g. ENUM_ROLE.TELRILIN_MEASURE_REF is
                    ' compared with "TELRILIN_MEASURE_REF". Renaming a member therefore changes
                    ' which pair is found.
                    If obj.ParamName = _ENUM_ROLE.ToString() Then
                        tmpParamPair = obj
                        Exit For
                    End If
                Next

            Catch ex As Exception
                MessageBox.Show(ex.Message, "FindParamPairByRolename", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

            Return tmpParamPair
        End Function

#End Region

#Region "dOffsetProbingPt"
        Public Overridable ReadOnly Property dOffsetProbingPt() As Double
            Get
                ' NaN, not zero, marks that no TELRILIN_OFFSET_PROBING_PT pair exists, so callers
                ' can tell a missing value from 0.0.
                Dim dValue As Double = Double.NaN

                ' String.Equals here is ordinal and case-sensitive; SingleOrDefault throws
                ' InvalidOperationException when two pairs share this name, and this getter does
                ' not catch it.
                Dim tmp As oParamPair = ParamPairs.Where(Function(x) String.Equals(x.ParamName, "TELRILIN_OFFSET_PROBING_PT")).SingleOrDefault()

                If Not tmp Is Nothing Then
                    ' The number comes from the pair's own dParamValue, so that member's
                    ' conversion rules decide the result.
                    dValue = tmp.dParamValue
                End If

                Return dValue
            End Get
        End Property

#End Region

#End Region

#Region "new methods in V3_80 for PO002"
        ''' <summary>
        ''' Stored flag only; setting it has no effect on ParamPairs or on the
        ''' TELRILIN_OFFSET_PROBING_PT value.
        ''' </summary>
        Public Property IsChangeOn_TELRILIN_OFFSET_PROBING_PT() As Boolean
            Get
                IsChangeOn_TELRILIN_OFFSET_PROBING_PT = _IsChangeOn_TELRILIN_OFFSET_PROBING_PT
            End Get
            Set(ByVal Value As Boolean)
                _IsChangeOn_TELRILIN_OFFSET_PROBING_PT = Value
            End Set
        End Property

        Public Property IsChangeOn_TELRILIN_DIST_PLANE_PT() As Boolean
            Get
                IsChangeOn_TELRILIN_DIST_PLANE_PT = _IsChangeOn_TELRILIN_DIST_PLANE_PT
            End Get
            Set(ByVal Value As Boolean)
                _IsChangeOn_TELRILIN_DIST_PLANE_PT = Value
            End Set
        End Property

        Public Property IsChangeOn_TELRILIN_MEASURE_REF() As Boolean
            Get
                Return _IsChangeOn_TELRILIN_MEASURE_REF
            End Get
            Set(ByVal Value As Boolean)
                _IsChangeOn_TELRILIN_MEASURE_REF = Value
            End Set
        End Property

        Public Property IsChangeOn_TELRILIN_DIST_FORM_PT1() As Boolean
            Get
                Return _IsChangeOn_TELRILIN_DIST_FORM_PT1
            End Get
            Set(ByVal Value As Boolean)
                _IsChangeOn_TELRILIN_DIST_FORM_PT1 = Value
            End Set
        End Property

        Public Property IsChangeOn_TELRILIN_DIST_FORM_PT2() As Boolean
            Get
                Return _IsChangeOn_TELRILIN_DIST_FORM_PT2
            End Get
            Set(ByVal Value As Boolean)
                _IsChangeOn_TELRILIN_DIST_FORM_PT2 = Value
            End Set
        End Property

        Public Property IsChangeOn_TELRILIN_DIST_PRE_PROBING_PT1() As Boolean
            Get
                Return _IsChangeOn_TELRILIN_DIST_PRE_PROBING_PT1
            End Get
            Set(ByVal Value As Boolean)
                _IsChangeOn_TELRILIN_DIST_PRE_PROBING_PT1 = Value
            End Set
        End Property

        Public Property IsChangeOn_TELRILIN_DIST_PRE_PROBING_PT2() As Boolean
            Get
                Return _IsChangeOn_TELRILIN_DIST_PRE_PROBING_PT2
            End Get
            Set(ByVal Value As Boolean)
                _IsChangeOn_TELRILIN_DIST_PRE_PROBING_PT2 = Value
            End Set
        End Property

        Public Property IsChangeOn_TELRILIN_DIST_FORM_PT_BK() As Boolean
            Get
                Return _IsChangeOn_TELRILIN_DIST_FORM_PT_BK
            End Get
            Set(ByVal Value As Boolean)
                _IsChangeOn_TELRILIN_DIST_FORM_PT_BK = Value
            End Set
        End Property

        Public Property IsChangeOn_TELRILIN_DIST_PRE_PROBING_PT_BK() As Boolean
            Get
                Return _IsChangeOn_TELRILIN_DIST_PRE_PROBING_PT_BK
            End Get
            Set(ByVal Value As Boolean)
                _IsChangeOn_TELRILIN_DIST_PRE_PROBING_PT_BK = Value
            End Set
        End Property

        Public Property IsChangeOn_TELRILIN_STANDARDPART() As Boolean
            Get
                Return _IsChangeOn_TELRILIN_STANDARDPART
            End Get
            Set(ByVal Value As Boolean)
                _IsChangeOn_TELRILIN_STANDARDPART = Value
            End Set
        End Property

#End Region

#Region "mirror TELRILIN_MEASURE_REF"

        ''' <summary>
        ''' Replaces the feature ID held in TELRILIN_MEASURE_REF with its mirrored ID, both in the
        ''' pair and in the raw CSV line. It does not read IsMirroredAlready, so callers must check
        ''' that flag; a second call maps the already mirrored ID again.
        ''' </summary>
        Public Function Mirror(ByVal CSVFeature As ClsCSVFeature, ByVal sMirroredID As String) As Boolean
            ' The result is True only after the pair was found and updated; an empty value, a
            ' missing pair or an exception caught before the update leaves False.
            Mirror = False
            Try
                'get value of TELRILIN_MEASURE_REF
                Dim sTELRILIN_MEASURE_REF As String
                ' The value and the pair are fetched by two separate first-match scans over the
                ' same collection, so with duplicate names both refer to the first pair.
                sTELRILIN_MEASURE_REF = FindParamValueByRolename("TELRILIN_MEASURE_REF")

                ' With no TELRILIN_MEASURE_REF value nothing is changed, yet the entry is still
                ' marked as mirrored afterwards.
                If String.IsNullOrEmpty(sTELRILIN_MEASURE_REF) = False Then
                    'create a pair - find TELRILIN_MEASURE_REF object, then mirror it
                    Dim oTELRILIN_MEASURE_REF As oParamPair = FindParamPairByRolename("TELRILIN_MEASURE_REF")
                    'Mirror Feature ID given in TELRILIN_MEASURE_REF
                    sMirroredID = ClsCSVFeatures.Get_MirroredFeatureID(sTELRILIN_MEASURE_REF)
                    ' If the value was found, the pair normally exists too; this check guards the
                    ' case where the pair lookup caught an exception and returned Nothing.
                    If Not oTELRILIN_MEASURE_REF Is Nothing Then
                        oTELRILIN_MEASURE_REF.ParamValue = sMirroredID
                        ' Only whole tokens equal to the old ID text are swapped: with old ID "F1"
                        ' and mirrored ID "M1", the line "F1,F12" becomes "M1,F12".
                        Me.CSVInputLine = ReplaceWholeID(Me.CSVInputLine, sTELRILIN_MEASURE_REF, sMirroredID)
                        Mirror = True
                    End If
                End If

                'finally set Flag - mirror finished.
                IsMirroredAlready = True
            Catch ex As Exception
                ' Any exception, including one thrown while mirroring the ID, is shown here and
                ' not rethrown; IsMirroredAlready is then left as it was.
                MessageBox.Show(ex.Message, "Public Class CSV_MST - Mirror()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
        End Function

        ''' <summary>
        ''' Replaces the tokens of sLine that equal sOldID, between commas, semicolons, spaces or quotes,
        ''' with sNewID; an ID inside a longer name stays.
        ''' </summary>
        Public Shared Function ReplaceWholeID(ByVal sLine As String, ByVal sOldID As String, ByVal sNewID As String) As String
            ' Regex.Escape makes every character of the old ID literal, and the lookarounds accept
            ' the match only at the start or end of the line or next to a comma, semicolon,
            ' whitespace or double quote. Doubling "$" keeps the new ID literal, so "A$1" is
            ' inserted as written and not read as a group reference. A null line or ID makes Regex
            ' throw ArgumentNullException.
            Return Regex.Replace(sLine, "(?<![^,;\s""])" & Regex.Escape(sOldID) & "(?![^,;\s""])", sNewID.Replace("$", "$$"))
        End Function
#End Region

    End Class

#End Region

#End Region

End Namespace
