' Defines a feature collection with lookups by ID and role, and the VW_CA hole feature, which
' moves circle measurement data between PC-DMIS commands, CSV feature records and CSV output
' lines. A command is read with Read_FromCommand_VWHoleFeature, which fills properties from the
' command's toolkit data. New commands are built with Write_VWCAFeature, which calls
' Create_FromCSVFeature to fill the object and then Update_VWHoleFeature to push values back into
' the command. Convert_ToCSVFeature and the shared Write_ToCSVFile overloads turn a feature back
' into a CSV record and an MST line. Errors are mostly caught locally and shown in a message box,
' so callers get Nothing or False rather than an exception.
Imports System.Collections.ObjectModel
Imports System.Windows
Imports PCDLRN
Imports Common.SerializableCommentClasses
Imports Common.PCDWrapper
Imports Common.Resources
Imports Common.CommonEnumerations

Namespace ProcessINSFile

#Region "   VW Features"

    ''' <summary>
    ''' Observable list of IVWFeature items, so bound views are notified when features are added or
    ''' removed.
    ''' </summary>
    Public Class VWFeatures
        Inherits ObservableCollection(Of IVWFeature)

#Region "   Constructors"
        Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Copies the given sequence in its order through Add. An empty sequence gives an empty
        ''' collection, and a Nothing sequence throws.
        ''' </summary>
        Sub New(ByVal _List As IEnumerable(Of IVWFeature))
            MyBase.New()

            For Each Item As IVWFeature In _List
                Add(Item)
            Next
        End Sub
#End Region

#Region "   Methodes"


        Protected Overrides Sub InsertItem(index As Integer, item As IVWFeature)
            MyBase.InsertItem(index, item)
        End Sub

        Protected Sub RemoveItem(ByVal index As Integer, ByVal item As IVWFeature)
            MyBase.RemoveItem(index)
        End Sub


        ''' <summary>
        ''' Hides the base Add but only forwards to it, so items still pass through InsertItem.
        ''' </summary>
        Public Shadows Sub Add(ByRef Item As IVWFeature)
            MyBase.Add(Item)
        End Sub


        ''' <summary>
        ''' The search ID is upper-cased, but each item's ID is compared as stored, with a
        ''' case-sensitive ordinal compare. A feature whose ID holds lowercase letters is therefore
        ''' never found. The first match wins, and Nothing is returned when none matches. A Nothing
        ''' ID throws on ToUpper.
        ''' </summary>
        Public Function FindByFeatureID(ByVal ID As String) As IVWFeature
            FindByFeatureID = Nothing

            ID = ID.ToUpper

            For Each Item As IVWFeature In Me
                If String.Equals(Item.ID, ID) Then
                    Return Item
                End If
            Next

        End Function

        ''' <summary>
        ''' Returns the first ClsVWFeature whose RoleName equals the given role. Items of other
        ''' IVWFeature types are skipped. If nothing matches, or the loop throws, the result is
        ''' Nothing; a thrown error is shown in a message box first.
        ''' </summary>
        Public Function FindByRole(ByVal RoleNameToFind As ClsVWFeature.ENUM_ROLE) As ClsVWFeature
            FindByRole = Nothing

            Try
                For Each Item As IVWFeature In Me
                    Dim CurrentClsVW As ClsVWFeature = TryCast(Item, ClsVWFeature)
                    If Not CurrentClsVW Is Nothing Then
                        If CurrentClsVW.RoleName = RoleNameToFind Then
                            Return CurrentClsVW
                        End If
                    End If

                Next
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Class VWFeatures - FindByRole()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

        End Function

#End Region
    End Class

#End Region

