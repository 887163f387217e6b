' Collects the probe hits of one ClsCSVFeature as a list and turns them into PCDLRN program
' commands: single vector points, a measured plane or circle built from the hits, a best-fit
' constructed line, or a group of generic points and lines. The constructors set the shared state
' (CSVFeature, sHitsId and, for the first one, Plane and Center) that the writing methods read
' later, so Plane and Center are only usable on lists built by that constructor. The writers
' mostly follow one pattern: set the insertion point, add a command, remember it through a ClsUID,
' add the hit commands behind it, then go back to the remembered command to fill in nominal data
' and evaluate it. Most methods catch every exception, show it in a message box and return their
' default value. Two cached relay commands let a view write the hits into a group or delete that
' group, enabled according to whether a command with the ID sHitsId exists.
Imports System.Globalization
Imports System.Windows

Imports PCDLRN
Imports Common.Math
Imports Common.Math.SOLLETIX
Imports Common.Math.SOLLETIX.Functions
Imports Common.Math.SOLLETIX.Structures
Imports Common.PCDWrapper
Imports Common.Helper
Imports Common.Helper.nPoint
Imports Common.Helper.nVektor3
Imports Common.Helper.nPCDPointData
Imports Common.Helper.nVektorConverter
Imports Common.SerializableCommentClasses
Imports Common.SerializableCommentClasses.Extensions
Imports Common.Localization
Imports Common.Localization.CSVConverterView
Imports Common.Localization.CSVConverterView.ViewModel
Imports Common.ProcessINSFile.ProcessINSFile
Imports Point = Common.Math.SOLLETIX.Point
Imports Vektor3 = Common.Math.SOLLETIX.Vektor3


Namespace VWLochmessung
''' <summary>
''' List order is the hit order used when numbering hit IDs and when
''' SchreibeLineAlignmentOrientation reads hits by fixed position.
''' </summary>
Public Class clsVWHits

    Inherits List(Of clsVWHit) : Implements ICloneable