#Region "   VW_CA, CircleMeasurement Analyse"
    '+
    ' needs to be added to VWCollection
    '-
    Partial Public Class VW_CA
        Inherits VW_HOLE
        ''' <summary>
        ''' Set from the command in Read_FromCommand_VWHoleFeature and copied onto the CSV feature
        ''' in Convert_ToCSVFeature.
        ''' </summary>
        Private _WrappedCmd As ClsCommandWrapper

        Protected _CreationGUID As String       ' to identify Feature
        Protected _TheoDiameter As Double
        Protected _MeasDiameter As Double
        Protected _TheoOuterDiameter As Double
        Protected _MeasOuterDiameter As Double

        Protected _StartAngle As Double
        Protected _EndAngle As Double
        ''' <summary>
        ''' Holds a fresh vector per instance, so instances never share one unless the property
        ''' setter assigns the same object.
        ''' </summary>
        Protected _ZeroAngleVector As oIJK = New oIJK   'default constructor

        ''' <summary>
        ''' Held per instance. Every CreationGUID assignment adds one entry,
        ''' including each read from a command.
        ''' </summary>
        Private _PropertiesStringList As New List(Of String)


#Region "   Constructors"

        Public Sub New(ByVal CSVSettings As oCSVSettings)
            MyBase.New(CSVSettings)
        End Sub

#End Region

#Region "   Properties"


        Public Property WrappedCmd() As ClsCommandWrapper
            Get
                Return _WrappedCmd
            End Get
            Set(ByVal value As ClsCommandWrapper)
                _WrappedCmd = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(ElementName:="MyCreationGUID")>
        Public Property CreationGUID As String
            Get
                Return _CreationGUID
            End Get
            Set(value As String)
                _CreationGUID = value
                _PropertiesStringList.Add("CreationGUID = " + value)
            End Set
        End Property

        ''' <summary>
        ''' The setter also writes the base SmallestDimension, so both values always move together.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(ElementName:="TheoDiameter")>
        Public Overridable Property TheoDiameter As Double
            Get
                Return _TheoDiameter
            End Get
            Set(value As Double)
                MyBase.SmallestDimension = value
                _TheoDiameter = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(ElementName:="MeasDiameter")>
        Public Overridable Property MeasDiameter As Double
            Get
                Return _MeasDiameter
            End Get
            Set(value As Double)
                _MeasDiameter = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(ElementName:="TheoOuterDiameter")>
        Public Overridable Property TheoOuterDiameter As Double
            Get
                Return _TheoOuterDiameter
            End Get
            Set(value As Double)
                _TheoOuterDiameter = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(ElementName:="MeasOuterDiameter")>
        Public Overridable Property MeasOuterDiameter As Double
            Get
                Return _MeasOuterDiameter
            End Get
            Set(value As Double)
                _MeasOuterDiameter = value
            End Set
        End Property

        <Xml.Serialization.XmlElementAttribute(ElementName:="StartAngle")>
        Public Property StartAngle As Double
            Get
                Return _StartAngle
            End Get
            Set(value As Double)
                _StartAngle = value
            End Set
        End Property

        <Xml.Serialization.XmlElementAttribute(ElementName:="EndAngle")>
        Public Property EndAngle As Double
            Get
                Return _EndAngle
            End Get
            Set(value As Double)
                _EndAngle = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(ElementName:="ZeroAngleVector")>
        Public Property ZeroAngleVector As oIJK
            Get
                Return _ZeroAngleVector
            End Get
            Set(value As oIJK)
                _ZeroAngleVector = value
            End Set
        End Property


#End Region