#Region "Constructors"
    Sub New()
    End Sub

    ''' <summary>
    ''' To be used for circels
    ''' </summary>
    ''' <param name="_CSVFeature"></param>
    ''' <param name="_Plane"></param>
    ''' <param name="_sHitsID"></param>
    ''' <remarks></remarks>
    Sub New(ByVal _CSVFeature As ClsCSVFeature, ByVal _Plane As Plane, ByVal _sHitsID As String)
        Dim sFuncName As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "clsVWHits", "Sub New()")
        Try
            ' Any exception here, for example from a Nothing feature, leaves the remaining
            ' properties unset and only shows a message box; the object is still created.
            CSVFeature = _CSVFeature
            Plane = _Plane
            sHitsId = _sHitsID
            ' Center is where the feature's CAD axis, the line through FeatureCenterCAD along
            ' FeatureVektorCAD, pierces the given plane; it is the nominal centre later written by
            ' SchreibeMeasPlane and SchreibeMeasCircke.
            Dim Pt As SOLLETIX.Point = CSVFeature.MathAttibutesMTA.FeatureCenterCAD
            Dim Vek3 As SOLLETIX.Vektor3 = CSVFeature.MathAttibutesMTA.FeatureVektorCAD
            Dim Line As New SOLLETIX.Line(Pt, Vek3)
            Center = Line.Intersect(Plane)
        Catch ex As Exception
            MessageBox.Show(ex.Message, sFuncName, MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' Takes over existing hits and appends a 1-based position to each hit's ID, so two hits both
    ''' with ID "P" become "P_1" and "P_2". Plane and Center are not set by this constructor.
    ''' </summary>
    Sub New(ByVal _VWHitList As List(Of clsVWHit), ByVal _CSVFeature As ClsCSVFeature, ByVal _sHitsID As String)
        Dim sFuncName As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "clsVWHits", "Sub New(1)")
        Try
            CSVFeature = _CSVFeature
            sHitsId = _sHitsID
            For Each VWHit As clsVWHit In _VWHitList
                ' IndexOf returns the first matching position, so a hit that occurs twice in the
                ' list is numbered by its first occurrence both times.
                Dim i As Int32 = _VWHitList.IndexOf(VWHit) + 1
                VWHit.ID = VWHit.ID & "_" & i
                Add(VWHit)
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, sFuncName, MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
    End Sub
#End Region 'Constructors

#Region "Properties"
    Public Property CSVFeature As ClsCSVFeature
    Public Property Plane As Plane
    Public Property sHitsId As String
    ''' <summary>
    ''' Returns Nothing when the application resource "AppLocalize" is missing or is not a
    ''' ViewModel.Localize, because of TryCast.
    ''' </summary>
    Public ReadOnly Property Localize() As ViewModel.Localize
        Get
            Localize = TryCast(System.Windows.Application.Current.TryFindResource("AppLocalize"), ViewModel.Localize)
        End Get
    End Property

    ''' <summary>
    ''' Projects the hit IDs in list order; a new list is built on each read, so changing it does
    ''' not affect the hits.
    ''' </summary>
    Public ReadOnly Property HitsList() As List(Of String)
        Get
            Return (From X As clsVWHit In Me
                    Select X.ID).ToList
        End Get
    End Property
    Public Property Center As Point

    ''' <summary>
    ''' Reads through Plane, so it throws a NullReferenceException on lists built without a plane,
    ''' such as those from the second constructor or from Clone.
    ''' </summary>
    Public ReadOnly Property Vektor As Vektor3
        Get
            Vektor = Plane.Vector
        End Get
    End Property

    ''' <summary>
    ''' Arithmetic mean of the hits' VP points: for (0,0,0) and (2,4,6) it is (1,2,3). With no hits
    ''' every sum is 0 and 0/0 gives NaN for each coordinate instead of an exception.
    ''' </summary>
    Public ReadOnly Property Mittelpunkt As Point
        Get
            Mittelpunkt = Nothing
            Dim sFuncName As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "clsVWHits", "Mittelpunkt")
            Try
                Dim x As Double
                Dim y As Double
                Dim z As Double
                For Each VWHitVP As clsVWHit In Me
                    x += VWHitVP.VP.Point.X
                    y += VWHitVP.VP.Point.Y
                    z += VWHitVP.VP.Point.Z
                Next
                x = x / Count
                y = y / Count
                z = z / Count
                Mittelpunkt = New Point(x, y, z)
            Catch ex As Exception
                MessageBox.Show(ex.Message, sFuncName, MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try
            Return Mittelpunkt
        End Get
    End Property
#End Region 'Properties

#Region "Functions"
    ''' <summary>
    ''' Returns the index of the hit whose projection onto LineInSolllochRichtungCAD lies farthest
    ''' from the feature's FeatureCenterCAD, i.e. the hit reaching furthest along the nominal hole
    ''' axis; the centre used is the one read inside the method. Returns -1 for an empty list, when
    ''' every distance is 0, or on an exception.
    ''' </summary>
    Function FindPointWithMaxDistanceToCenter(ByVal _Center As Point) As Int32
        FindPointWithMaxDistanceToCenter = -1
        Dim sFuncName As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "clsVWHits", "FindPointWithMaxDistanceToCenter")
        Try
            Dim Center As SOLLETIX.Point = CSVFeature.MathAttibutesMTA.FeatureCenterCAD
            Dim maxDist As Double = 0
            Dim iIndex As Integer = -1

            For Each VWHit As clsVWHit In Me
                Dim dist As Double = (VWHit.Point.ProjectToLine(CSVFeature.MathAttibutesMTA.LineInSolllochRichtungCAD) - Center).Lenght
                ' The strict comparison keeps the first hit on a tie: distances 3, 5, 5 give index
                ' 1.
                If dist > maxDist Then
                    maxDist = dist
                    iIndex = IndexOf(VWHit)
                End If
            Next

            FindPointWithMaxDistanceToCenter = iIndex
        Catch ex As Exception
            MessageBox.Show(ex.Message, sFuncName, MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
    End Function

    ''' <summary>
    ''' Always returns True; no hit is examined.
    ''' </summary>
    Public Function VerifyPlaneHitsDirection() As Boolean
        VerifyPlaneHitsDirection = Nothing
        Dim sFuncName As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "clsVWHits", "VerifyPlaneHitsDirection")
        VerifyPlaneHitsDirection = True
    End Function

    ''' <summary>
    ''' Builds a new list from clones of these hits, each moved back against its vector by twice the
    ''' feature thickness and then intersected with the CAD model of the program owning
    ''' CSVFeature.Cmds. A hit whose intersection returns Nothing is dropped, so the result can be
    ''' shorter than this list; on an exception the hits collected so far are returned.
    ''' </summary>
    Public Function PierceFlippedHitsOnCAD(_VWLochmessungs As ClsVWLochMessung, ByVal sHitsID As String) As clsVWHits
        Dim HitsOnCAD As New clsVWHits
        Dim sFuncName As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "clsVWHits", "PierceFlippedHitsOnCAD")
        Try
            HitsOnCAD.sHitsId = sHitsID
            HitsOnCAD.CSVFeature = CSVFeature
            For Each H As clsVWHit In Me
                Dim HNew As clsVWHit = H.Clone
                ' IDs keep the position in this list, so gaps appear when hits are dropped: if the
                ' second of three hits misses, the IDs are sHitsID_1 and sHitsID_3.
                Dim i As Int32 = IndexOf(H) + 1
                Dim sHitID As String = "{0}_{1}".Frmt(sHitsID, i)
                ' Example: with dThick 1.5 and vector (0,0,1), a point at z = 10 moves to z = 7
                ' before the CAD intersection.
                HNew.Point = HNew.Point - (2 * CSVFeature.dThick * HNew.Vector)
                Dim VWHitNew As clsVWHit = HNew.CADIntersectLine(CSVFeature.Cmds.Parent.CadModel, sHitID)
                If VWHitNew IsNot Nothing Then HitsOnCAD.Add(VWHitNew)
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, sFuncName, MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
        PierceFlippedHitsOnCAD = HitsOnCAD
    End Function

    ''' <summary>
    ''' Writes every hit as a vector point starting behind Cmd and returns the command as it was
    ''' passed in; a Nothing Cmd is reported in the message box and returned unchanged.
    ''' </summary>
    Public Function SchreibeHitsAlsVektorpunkt(ByRef Cmd As PCDLRN.Command) As PCDLRN.Command
        SchreibeHitsAlsVektorpunkt = Cmd
        Dim sFuncName As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "clsVWHits", "SchreibeHitsAlsVektorpunkt")
        Try
            If Cmd Is Nothing Then Throw New Exception("cmd Is Nothing")
            Cmd.Parent.InsertionPointAfter(Cmd)
            For Each VWHit As clsVWHit In Me
                VWHit.SchreibeVectorpunkt(Cmd)
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, sFuncName, MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
    End Function

    ''' <summary>
    ''' Needs at least four hits: the first two are written and joined into a constructed best-fit
    ''' line with ID sID, then the third and fourth are written. With fewer hits Item throws an
    ''' out-of-range exception, which is shown and yields False.
    ''' </summary>
    Public Function SchreibeLineAlignmentOrientation(sID As String) As Boolean
        SchreibeLineAlignmentOrientation = False
        Dim sFuncName As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "clsVWHits", "SchreibeLineAlignmentOrientation")
        Try
            If CSVFeature.Cmds Is Nothing Then
                SchreibeLineAlignmentOrientation = False
                Exit Function
            End If

            Dim Cmd As Command = CSVFeature.Cmds.CurrentCommand
            Item(0).SchreibeVectorpunkt(Cmd)
            Item(1).SchreibeVectorpunkt(Cmd)
            ' Schreibe_CONST_BF_LINE takes Cmd by reference and replaces it with the new line
            ' command, so hits three and four are written relative to that line command.
            Schreibe_CONST_BF_LINE(Cmd, sID, {Item(0).ID, Item(1).ID})

            Item(2).SchreibeVectorpunkt(Cmd)
            Item(3).SchreibeVectorpunkt(Cmd)
            SchreibeLineAlignmentOrientation = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, sFuncName, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
    End Function

    ''' <summary>
    ''' Erzeugt eine Ebene in Richtung des Sollwerkzeugs in Honrichtung
    ''' </summary>
    ''' <param name="cmd"></param>
    ''' <param name="InPoint"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function EbeneInSollLochrichtung(ByRef cmd As PCDLRN.Command, Optional InPoint As SOLLETIX.Point = Nothing) As String
        ' Adds a plane through the feature point, or through InPoint when given, with the
        ' feature's UnflippedVector as normal, both converted to coordinates local to cmd, and
        ' returns its ID. The ID is derived from the feature ID, so a later call finds the
        ' existing plane and returns its ID without adding anything.
        EbeneInSollLochrichtung = String.Empty
        Try
            If cmd Is Nothing Then
                EbeneInSollLochrichtung = String.Empty : Exit Function
            End If
            Dim Cmds As PCDLRN.Commands = cmd.Parent
            Dim ID As String = "EbeneInSollLochrichtung_{0}".Frmt(CSVFeature.ID)
            ' This early return leaves the caller's cmd untouched; only when the plane is created
            ' is cmd, passed by reference, replaced with the new plane command.
            If Cmds.Item(ID) IsNot Nothing Then
                EbeneInSollLochrichtung = ID : Exit Function
            End If

            Cmds.InsertionPointAfter(cmd)
            Dim Alignment As Command = Cmds.CurrentAlignment.AlignmentCommand
            Dim CADPt As SOLLETIX.Point = CSVFeature.Point.ToLocalCoordinates(cmd)
            Dim CADVector As Vektor3 = CSVFeature.UnflippedVector.ToLocalCoordinates(cmd)
            If InPoint IsNot Nothing Then
                CADPt = InPoint.ToLocalCoordinates(cmd)
            End If

            ' From here on cmd is the new command, and callers see it through ByRef.
            cmd = Cmds.Add(CType(597, OBTYPE), True)
            cmd.Marked = True
            With cmd.FeatureCommand
                ' The vector goes in as data type 1 and the point as data type 0, the same pairing
                ' used for every feature written in this class.
                .PutData(CADVector.ToPCDPointData, CType(1, FDATA_TYPES), CType(100, FDATA_DATASET), CType(13, FDATA_COORDSYS), "")
                .PutData(CADPt.ToPCDPointData, CType(0, FDATA_TYPES), CType(100, FDATA_DATASET), CType(13, FDATA_COORDSYS), "")
                .Evaluate(CType(3, EVALUATION_TYPES))
                .ID = "EbeneInSollLochrichtung_{0}".Frmt(CSVFeature.ID)
            End With

            cmd.SetToggleString(2, CType(63, ENUM_FIELD_TYPES))
            cmd.SetToggleString(1, CType(64, ENUM_FIELD_TYPES))
            cmd.SetToggleString(1, CType(39, ENUM_FIELD_TYPES))
            cmd.ReDraw()

            ' Returns the ID the command actually holds after evaluation.
            EbeneInSollLochrichtung = cmd.ID
        Catch ex As Exception
            Dim sFuncName As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "clsVWHits", "EbeneInSollLochrichtung")
            MessageBox.Show(ex.Message, sFuncName, MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
    End Function
    ''' <summary>
    ''' Same steps as EbeneInSollLochrichtung, but point and normal come from the Plane property and
    ''' the ID prefix differs, so both planes can exist for one feature. Plane must be set, or the
    ''' exception is shown and an empty string returned.
    ''' </summary>
    Public Function EbeneInSollRichtungPlane(ByRef cmd As PCDLRN.Command) As String
        EbeneInSollRichtungPlane = String.Empty
        Try
            If cmd Is Nothing Then
                EbeneInSollRichtungPlane = String.Empty : Exit Function
            End If
            Dim Cmds As PCDLRN.Commands = cmd.Parent
            Dim ID As String = "EbeneInSollRichtungEbene_" & CSVFeature.ID
            If Cmds.Item(ID) IsNot Nothing Then
                EbeneInSollRichtungPlane = ID : Exit Function
            End If

            Cmds.InsertionPointAfter(cmd)
            Dim Alignment As Command = Cmds.CurrentAlignment.AlignmentCommand
            Dim CADPt As SOLLETIX.Point = Plane.Point.ToLocalCoordinates(cmd)
            Dim CADVector As Vektor3 = Plane.Vector.ToLocalCoordinates(cmd)

            cmd = Cmds.Add(CType(597, OBTYPE), True)
            cmd.Marked = True
            With cmd.FeatureCommand
                .PutData(CADVector.ToPCDPointData, CType(1, FDATA_TYPES), CType(100, FDATA_DATASET), CType(13, FDATA_COORDSYS), "")
                .PutData(CADPt.ToPCDPointData, CType(0, FDATA_TYPES), CType(100, FDATA_DATASET), CType(13, FDATA_COORDSYS), "")
                .Evaluate(CType(3, EVALUATION_TYPES))
                .ID = ID
            End With

            cmd.SetToggleString(2, CType(63, ENUM_FIELD_TYPES))
            cmd.SetToggleString(1, CType(64, ENUM_FIELD_TYPES))
            cmd.SetToggleString(1, CType(39, ENUM_FIELD_TYPES))
            cmd.ReDraw()

            EbeneInSollRichtungPlane = cmd.ID
        Catch ex As Exception
            Dim sFuncName As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "clsVWHits", "EbeneInSollRichtungPlane")
            MessageBox.Show(ex.Message, sFuncName, MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
    End Function

    ''' <summary>
    ''' Writes the plane from EbeneInSollRichtungPlane, then a type 207 command followed by a type
    ''' 213 command, and adds every hit as a type 104 point between them. The 207 command then gets
    ''' the Plane normal, Center in the current alignment and the ID sFeatureID, and the cursor is
    ''' left behind the 213 command. Returns False when the feature has no command list or an
    ''' exception occurs.
    ''' </summary>
    Public Function SchreibeMeasPlane(sFeatureID As String) As Boolean
        SchreibeMeasPlane = False
        Dim sFuncName As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "clsVWHits", "SchreibeMeasPlane")
        Try
            If CSVFeature.Cmds Is Nothing Then
                SchreibeMeasPlane = False
                Exit Function
            End If
            Dim cmd As PCDLRN.Command = CSVFeature.Cmds.CurrentCommand
            Dim Cmds As PCDLRN.Commands = cmd.Parent
            Cmds.InsertionPointAfter(cmd)
            ' The returned ID is not used; the call only makes sure the plane exists, and the
            ' reassignment below discards the command it leaves in cmd.
            EbeneInSollRichtungPlane(cmd)

            cmd = Cmds.Add(CType(207, OBTYPE), True)
            Cmds.InsertionPointAfter(cmd)
            cmd.Marked = True
            ' ClsUID keeps a way to find the command again after more commands are inserted;
            ' FindCommandAndPositionCursorBehindIt returns it and moves the insertion point behind
            ' it.
            Dim u0 As New ClsUID(cmd)

            cmd = Cmds.Add(CType(213, OBTYPE), True)
            Cmds.InsertionPointAfter(cmd)
            cmd.Marked = True
            Dim uAfterFeature As New ClsUID(cmd)
            cmd = u0.FindCommandAndPositionCursorBehindIt

            ' Each point is added behind the previous one, so the points keep list order: hit 1
            ' directly after the 207 command, hit 2 after hit 1.
            For Each VWHit As clsVWHit In Me
                Cmds.InsertionPointAfter(cmd)
                cmd = Cmds.Add(CType(104, OBTYPE), True)
                Cmds.InsertionPointAfter(cmd)
                cmd.Marked = True
                With cmd.FeatureCommand
                    .PutData(VWHit.Vector.ToPCDPointData, CType(1, FDATA_TYPES), CType(100, FDATA_DATASET), CType(13, FDATA_COORDSYS), "")
                    .PutData(VWHit.Point.ToPCDPointData, CType(0, FDATA_TYPES), CType(100, FDATA_DATASET), CType(13, FDATA_COORDSYS), "")
                End With
            Next
            cmd = u0.FindCommandAndPositionCursorBehindIt
            cmd.ReDraw()

            With cmd.FeatureCommand
                .PutData(Plane.Vector.ToPCDPointData, CType(1, FDATA_TYPES), CType(100, FDATA_DATASET), CType(13, FDATA_COORDSYS), Cmds.CurrentAlignment.ID)
                ' Center is set only by the first constructor; on other lists it is Nothing, this
                ' step throws, and the method returns False.
                .PutData(Center.ToPCDPointData, CType(0, FDATA_TYPES), CType(100, FDATA_DATASET), CType(13, FDATA_COORDSYS), Cmds.CurrentAlignment.ID)
                .ID = sFeatureID
                cmd.FeatureCommand.Evaluate(CType(3, EVALUATION_TYPES))
            End With
            cmd.ReDraw()

            cmd = uAfterFeature.FindCommandAndPositionCursorBehindIt
            SchreibeMeasPlane = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, sFuncName, MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
    End Function

    ''' <summary>
    ''' Circle counterpart of SchreibeMeasPlane: prehit and retract are raised to their maximum
    ''' values, the hole-direction plane is written or found, a type 202 command and a type 213
    ''' command are added with the hits between them, and the 202 command is filled with dVar1, the
    ''' plane's normal and Center before the program is computed and prehit and retract are
    ''' restored.
    ''' </summary>
    Public Function SchreibeMeasCircke(sFeatureID As String) As Boolean
        SchreibeMeasCircke = False
        Dim sFuncName As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "clsVWHits", "SchreibeMeasCircke")
        ' Tracks whether prehit and retract are currently changed, so the catch block restores
        ' them only after the reset has run and before the normal restore.
        Dim bPrehitReset As Boolean = False
        Try
            If CSVFeature.Cmds Is Nothing Then SchreibeMeasCircke = False : Exit Function
            Dim cmd As PCDLRN.Command = CSVFeature.Cmds.CurrentCommand
            Dim Cmds As PCDLRN.Commands = cmd.Parent

            Cmds.InsertionPointAfter(cmd)

            CSVFeature.Schreibe.PrehitRetract.ResetPrehitAndRetractToMaxValues(cmd)
            bPrehitReset = True

            'Schreibe die Ebene deren VektorLinie der Honrichtung entspricht
            Dim PlaneID As String = EbeneInSollLochrichtung(cmd, Nothing)
            ' The plane's normal is read back from the plane command in CAD coordinates and is
            ' converted below to coordinates local to the circle command.
            Dim oPlaneCmd As Command = Cmds.Item(PlaneID)
            Dim uPlane As New ClsUID(oPlaneCmd)
            Dim vLineVector As Vektor3 = SOLLETIX.Structures.Vektor3.GetVektorInCADCoordinates(oPlaneCmd)

            'Schreibe die Punkte in local coord system
            cmd = Cmds.Add(CType(202, OBTYPE), True)
            Cmds.InsertionPointAfter(cmd)
            cmd.Marked = True
            Dim u0 As New ClsUID(cmd)
            cmd = Cmds.Add(CType(213, OBTYPE), True)
            Cmds.InsertionPointAfter(cmd)
            cmd.Marked = True
            Dim uAfterFeature As New ClsUID(cmd)
            cmd = u0.FindCommandAndPositionCursorBehindIt
            cmd.SetToggleString(1, CType(66, ENUM_FIELD_TYPES))
            ' The plane's ID goes into field type 2 of the circle command, tying the circle to the
            ' plane just written or found.
            cmd.PutText(PlaneID, CType(2, ENUM_FIELD_TYPES))
            cmd.SetToggleString(1, CType(39, ENUM_FIELD_TYPES))
            cmd.SetToggleString(2, CType(40, ENUM_FIELD_TYPES))
            cmd.SetToggleString(1, CType(51, ENUM_FIELD_TYPES))

            'Schreibe Punkte
            For Each VWHit As clsVWHit In Me
                Cmds.InsertionPointAfter(cmd)
                cmd = Cmds.Add(CType(104, OBTYPE), True)
                Cmds.InsertionPointAfter(cmd)
                cmd.Marked = True
                With cmd.FeatureCommand
                    .PutData(VWHit.Vector.ToPCDPointData, CType(1, FDATA_TYPES), CType(100, FDATA_DATASET), CType(13, FDATA_COORDSYS), "")
                    .PutData(VWHit.Point.ToPCDPointData, CType(0, FDATA_TYPES), CType(100, FDATA_DATASET), CType(13, FDATA_COORDSYS), "")
                End With
            Next
            cmd = u0.FindCommandAndPositionCursorBehindIt
            cmd.ReDraw()


            With cmd.FeatureCommand
                ' dVar1 travels as the X component of a point with data type 6; Y and Z are zero.
                .PutData(New Point(CSVFeature.dVar1, 0, 0).ToPCDPointData, CType(6, FDATA_TYPES), CType(100, FDATA_DATASET), CType(13, FDATA_COORDSYS), Cmds.CurrentAlignment.ID)
                .PutData(vLineVector.ToLocalCoordinates(cmd).ToPCDPointData, CType(1, FDATA_TYPES), CType(100, FDATA_DATASET), CType(13, FDATA_COORDSYS), Cmds.CurrentAlignment.ID)
                .PutData(Center.ToLocalCoordinates(cmd).ToPCDPointData, CType(0, FDATA_TYPES), CType(100, FDATA_DATASET), CType(13, FDATA_COORDSYS), Cmds.CurrentAlignment.ID)
                .ID = sFeatureID
            End With

            cmd.SetToggleString(1, CType(66, ENUM_FIELD_TYPES))
            cmd.FeatureCommand.Evaluate(CType(3, EVALUATION_TYPES))
            cmd.ReDraw()

            cmd = uAfterFeature.FindCommandAndPositionCursorBehindIt()

            ' Compute runs before the restore, and the restore is given the command behind the 213
            ' command.
            cmd.Compute()
            bPrehitReset = False
            CSVFeature.Schreibe.PrehitRetract.SetPrehitAndRetractToPreviousValues(cmd)
            SchreibeMeasCircke = True
        Catch ex As Exception
            ' The restore uses the feature's current command because the local cmd may be wherever
            ' the failure left it.
            If bPrehitReset Then CSVFeature.Schreibe.PrehitRetract.SetPrehitAndRetractToPreviousValues(CSVFeature.Cmds.CurrentCommand)
            MessageBox.Show(ex.Message, sFuncName, MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
    End Function

    ''' <summary>
    ''' Adds a type 541 command with sProjPointID in field type 2 and the entries of sRefArr as
    ''' references, evaluates it and returns it. Cmd is passed by reference and ends up on the new
    ''' command; on an exception Nothing is returned, and Cmd may already have been replaced.
    ''' </summary>
    Function Schreibe_CONST_BF_LINE(ByRef Cmd As Command, sProjPointID As String, sRefArr() As String) As Command
        Dim sFuncName As String = "{0} - {1}".Frmt("clsVWHits", "Schreibe_CONST_BF_LINE")
        Schreibe_CONST_BF_LINE = Nothing
        Try
            Dim Cmds As PCDLRN.Commands = Cmd.Parent
            Cmds.InsertionPointAfter(Cmd)
            Cmd = Cmds.Add(CType(541, OBTYPE), True)
            Cmd.PutText(sProjPointID, CType(2, ENUM_FIELD_TYPES))
            Cmd.Marked = True
            ' Reference slots are 1-based while the array is 0-based: for {"A_1","A_2"} slot 1
            ' gets "A_1" and slot 2 gets "A_2"; an empty array writes no references.
            For i As Int32 = 1 To sRefArr.Length
                Cmd.PutText(sRefArr(i - 1), CType(3, ENUM_FIELD_TYPES), i)
            Next
            Cmd.SetToggleString(1, CType(39, ENUM_FIELD_TYPES)) : Cmd.SetToggleString(2, CType(50, ENUM_FIELD_TYPES))
            Cmd.SetToggleString(2, CType(131, ENUM_FIELD_TYPES)) : Cmd.SetToggleString(1, CType(794, ENUM_FIELD_TYPES))
            Cmd.FeatureCommand.Evaluate(CType(3, EVALUATION_TYPES))
            Cmds.InsertionPointAfter(Cmd)
            Cmd.ReDraw()
            Schreibe_CONST_BF_LINE = Cmd
        Catch ex As Exception
            MessageBox.Show(ex.Message, sFuncName, MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
    End Function

    ''' <summary>
    ''' Puts the hits into a new group right after the command whose ID is the feature ID plus
    ''' "_SK", writing a generic point and a generic line for each hit, and returns the command
    ''' behind the group's closing command. Returns Nothing for a Nothing Cmd, a missing "_SK"
    ''' command or any other exception.
    ''' </summary>
    Public Function SchreibeAlleHits(Cmd As PCDLRN.Command) As PCDLRN.Command
        Dim sFuncName As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "ClsVWLochMessung", "SchreibeAlleHits")
        SchreibeAlleHits = Nothing
        Try
            If Cmd Is Nothing Then SchreibeAlleHits = Nothing : Exit Function
            Dim u As New PCDWrapper.ClsUID(Cmd)
            Dim Cmds As PCDLRN.Commands = Cmd.Parent
            Cmds.InsertionPointAfter(Cmd)
            Dim uLastAlignment As New PCDWrapper.ClsUID
            Dim uAfterGroup As New PCDWrapper.ClsUID

            'Gruppe vor dem Kommando Program end erzeugen
            Dim Cmd_Program_End As PCDLRN.Command = Cmds.Item(CSVFeature.ID & "_SK")
            If Cmd_Program_End Is Nothing Then Throw New Exception(CSVFeature.ID & "_SK" & " not found")
            Cmd_Program_End.Prev()
            Cmds.InsertionPointAfter(Cmd_Program_End)
            Dim Cmd_Gruppe As PCDLRN.Command = Cmds.Add(CType(752, OBTYPE), True)
            uLastAlignment = New PCDWrapper.ClsUID(Cmd_Gruppe)
            Dim Cmd_after_Gruppe As PCDLRN.Command = Cmds.Add(CType(753, OBTYPE), True)
            uAfterGroup = New PCDWrapper.ClsUID(Cmd_after_Gruppe)
            ' The group ID joins sHitsId and the feature ID: "Hits" and "L1" give "Hits_L1".
            Cmd_Gruppe.ID = sHitsId & "_" & CSVFeature.ID

            Cmd = uLastAlignment.FindCommandAndPositionCursorBehindIt

            For Each VWHit As clsVWHit In Me
                VWHit.SchreibeGenericPunkt(Cmd)
                VWHit.SchreibeGenericLine(Cmd)
            Next
            ' The group command is looked up again by its ClsUID instead of relying on Cmd after
            ' the loop, before its toggle is set.
            Cmd = uLastAlignment.FindCommandAndPositionCursorBehindIt
            Cmd.SetToggleString(1, CType(136, ENUM_FIELD_TYPES))

            Cmd = uAfterGroup.FindCommandAndPositionCursorBehindIt
            SchreibeAlleHits = Cmd

        Catch ex As Exception
            MessageBox.Show(ex.Message, sFuncName, MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try

    End Function

#End Region 'Functions

#Region "ICloneable Support"

    ''' <summary>
    ''' Clones each hit into a new list; CSVFeature, Plane, sHitsId and Center are not copied, so
    ''' none of them is set on the clone. On an exception Nothing is returned.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Clone = Nothing
        Dim sFunctionName As String = "{0} - {1}".Frmt("clsVWHits", "Clone")
        Try
            Dim HitsClone As clsVWHits = New clsVWHits
            For Each Hit As clsVWHit In Me
                HitsClone.Add(Hit.Clone)
            Next
            Clone = HitsClone
        Catch ex As Exception
            MessageBox.Show(ex.Message, sFunctionName, MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
    End Function
#End Region 'ICloneable Support

#Region "Command_WriteVectorPointsToPCD"

    ''' <summary>
    ''' Created on first read and cached, so every binding gets the same RelayCommand instance.
    ''' </summary>
    Dim _Command_WriteVectorPointsToPCD As nRelayCommand.RelayCommand
    ReadOnly Property Command_WriteVectorPointsToPCD As nRelayCommand.RelayCommand
        Get
            If _Command_WriteVectorPointsToPCD Is Nothing Then
                _Command_WriteVectorPointsToPCD = New nRelayCommand.RelayCommand(
                    Sub(obj)
                        Dim sFunctionName As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "ClsCSVFeature", "Command_WriteVectorPointsToPCD")
                        Try
                            ' This local CSVFeature comes from the command parameter and hides the
                            ' class property inside the lambda.
                            Dim CSVFeature As ClsCSVFeature = TryCast(obj, ClsCSVFeature)
                            If CSVFeature Is Nothing Then Throw New ArgumentNullException("CSVFeature Is Nothing")
                            ' Writes a temporary structure label, moves the cursor above its end
                            ' label, writes a group named with sHitsId there, adds each hit as a
                            ' vector point above the group's end command, and then closes the
                            ' group.
                            CSVFeature.Schreibe.Struktur.TmpStrukturLabel(CSVFeature.Cmds.CurrentCommand)
                            CSVFeature.Schreibe.Struktur.wTmpEndlabelCmd.Uid.FindCommandAndPositionCursorAboveIt()
                            CSVFeature.Schreibe.Gruppe.SchreibeGruppe(CSVFeature.Cmds.CurrentCommand, sHitsId)
                            Dim cmd As Command = CSVFeature.Schreibe.Gruppe.wEndGroup.Uid.FindCommandAndPositionCursorAboveIt
                            For Each W As clsVWHit In Me
                                W.SchreibeVectorpunkt(cmd)
                            Next
                            CSVFeature.Schreibe.Gruppe.wStartGroup.Uid.Group.CloseGroupAndPositionCursonBehindEndGroupCommand()
                            If Debugger.IsAttached Then Debugger.Break()

                        Catch ex As Exception
                            MessageBox.Show(ex.Message, sFunctionName, MessageBoxButton.OK, MessageBoxImage.Warning)
                        End Try
                    End Sub,
                    Function(obj) As Boolean
                        Dim CSVFeature As ClsCSVFeature = TryCast(obj, ClsCSVFeature)
                        ' Enabled only while no command with ID sHitsId exists, which prevents
                        ' writing the hits twice; when obj is not a ClsCSVFeature or has no Cmds
                        ' it reports True, and Execute then fails and shows the error.
                        If CSVFeature IsNot Nothing AndAlso CSVFeature.Cmds IsNot Nothing AndAlso CSVFeature.Cmds.Item(sHitsId) IsNot Nothing Then
                            Return False
                        Else
                            Return True
                        End If
                    End Function)
            End If
            Return _Command_WriteVectorPointsToPCD
        End Get
    End Property

    ''' <summary>
    ''' Removal counterpart, cached the same way.
    ''' </summary>
    Dim _Command_RemoveVectorPointsFromPCD As nRelayCommand.RelayCommand
    ReadOnly Property Command_RemoveVectorPointsFromPCD As nRelayCommand.RelayCommand
        Get
            If _Command_RemoveVectorPointsFromPCD Is Nothing Then
                _Command_RemoveVectorPointsFromPCD = New nRelayCommand.RelayCommand(
                    Sub(obj)
                        Dim sFunctionName As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "ClsCSVFeature", "Command_RemoveVectorPointsFromPCD")
                        Try
                            Dim CSVFeature As ClsCSVFeature = TryCast(obj, ClsCSVFeature)
                            If CSVFeature Is Nothing Then Throw New ArgumentNullException("CSVFeature Is Nothing")
                            ' Finds the command with ID sHitsId and deletes the whole group it
                            ' belongs to through ClsUID.Group.
                            Dim Cmd As Command = CSVFeature.Cmds.Item(sHitsId)
                            Dim u As New ClsUID(Cmd)
                            u.Group.Delete()
                        Catch ex As Exception
                            MessageBox.Show(ex.Message, sFunctionName, MessageBoxButton.OK, MessageBoxImage.Warning)
                        End Try
                    End Sub,
                    Function(obj) As Boolean
                        Dim CSVFeature As ClsCSVFeature = TryCast(obj, ClsCSVFeature)
                        ' For a valid feature this is the exact opposite of the write command's
                        ' test: a command with ID sHitsId must exist.
                        If CSVFeature IsNot Nothing AndAlso CSVFeature.Cmds IsNot Nothing AndAlso CSVFeature.Cmds.Item(sHitsId) IsNot Nothing Then
                            Return True
                        Else
                            Return False
                        End If
                    End Function)
            End If
            Return _Command_RemoveVectorPointsFromPCD
        End Get
    End Property

#End Region 'Command_WriteVectorPointsToPCD
End Class
End Namespace