#Region "   Methodes"

        ''' <summary>
        ''' The base read runs before the VW_CA toolkit values are read, so the values read here
        ''' take precedence over any the base sets. On any exception the result stays False, because
        ''' Nothing converts to False for a Boolean, and a message is shown.
        ''' </summary>
        Public Overrides Function Read_FromCommand_VWHoleFeature(ByVal cmd As Command, ByRef Parent As IVWFeature) As Boolean
            Read_FromCommand_VWHoleFeature = Nothing
            Try
                ' Wraps the command before anything else, so WrappedCmd is set even if a later
                ' read fails.
                WrappedCmd = New ClsCommandWrapper(cmd, Nothing)
                MyBase.Read_FromCommand_VWHoleFeature(cmd, Parent)

                ' Setting CreationGUID also adds an entry to the per-instance properties list.
                Me.CreationGUID = CType(CType(cmd, ICommand).GetToolkitData("CreationGUID"), String)
                Me.TheoDiameter = ClsVWFeature.Read_DoubleValueFromTKCommand(CType(cmd, ICommand).GetToolkitData("TheoDiameter"))
                Me.MeasDiameter = ClsVWFeature.Read_DoubleValueFromTKCommand(CType(cmd, ICommand).GetToolkitData("MeasDiameter"))

                ' The outer diameters are read in their own Try. A failure here leaves their
                ' previous values, which are 0 on a new instance, and reading goes on with
                ' StartAngle.
                Try
                    Me.TheoOuterDiameter = ClsVWFeature.Read_DoubleValueFromTKCommand(CType(cmd, ICommand).GetToolkitData("TheoOuterDiameter"))
                    Me.MeasOuterDiameter = ClsVWFeature.Read_DoubleValueFromTKCommand(CType(cmd, ICommand).GetToolkitData("MeasOuterDiameter"))
                Catch ex As Exception
                End Try
                Me.StartAngle = ClsVWFeature.Read_DoubleValueFromTKCommand(CType(cmd, ICommand).GetToolkitData("StartAngle"))
                Me.MP = CType(cmd, ICommand).GetToolkitData("VWMP")
                Me.SetID = CType(cmd, ICommand).GetToolkitData("Set")
                ' Init RMeas with Theo because VWGal can't use PCD object model
                Me.RMeas = Me.Feature.RMeas
                ' Init Theval with TheoDiameter
                If Not Me.Feature Is Nothing Then Me.Feature.Var1 = Me.TheoDiameter

                Read_FromCommand_VWHoleFeature = True
            Catch ex As Exception
                MessageBox.Show(ex.Message, "VW_CA - Read_FromCommand_VWHoleFeature()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

        End Function
        ''' <summary>
        ''' Runs the base update first, then writes the diameters only when the CSV feature flags a
        ''' VAR1 change. Clearing that flag means a repeated update skips the two toolkit writes
        ''' until the flag is set again.
        ''' </summary>
        Public Overrides Function Update_VWHoleFeature(ByRef cmd As Command, ByRef CSVFeature As ClsCSVFeature) As Boolean
            Update_VWHoleFeature = Nothing
            Try
                MyBase.Update_VWHoleFeature(cmd, CSVFeature)

                ' speed up logic like in VW_PH performance problem with VW_CA
                If CSVFeature.IsChangeOn_VAR1 Then
                    CType(cmd, ICommand).PutToolkitData(Me.TheoDiameter, "TheoDiameter")
                    CType(cmd, ICommand).PutToolkitData(Me.MeasDiameter, "MeasDiameter")
                    CSVFeature.IsChangeOn_VAR1 = False
                End If

                ' Redraw and Compute run before Write_ACTL, so the actual values are written to a
                ' command that has already been recomputed. The second ReDraw then refreshes the
                ' display with them.
                CType(cmd, ICommand).ReDraw()
                CType(cmd, ICommand).Compute()

                Me.Feature.Write_ACTL(cmd)
                CType(cmd, ICommand).ReDraw()

                Update_VWHoleFeature = True
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Update_VWCAFeature", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

        End Function

        ''' <summary>
        ''' Uses an empty ClsCSVFeature and discards the inner call's Boolean. True here means only
        ''' that no exception reached this level.
        ''' </summary>
        Public Function Write_VWCAFeature(ByRef cmd As Command) As Boolean
            Write_VWCAFeature = Nothing
            Try

                Write_VWCAFeature(cmd, New ClsCSVFeature())

                Write_VWCAFeature = True
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Write_VWCAFeature", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

        End Function

        ''' <summary>
        ''' Only the five TELRILIN strategies checked below are accepted. Any other shows a message and
        ''' returns False.
        ''' </summary>
        Public Function Write_VWCAFeature(ByRef cmd As Command, ByRef CSVFeature As ClsCSVFeature) As Boolean

            Write_VWCAFeature = Nothing
            Try

                ' following is common for but all VWGs, I keep it to help trace speed issues :-)
                Dim Commands As Commands = cmd.Parent
                Dim s As DateTime = System.DateTime.Now
                Dim MessStrategy As String = CSVFeature.GetOriginalMessStrategyName()

                '+
                ' create object
                '-
                If MessStrategy = "TELRILIN_CA" OrElse MessStrategy = "TELRILIN_CD" OrElse MessStrategy = "TELRILIN_HA" OrElse MessStrategy = "TELRILIN_HD" OrElse MessStrategy = "TELRILIN_LE" Then
                    ' The new command is created from the global creation GUID, not from any value
                    ' on this object.
                    cmd = Commands.AddByCreationGuid(Module_GlobalDeclarations.m_sCreationGUID, True)
                Else
                    MessageBox.Show(" Write_VWCAFeature - Not supported MessStrategie: " + MessStrategy)
                    Return False
                End If
                '-
                ' element is invalid if AddByCreationGuid returns an empty cmd
                '-
                If cmd Is Nothing Then Return False


                ' No Case Else is needed, because the If above has already returned for any other
                ' strategy name.
                Select Case MessStrategy
                    Case "TELRILIN_CA"
                        ' Each strategy maps to the VWMP value that Write_ToCSVFile later cuts
                        ' back to its two-letter code, e.g. TELRILIN_HD with postfix "_A" stores
                        ' "VWHD_A".
                        CType(cmd, ICommand).PutToolkitData("VWCA" + CSVSettings.XMLPostFix, "VWMP")
                    Case "TELRILIN_CD"
                        CType(cmd, ICommand).PutToolkitData("VWCD" + CSVSettings.XMLPostFix, "VWMP")
                    Case "TELRILIN_HA"
                        CType(cmd, ICommand).PutToolkitData("VWHA" + CSVSettings.XMLPostFix, "VWMP")
                    Case "TELRILIN_HD"
                        CType(cmd, ICommand).PutToolkitData("VWHD" + CSVSettings.XMLPostFix, "VWMP")
                    Case "TELRILIN_LE"
                        CType(cmd, ICommand).PutToolkitData("VWLE" + CSVSettings.XMLPostFix, "VWMP")
                End Select


                ' Fills this object from the CSV feature before the update, so
                ' Update_VWHoleFeature writes the new diameters and spacers.
                Me.Create_FromCSVFeature(CSVFeature)


                ' Called before the update, because the update writes the diameters only when the
                ' VAR1 change flag is set.
                CSVFeature.SetIsChangeStatus()
                If Me.Update_VWHoleFeature(cmd, CSVFeature) Then
                    Dim e As DateTime = System.DateTime.Now
                    ' Only Seconds and Milliseconds are printed, so whole minutes are dropped. For
                    ' example, 1 minute 2.5 s traces as "02.500".
                    Dim d As TimeSpan = New TimeSpan(e.Ticks - s.Ticks)
                    System.Diagnostics.Trace.WriteLine("Write_VWCAFeature - " + MessStrategy + " " + CType(cmd, ICommand).ID + ": " + d.Seconds.ToString.PadLeft(2, "0"c) + "." + d.Milliseconds.ToString.PadLeft(3, "0"c))

                    Write_VWCAFeature = True
                End If



            Catch ex As Exception
                MessageBox.Show(ex.Message, "Write_VWCAFeature", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
        End Function

        ' method as function is required by the Common MakeINS class
        Public Function Convert_ToCSVFeature() As ClsCSVFeature
            ' On an exception the result stays Nothing, and the message box includes the feature
            ' ID.
            Convert_ToCSVFeature = Nothing
            Try
                Dim VWCAFeature As ClsVWFeature = Me.Feature

                ' if this is a poor man VWCA, then make it available as CD
                Dim IsLE As Integer = -1
                ' Builds the CSV record from the base feature, passing this object and an IsLE
                ' value that starts at -1.
                Me.CSVFeature = VWCAFeature.Convert_ToCSVFeature(Me, IsLE)
                Me.CSVFeature.WrappedCmd = Me.WrappedCmd
                ' avoid, that something else is visible, as IPP - UI shows still MessStrategy
                Me.CSVFeature.CSVFeatureName = Me.ID
                ' show more info in UI for better UX
                Me.CSVFeature.Var1 = String.Format("{0,0:0.000}", Me.TheoDiameter)
                ' show in first screen correct BMP
                Me.CSVFeature.PCDFeatureBitmapSourceUri = GlobalImageSourceUriClass.auto_circle_feature

                Return Me.CSVFeature
            Catch ex As Exception
                MessageBox.Show(ex.Message + vbCrLf + vbCrLf + Me.ID, "VW_CA -Convert_ToCSVFeature()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
        End Function

        ''' <summary>
        ''' Always returns Me, even when an exception was caught, so callers cannot use the result
        ''' to detect failure. The base fill runs first, and the values below override it.
        ''' </summary>
        Public Overrides Function Create_FromCSVFeature(ByVal CSVFeature As ClsCSVFeature) As IVWFeature
            Create_FromCSVFeature = Me
            Try
                MyBase.Create_FromCSVFeature(CSVFeature)
                Me.Feature.CSVSettings = CSVSettings

                Me.ShortSpacer = CSVFeature.GetTELRILIN_DIST_PLANE_PT()
                Me.ShortDepth = CSVFeature.GetTELRILIN_OFFSET_PROBING()
                ' These defaults use the ShortSpacer taken from the CSV getter. For example, a
                ' spacer of 4 gives a LongSpacer of 6, a LongDepth of 3.5 and a SafeDistance of
                ' 10.
                Me.LongSpacer = Me.ShortSpacer + 2
                Me.LongDepth = 3.5
                Me.SafeDistance = 10

                Me.StartAngle = 0.0


                ' RMeas is intilized in Read_FromCommand_VWHoleFeature with explicit command needs


                Dim TheoDiameterStr = CSVFeature.GetTELRILIN_DIAMETER()
                If Not String.IsNullOrEmpty(TheoDiameterStr) Then
                    ' The string is converted to Double using the current culture. A value that
                    ' cannot be parsed throws and skips the rest of this method.
                    Me.TheoDiameter = TheoDiameterStr
                    Me.MeasDiameter = TheoDiameterStr
                End If

                ' overwrite with parameter in CSVFeature.Var1
                If Not String.IsNullOrEmpty(CSVFeature.Var1) Then
                    ' Var1 is applied after TELRILIN_DIAMETER, so when both are present Var1
                    ' decides both diameters.
                    Me.TheoDiameter = CSVFeature.Var1
                    Me.MeasDiameter = CSVFeature.Var1
                End If

                ' similar logic is used in Write_VWCAFeature
                Dim piMessStrategy As String = CSVFeature.Get_MessStrategyFromStandardPart()

                Dim ogPair As oParamPair = Nothing
                Dim ssPair As oParamPair = Nothing

                ogPair = CSVFeature.MST.ParamPairs.Find_ByParamPairName("TELRILIN_OFFSET_PROBING_PT")
                ssPair = CSVFeature.MST.ParamPairs.Find_ByParamPairName("TELRILIN_DIST_PLANE_PT")

                ' Parameter pairs on the MST override the spacer and depth from the getters above,
                ' but only when the pair is present.
                If Not ssPair Is Nothing Then Me.ShortSpacer = ssPair.ParamValue
                If Not ogPair Is Nothing Then Me.ShortDepth = ogPair.ParamValue


                ' LongSpacer is recomputed from the possibly overridden ShortSpacer. For example,
                ' an ssPair value of 5 gives 7. HA and HD take LongDepth from ShortDepth, while
                ' CA, CD and LE use 3.5. Any other strategy keeps the defaults set earlier from
                ' the pre-override ShortSpacer.
                Select Case piMessStrategy
                    Case "TELRILIN_CA", "TELRILIN_CD"
                        Me.LongDepth = 3.5
                        Me.LongSpacer = Me.ShortSpacer + 2
                    Case "TELRILIN_HA", "TELRILIN_HD"
                        Me.LongDepth = Me.ShortDepth
                        Me.LongSpacer = Me.ShortSpacer + 2
                    Case "TELRILIN_LE"
                        Me.LongDepth = 3.5
                        Me.LongSpacer = Me.ShortSpacer + 2

                End Select

            Catch ex As Exception
                MessageBox.Show(ex.Message + vbCrLf + vbCrLf + Me.ID, "Convert_ToCSVFeature", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try


        End Function


#Region "   Write ToCSFile"

        ''' <summary>
        ''' Builds one MST line for the feature and passes it to ClsVWFeature.Write_ToCSVFile. iMST
        ''' and iTG are ByRef counters shared across the features of one output file.
        ''' </summary>
        Public Overloads Shared Function Write_ToCSVFile(ByRef locCSVWriter As System.IO.StreamWriter,
                                                         TELRILIN_DefaultParams As oAllDefaults_TELRILIN,
                                                         VWCA As VW_CA, ByRef iTG As Integer, ByRef iMST As Integer,
                                                         CSVSettings As oCSVSettings, Optional sMSTLine As String = Nothing) As Boolean
            ' only for VWGs in VW_PH is imlemented yet
            Write_ToCSVFile = Nothing
            Dim ss As String
            Dim iss As Integer
            Dim MST As String


            Try
                ' strip PMG_CA, to TELRILIN_CA
                ' but keep LE as original, for LE there are 2 different variants
                ss = VWCA.MP.Substring(2, 2)
                iss = VWCA.CSVFeature.MST.ParamPairs.Count
                ' LE need the standard part parameter; it is counted only when the pairs lack it,
                ' as only then it is appended below.
                If ss = "LE" AndAlso VWCA.CSVFeature.MST.ParamPairs.Find_ByParamPairName("TELRILIN_STANDARDPART") Is Nothing Then iss += 1

                ' The count is the strategy name plus one name and value per pair, e.g. iMST 5
                ' with three pairs gives "MST,MST5,7,TELRILIN_CA". For LE the extra pair counted is the
                ' TELRILIN_STANDARDPART pair added below.
                MST = "MST," + "MST" + iMST.ToString + "," + CStr(2 * iss + 1) + ",TELRILIN_" + ss
                For Each pPair As oParamPair In VWCA.CSVFeature.MST.ParamPairs
                    ' Each pair adds its name and trimmed value in list order.
                    MST += "," + pPair.ParamName + "," + pPair.ParamValue.Trim()
                Next


                ' LE need the Standardpart parameter in a second version standardpart
                ' standardpart is not central handled
                If ss = "LE" Then
                    ' Checks the whole line built so far, so the empty-valued STANDARDPART pair is
                    ' appended only when no pair already names it. This matches the extra count
                    ' added above.
                    If MST.Contains("TELRILIN_STANDARDPART") = False Then
                        MST = MST + ",TELRILIN_STANDARDPART,"
                    End If
                End If

                ' Increments after the line is built, so this feature uses the incoming number and
                ' the next feature gets the following one.
                iMST += 1

                ' The MST line built here is passed on, together with the shared iTG counter.
                ClsVWFeature.Write_ToCSVFile(locCSVWriter, VWCA.Feature, TELRILIN_DefaultParams, iTG, CSVSettings, MST, Nothing)

            Catch ex As Exception
                MessageBox.Show(ex.Message, "VW_CA Write_ToCSVFile(1)", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

        End Function

        ''' <summary>
        ''' Convenience overload that creates default parameters with IsT1WrittenToTheCSVFile set to
        ''' True, then delegates without an MST line.
        ''' </summary>
        Public Overloads Shared Function Write_ToCSVFile(ByRef locCSVWriter As System.IO.StreamWriter, VWCA As VW_CA, ByRef iTG As Integer, ByRef iMST As Integer, ByVal CSVSettings As oCSVSettings) As Boolean
            Write_ToCSVFile = Nothing

            Try
                Dim TELRILIN_DefaultParams As oAllDefaults_TELRILIN = New oAllDefaults_TELRILIN
                TELRILIN_DefaultParams.IsT1WrittenToTheCSVFile = True
                Write_ToCSVFile(locCSVWriter, TELRILIN_DefaultParams, VWCA, iTG, iMST, CSVSettings, Nothing)
            Catch ex As Exception
                MessageBox.Show(ex.Message, "VW_CA - Write_ToCSVFile()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

        End Function


#End Region


#End Region

    End Class

#End Region

End Namespace
