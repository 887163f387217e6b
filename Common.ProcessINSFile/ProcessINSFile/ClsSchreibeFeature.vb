' Writes commands into a PCDLRN command collection, using the feature data of the base class or
' the caller's parameters. Each public function takes the command after which to write, returns
' Nothing when that command is Nothing, inserts its block, and returns a command for the caller to
' continue from, so calls can be chained. The three line writers build a definition group holding
' a nominal element, two nominal points and a direction command that links the points by ID, and
' mark the group start for no output. The plane and feature writers add one command, in most cases
' framed by an ENDE command with hit points between, and can skip writing when a command of the
' same ID and type already exists. Any exception is shown in a warning box titled with class and
' function, and the result assigned so far is returned.
Imports Common.BasisKlassen
Imports System.Math
Imports System.Globalization
Imports Common.PCDWrapper
Imports PCDLRN
Imports Common.CommonEnumerations
Imports Common.Math.WAI
Imports Common.Math.WPF
Imports Common.Math.ClsMath
Imports System.Windows.Controls
Imports Common.ProcessIPDFile
Namespace ProcessINSFile
#Region "Schreiben von autoFeatures-Daten"
  ''' <summary>
  ''' Serializable writer that declares no fields of its own; four of its writers read their data
  ''' through CSVFeature from ClsSchreibeBaseClass, the others work only from their parameters.
  ''' </summary>
  <Serializable()>
  Public Class ClsSchreibeFeature
    Inherits ClsSchreibeBaseClass

    ''' <summary>
    ''' Passes no feature to the base constructor, so writers that read CSVFeature depend on
    ''' whatever the base class then provides.
    ''' </summary>
    Public Sub New()
      MyBase.New()
    End Sub
    ''' <summary>
    ''' Hands the feature to the base class, where CSVFeature supplies the IDs, feature type,
    ''' dimensions and point data the writers read.
    ''' </summary>
    Public Sub New(_CSVFeature As ClsCSVFeature)
      MyBase.New(_CSVFeature)
    End Sub

#Region "Schreiben eines SK-Features mit Line"
    ''' <summary>
    ''' Explizites WERTZUWEISEN von Line; der Callerparameter Proto-Linine bleibt unberührt => kann das immer die Feature-Line sein
    ''' </summary>
    Public Function WriteNominalFeatureWithLineInFeatureDirection(cmd As PCDLRN.Command, _line As Line) As PCDLRN.Command
      ' oResult starts as cmd so that a failure after the null check still hands back the caller's
      ' command.
      Dim oResult As PCDLRN.Command = cmd
      Dim strFnName As String = String.Format(CultureInfo.CurrentCulture, "Class {0} - {1}()", "ClsSchreibeFeature", "WriteNominalFeatureWithLineInFeatureDirection")
      Try
        If cmd Is Nothing Then
          oResult = Nothing
          Return oResult
        End If
        ' cmd is only used to reach its parent collection; unlike the other two line writers, this
        ' function does not set the insertion point from cmd before adding.
        Dim cmds As Commands = cmd.Parent
        Dim uid As New ClsUID
        Dim uid1 As New ClsUID
        Dim cmdDefinitionStart As PCDLRN.Command
        Dim cmdInsPoint As PCDLRN.Command
        Dim cmdDefinitionEnde As PCDLRN.Command
        ' Start and end markers are added first and remembered by UID, so they can be found again
        ' after the commands between them have been added.
        cmdDefinitionStart = cmds.Add(OBTYPE.DEFINITION_START, True)
        uid = New ClsUID(cmdDefinitionStart)
        cmdDefinitionEnde = cmds.Add(OBTYPE.DEFINITION_END, True)
        uid1 = New ClsUID(cmdDefinitionEnde)

        ' The group takes its name from the feature label, not from the DEFINITION_ prefix used by
        ' WriteLineInFeatureDirection.
        cmdDefinitionStart.ID = CSVFeature.FeatureLabel.Group_Definition
        ' Moves behind the start marker so the following Add calls fill the group between start
        ' and end markers.
        cmd = uid.FindCommandAndPositionCursorBehindIt
        cmdInsPoint = cmds.Add(OBTYPE.NORMFEAT, True)
        'here the prev command is tagged as markable
        cmdInsPoint.Marked = True
        ' For a feature ID of "B12" this gives "NOMINAL_FEATURE_B12".
        cmdInsPoint.ID = String.Format("NOMINAL_FEATURE_{0}", CSVFeature.ID)
        Dim pFeature As PCDLRN.FeatCmd = cmdInsPoint.FeatureCommand

        ' Position and direction of the line are written as nominal data in the measuring
        ' coordinate system, before any type-dependent values.
        pFeature.PutData(_line.Point.ToPCDPointData, FDATA_TYPES.POINT_XYZ, FDATA_DATASET.POINT_NOM, FDATA_COORDSYS.COORDSYS_MESS)
        pFeature.PutData(_line.Vector.ToPCDPointData, FDATA_TYPES.VECTOR_IJK, FDATA_DATASET.POINT_NOM, FDATA_COORDSYS.COORDSYS_MESS)
        ' Modeabhängig Kosinunsvektor oder Werte eintragen
        Select Case CSVFeature.PCDFeatureFeatureType
          ' Only the diameter is written; dVar1 travels as the X component of a point with Y and Z
          ' zero because PutData here takes point data.
          Case OBTYPE.VORZIRKEL
            ' ProtoDurchmesser vorhanden - Rest wird systemgerechnet
            pFeature.PutData(New Point(CSVFeature.dVar1, 0, 0).ToPCDPointData, FDATA_TYPES.FDT_DIA, FDATA_DATASET.POINT_NOM, FDATA_COORDSYS.COORDSYS_MESS)
            pFeature.Evaluate(EVALUATION_TYPES.REEVAL_TYPE)
            cmdInsPoint.SetToggleString(4, ENUM_FIELD_TYPES.FELD_TOGGLE_NOM_BESTIMMUNG, 0)
          Case OBTYPE.PUNKT_SLOT, OBTYPE.PUNKT_STEG
            ' ProtoKosinusVektor vorhanden - Rest wird systemgerechnet
            pFeature.PutData(CSVFeature.MathAttibutesMTA.FeatureOrientVektorCAD.ToPCDPointData, FDATA_TYPES.VECTOR_KOSINUSVEKTOR_IJK, FDATA_DATASET.POINT_NOM, FDATA_COORDSYS.COORDSYS_MESS)
            ' dVar1 is the diameter and dVar2 the length, each packed into X: dVar1 = 8 and dVar2
            ' = 20 become (8,0,0) and (20,0,0).
            Dim ptDia As New Point(CSVFeature.dVar1, 0, 0)
            Dim ptLength As New Point(CSVFeature.dVar2, 0, 0)
            pFeature.PutData(ptDia.ToPCDPointData, FDATA_TYPES.FDT_DIA, FDATA_DATASET.POINT_NOM, FDATA_COORDSYS.COORDSYS_MESS)
            pFeature.PutData(ptLength.ToPCDPointData, FDATA_TYPES.FDT_LENGTH, FDATA_DATASET.POINT_NOM, FDATA_COORDSYS.COORDSYS_MESS)
            pFeature.Evaluate(EVALUATION_TYPES.REEVAL_TYPE)

            ' The nested Select picks the NOM_BESTIMMUNG value per type: 7 for PUNKT_SLOT, 8 for
            ' PUNKT_STEG, while VORZIRKEL uses 4 and any type matched by no Case keeps the value
            ' the command already had.
            Select Case CSVFeature.PCDFeatureFeatureType
              Case OBTYPE.PUNKT_SLOT
                cmdInsPoint.SetToggleString(7, ENUM_FIELD_TYPES.FELD_TOGGLE_NOM_BESTIMMUNG, 0)
              Case OBTYPE.PUNKT_STEG
                cmdInsPoint.SetToggleString(8, ENUM_FIELD_TYPES.FELD_TOGGLE_NOM_BESTIMMUNG, 0)
            End Select
        End Select
        ' These two toggles are set for every feature type, including types matched by no Case
        ' above.
        cmdInsPoint.SetToggleString(1, ENUM_FIELD_TYPES.FELD_TOGGLE_SIMULTAN, 0)
        cmdInsPoint.SetToggleString(1, ENUM_FIELD_TYPES.FELD_TOGGLE_NOMTOL, 0)

        ' Compute and ReDraw come last, after all data and toggles of the element are in place.
        cmdInsPoint.Compute()
        cmdInsPoint.ReDraw()

        'here the prev command is tagged as markable
        cmdInsPoint = cmds.Add(OBTYPE.NORMFEAT, True)
        cmdInsPoint.Marked = True
        ' Both point IDs are built once and reused as the direction command's references, e.g.
        ' "CENTER_B12" and "CENTER100_B12".
        Dim CenterID As String = "CENTER_" & CSVFeature.ID
        Dim CenterID100 As String = "CENTER100_" & CSVFeature.ID
        cmdInsPoint.ID = CenterID

        pFeature = cmdInsPoint.FeatureCommand

        ' The centre point repeats the line's point and vector and uses NOM_BESTIMMUNG 1 whatever
        ' the feature type.
        pFeature.PutData(_line.Point.ToPCDPointData, FDATA_TYPES.POINT_XYZ, FDATA_DATASET.POINT_NOM, FDATA_COORDSYS.COORDSYS_MESS)
        pFeature.PutData(_line.Vector.ToPCDPointData, FDATA_TYPES.VECTOR_IJK, FDATA_DATASET.POINT_NOM, FDATA_COORDSYS.COORDSYS_MESS)
        pFeature.Evaluate(EVALUATION_TYPES.REEVAL_TYPE)
        cmdInsPoint.SetToggleString(1, ENUM_FIELD_TYPES.FELD_TOGGLE_NOM_BESTIMMUNG, 0)
        cmdInsPoint.SetToggleString(1, ENUM_FIELD_TYPES.FELD_TOGGLE_SIMULTAN, 0)
        cmdInsPoint.SetToggleString(1, ENUM_FIELD_TYPES.FELD_TOGGLE_NOMTOL, 0)
        cmdInsPoint.Compute()
        cmdInsPoint.ReDraw()

        ' With a unit vector the second point lies 100 units along the line: point (10,20,30) and
        ' vector (0,0,1) give (10,20,130); a longer vector scales the distance.
        Dim pt As Point = _line.Point + _line.Vector * 100.0 ' Solllochrichtungspfeillänge

        cmdInsPoint = cmds.Add(OBTYPE.NORMFEAT, True)
        cmdInsPoint.Marked = True
        cmdInsPoint.ID = CenterID100
        pFeature = cmdInsPoint.FeatureCommand
        pFeature.PutData(pt.ToPCDPointData, FDATA_TYPES.POINT_XYZ, FDATA_DATASET.POINT_NOM, FDATA_COORDSYS.COORDSYS_MESS)
        ' The second point keeps the same vector, so both points share one direction.
        pFeature.PutData(_line.Vector.ToPCDPointData, FDATA_TYPES.VECTOR_IJK, FDATA_DATASET.POINT_NOM, FDATA_COORDSYS.COORDSYS_MESS)
        pFeature.Evaluate(EVALUATION_TYPES.REEVAL_TYPE)
        cmdInsPoint.SetToggleString(1, ENUM_FIELD_TYPES.FELD_TOGGLE_NOM_BESTIMMUNG, 0)
        cmdInsPoint.SetToggleString(1, ENUM_FIELD_TYPES.FELD_TOGGLE_SIMULTAN, 0)
        cmdInsPoint.SetToggleString(1, ENUM_FIELD_TYPES.FELD_TOGGLE_NOMTOL, 0)
        cmdInsPoint.Compute()
        cmdInsPoint.ReDraw()

        '---------Solllochrichtung-----
        cmdInsPoint = cmds.Add(OBTYPE.SOLLRICHTUNG, True)
        ' The direction command names its two points by ID as references 1 and 2, so both must
        ' already exist under these IDs when it is evaluated.
        cmdInsPoint.Marked = True
        cmdInsPoint.ID = "Solllochrichtung_" & CSVFeature.ID
        cmdInsPoint.PutText(CenterID, ENUM_FIELD_TYPES.FELD_ZUGEHOERIG, 1)
        cmdInsPoint.PutText(CenterID100, ENUM_FIELD_TYPES.FELD_ZUGEHOERIG, 2)
        cmdInsPoint.SetToggleString(1, ENUM_FIELD_TYPES.FELD_TOGGLE_NOMTOL, 0)
        cmdInsPoint.SetToggleString(2, ENUM_FIELD_TYPES.FELD_TOGGLE_SIMULTANFUNK, 0)
        cmdInsPoint.SetToggleString(2, ENUM_FIELD_TYPES.FELD_TOGGLE_EXTRA_PFEIL, 0)
        cmdInsPoint.SetToggleString(1, ENUM_FIELD_TYPES.FELD_TOGGLE_ABSTANDSPFEIL, 0)
        cmdInsPoint.SetToggleString(1, ENUM_FIELD_TYPES.FELD_TOGGLE_TEXT_AUF_V1, 0)
        ' The tolerance factor goes in as the text "3" together with the manual-factor toggle, and
        ' the arrow length as the text "0"; both are strings passed through PutText.
        cmdInsPoint.PutText("3", ENUM_FIELD_TYPES.FELD_TOLFAKTORTEXT, 0)
        cmdInsPoint.SetToggleString(1, ENUM_FIELD_TYPES.FELD_TOGGLE_TOLFAK_MANUELL, 0)
        cmdInsPoint.PutText("0", ENUM_FIELD_TYPES.FELD_PFEILLAENGE, 0)

        ' Unlike the points, this command is evaluated and redrawn without Compute.
        pFeature = cmdInsPoint.FeatureCommand
        pFeature.Evaluate(EVALUATION_TYPES.REEVAL_TYPE)
        cmdInsPoint.ReDraw()

        ' The start marker is found again by its UID and gets NO_OUTPUT 1.
        cmd = uid.FindCommandAndPositionCursorBehindIt
        cmd.SetToggleString(1, ENUM_FIELD_TYPES.FELD_TOGGLE_NO_OUTPUT, 0)

        ' Returns the command behind the end marker so the caller continues after the group; when
        ' it is not found, oResult stays cmd.
        cmd = uid1.FindCommandAndPositionCursorBehindIt
        If Not cmd Is Nothing Then
          oResult = cmd
        End If

      Catch ex As Exception
        ' Commands added before a failure remain in the program, and the input command is returned
        ' because oResult is only changed at the end.
        System.Windows.MessageBox.Show(ex.Message, strFnName, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Warning)
      End Try
      Return oResult
    End Function
#End Region

#Region "Schreiben eines Line- oder OrientierungsVektor-Features"
    ''' <summary>
    ''' Writes the same group as WriteNominalFeatureWithLineInFeatureDirection, but places it right
    ''' after the feature's _SK command, names it DEFINITION_&lt;ID&gt; and prefers the command
    ''' above the feature's _EK command as result.
    ''' </summary>
    Public Function WriteLineInFeatureDirection(cmd As PCDLRN.Command, _line As Line) As PCDLRN.Command
      Dim oResult As PCDLRN.Command = cmd
      Dim strFnName As String = String.Format(CultureInfo.CurrentCulture, "Class {0} - {1}()", "ClsSchreibeFeature", "WriteLineInFeatureDirection")
      Try
        If cmd Is Nothing Then
          oResult = Nothing
          Return oResult
        End If
        Dim cmds As Commands = cmd.Parent
        Dim uid As New ClsUID(cmd)
        ' The insertion point is first set after cmd, then moved after the _SK command once that
        ' one is found.
        cmds.InsertionPointAfter(cmd)

        Dim uidDEF As New ClsUID
        Dim uidGR As New ClsUID

        '[F] ACHTUNG: SK muß als SK angesteuert werden, dann wird er auch richtig gespeichert - 03.07.2012
        Dim cmdSK As PCDLRN.Command = cmds.Item(CSVFeature.ID & "_SK")
        ' Without a command named "<ID>_SK", e.g. "B12_SK", the function returns cmd and adds
        ' nothing.
        If cmdSK Is Nothing Then
          oResult = cmd
          Return oResult
        End If
        cmdSK.Prev()
        ' The group goes directly after the _SK command, not after cmd.
        cmds.InsertionPointAfter(cmdSK)

        Dim cmdDefinitionStart As PCDLRN.Command
        Dim cmdInsPoint As PCDLRN.Command
        Dim cmdDefinitionEnde As PCDLRN.Command
        cmdDefinitionStart = cmds.Add(OBTYPE.DEFINITION_START, True)
        uidDEF = New ClsUID(cmdDefinitionStart)
        cmdDefinitionEnde = cmds.Add(OBTYPE.DEFINITION_END, True)
        uidGR = New ClsUID(cmdDefinitionEnde)

        ' For feature ID "B12" the start marker becomes "DEFINITION_B12".
        cmdDefinitionStart.ID = "DEFINITION_" & CSVFeature.ID
        cmd = uidDEF.FindCommandAndPositionCursorBehindIt
        cmdInsPoint = cmds.Add(OBTYPE.NORMFEAT, True)
        'here the prev command is tagged as markable
        cmdInsPoint.Marked = True
        cmdInsPoint.ID = String.Format("NOMINAL_FEATURE_{0}", CSVFeature.ID)
        Dim pFeature As PCDLRN.FeatCmd = cmdInsPoint.FeatureCommand

        pFeature.PutData(_line.Point.ToPCDPointData, FDATA_TYPES.POINT_XYZ, FDATA_DATASET.POINT_NOM, FDATA_COORDSYS.COORDSYS_MESS)
        pFeature.PutData(_line.Vector.ToPCDPointData, FDATA_TYPES.VECTOR_IJK, FDATA_DATASET.POINT_NOM, FDATA_COORDSYS.COORDSYS_MESS)
        ' Modeabhängig Kosinunsvektor oder Werte eintragen
        Select Case CSVFeature.PCDFeatureFeatureType
          ' Same diameter packing as in the first writer: dVar1 becomes the X of a point, Y and Z
          ' zero.
          Case OBTYPE.VORZIRKEL
            ' ProtoDurchmesser vorhanden - Rest wird systemgerechnet
            pFeature.PutData(New Point(CSVFeature.dVar1, 0, 0).ToPCDPointData, FDATA_TYPES.FDT_DIA, FDATA_DATASET.POINT_NOM, FDATA_COORDSYS.COORDSYS_MESS)
            pFeature.Evaluate(EVALUATION_TYPES.REEVAL_TYPE)
            cmdInsPoint.SetToggleString(4, ENUM_FIELD_TYPES.FELD_TOGGLE_NOM_BESTIMMUNG, 0)
          ' PUNKT_SLOT and PUNKT_STEG both get diameter, length and a type-specific toggle in this
          ' method.
          Case OBTYPE.PUNKT_SLOT, OBTYPE.PUNKT_STEG
            ' ProtoKosinusVektor vorhanden - Rest wird systemgerechnet
            pFeature.PutData(CSVFeature.MathAttibutesMTA.FeatureOrientVektorCAD.ToPCDPointData, FDATA_TYPES.VECTOR_KOSINUSVEKTOR_IJK, FDATA_DATASET.POINT_NOM, FDATA_COORDSYS.COORDSYS_MESS)
            Dim ptDia As New Point(CSVFeature.dVar1, 0, 0)
            Dim ptLength As New Point(CSVFeature.dVar2, 0, 0)
            pFeature.PutData(ptDia.ToPCDPointData, FDATA_TYPES.FDT_DIA, FDATA_DATASET.POINT_NOM, FDATA_COORDSYS.COORDSYS_MESS)
            pFeature.PutData(ptLength.ToPCDPointData, FDATA_TYPES.FDT_LENGTH, FDATA_DATASET.POINT_NOM, FDATA_COORDSYS.COORDSYS_MESS)
            pFeature.Evaluate(EVALUATION_TYPES.REEVAL_TYPE)
            Select Case CSVFeature.PCDFeatureFeatureType
              Case OBTYPE.PUNKT_SLOT
                cmdInsPoint.SetToggleString(7, ENUM_FIELD_TYPES.FELD_TOGGLE_NOM_BESTIMMUNG, 0)
              Case OBTYPE.PUNKT_STEG
                cmdInsPoint.SetToggleString(8, ENUM_FIELD_TYPES.FELD_TOGGLE_NOM_BESTIMMUNG, 0)
            End Select
        End Select
        ' Set for every feature type, also for types matched by no Case.
        cmdInsPoint.SetToggleString(1, ENUM_FIELD_TYPES.FELD_TOGGLE_SIMULTAN, 0)
        cmdInsPoint.SetToggleString(1, ENUM_FIELD_TYPES.FELD_TOGGLE_NOMTOL, 0)

        cmdInsPoint.Compute()
        cmdInsPoint.ReDraw()

        ' Feature Punkt anlegen
        'here the prev command is tagged as markable
        cmdInsPoint = cmds.Add(OBTYPE.NORMFEAT, True)
        cmdInsPoint.Marked = True
        Dim CenterID As String = "CENTER_" & CSVFeature.ID
        Dim CenterID100 As String = "CENTER100_" & CSVFeature.ID
        ' Point IDs follow the same CENTER_ and CENTER100_ pattern as in the first writer, so the
        ' direction command below can name them.
        cmdInsPoint.ID = CenterID

        pFeature = cmdInsPoint.FeatureCommand

        pFeature.PutData(_line.Point.ToPCDPointData, FDATA_TYPES.POINT_XYZ, FDATA_DATASET.POINT_NOM, FDATA_COORDSYS.COORDSYS_MESS)
        pFeature.PutData(_line.Vector.ToPCDPointData, FDATA_TYPES.VECTOR_IJK, FDATA_DATASET.POINT_NOM, FDATA_COORDSYS.COORDSYS_MESS)
        pFeature.Evaluate(EVALUATION_TYPES.REEVAL_TYPE)
        cmdInsPoint.SetToggleString(1, ENUM_FIELD_TYPES.FELD_TOGGLE_NOM_BESTIMMUNG, 0)
        cmdInsPoint.SetToggleString(1, ENUM_FIELD_TYPES.FELD_TOGGLE_SIMULTAN, 0)
        cmdInsPoint.SetToggleString(1, ENUM_FIELD_TYPES.FELD_TOGGLE_NOMTOL, 0)
        cmdInsPoint.Compute()
        cmdInsPoint.ReDraw()

        ' With a unit vector this is 100 units along the line from its point; the vector length
        ' scales that distance.
        Dim pt As Point = _line.Point + _line.Vector * 100.0 ' Solllochrichtungspfeillänge

        cmdInsPoint = cmds.Add(OBTYPE.NORMFEAT, True)
        cmdInsPoint.Marked = True
        cmdInsPoint.ID = CenterID100
        pFeature = cmdInsPoint.FeatureCommand
        pFeature.PutData(pt.ToPCDPointData, FDATA_TYPES.POINT_XYZ, FDATA_DATASET.POINT_NOM, FDATA_COORDSYS.COORDSYS_MESS)
        pFeature.PutData(_line.Vector.ToPCDPointData, FDATA_TYPES.VECTOR_IJK, FDATA_DATASET.POINT_NOM, FDATA_COORDSYS.COORDSYS_MESS)
        pFeature.Evaluate(EVALUATION_TYPES.REEVAL_TYPE)
        cmdInsPoint.SetToggleString(1, ENUM_FIELD_TYPES.FELD_TOGGLE_NOM_BESTIMMUNG, 0)
        cmdInsPoint.SetToggleString(1, ENUM_FIELD_TYPES.FELD_TOGGLE_SIMULTAN, 0)
        cmdInsPoint.SetToggleString(1, ENUM_FIELD_TYPES.FELD_TOGGLE_NOMTOL, 0)
        cmdInsPoint.Compute()
        cmdInsPoint.ReDraw()

        '---------Solllochrichtung-----
        cmdInsPoint = cmds.Add(OBTYPE.SOLLRICHTUNG, True)
        cmdInsPoint.Marked = True
        ' e.g. "Solllochrichtung_B12"; references 1 and 2 are the two points just written.
        cmdInsPoint.ID = "Solllochrichtung_" & CSVFeature.ID
        cmdInsPoint.PutText(CenterID, ENUM_FIELD_TYPES.FELD_ZUGEHOERIG, 1)
        cmdInsPoint.PutText(CenterID100, ENUM_FIELD_TYPES.FELD_ZUGEHOERIG, 2)
        cmdInsPoint.SetToggleString(1, ENUM_FIELD_TYPES.FELD_TOGGLE_NOMTOL, 0)
        cmdInsPoint.SetToggleString(2, ENUM_FIELD_TYPES.FELD_TOGGLE_SIMULTANFUNK, 0)
        cmdInsPoint.SetToggleString(2, ENUM_FIELD_TYPES.FELD_TOGGLE_EXTRA_PFEIL, 0)
        cmdInsPoint.SetToggleString(1, ENUM_FIELD_TYPES.FELD_TOGGLE_ABSTANDSPFEIL, 0)
        cmdInsPoint.SetToggleString(1, ENUM_FIELD_TYPES.FELD_TOGGLE_TEXT_AUF_V1, 0)
        cmdInsPoint.PutText("3", ENUM_FIELD_TYPES.FELD_TOLFAKTORTEXT, 0)
        cmdInsPoint.SetToggleString(1, ENUM_FIELD_TYPES.FELD_TOGGLE_TOLFAK_MANUELL, 0)
        cmdInsPoint.PutText("0", ENUM_FIELD_TYPES.FELD_PFEILLAENGE, 0)

        pFeature = cmdInsPoint.FeatureCommand
        pFeature.Evaluate(EVALUATION_TYPES.REEVAL_TYPE)
        cmdInsPoint.ReDraw()

        ' The start marker gets NO_OUTPUT 1, as in the other line writers.
        cmd = uidDEF.FindCommandAndPositionCursorBehindIt
        cmd.SetToggleString(1, ENUM_FIELD_TYPES.FELD_TOGGLE_NO_OUTPUT, 0)

        ' Intermediate result behind the end marker; the _EK lookup below replaces it when it
        ' yields a command.
        cmd = uidGR.FindCommandAndPositionCursorBehindIt
        If Not cmd Is Nothing Then
          oResult = cmd
        End If

        'Search for next _EK then search previous (above)
        cmd = (New ClsUID(cmds.Item(CSVFeature.ID & "_EK"))).FindCommandAndPositionCursorAboveIt
        ' The command above "<ID>_EK" wins as result; if that lookup ends in an exception, the
        ' warning box appears but oResult already holds the result behind the end marker.
        If Not cmd Is Nothing _
        Then oResult = cmd

      Catch ex As Exception
        ' Commands added before a failure stay in the program; the result is whatever oResult held
        ' at that moment.
        System.Windows.MessageBox.Show(ex.Message, strFnName, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Warning)
      End Try
      Return oResult
    End Function
#End Region

#Region "Schreiben einer Line zwischen zwei Punkten"
    '##########################################################################################################################
    '############################   write Line between two points  ########################################################################
    ''' <summary>
    '''  Einsetzen zweieinastatt 2Punkte inklusive Linerichtungen (CR4)
    ''' </summary>
    Public Function WriteLineBetweenTwoPoints(cmd As PCDLRN.Command, _VP1 As VectorPoint, _VP2 As VectorPoint) As PCDLRN.Command
      Dim oResult As PCDLRN.Command = cmd
      Dim strFnName As String = String.Format(CultureInfo.CurrentCulture, "Class {0} - {1}()", "ClsSchreibeFeature", "WriteLineBetweenTwoPoints")
      Try
        If cmd Is Nothing Then
          oResult = Nothing
          Return oResult
        End If
        Dim cmds As Commands = cmd.Parent
        Dim uid As New ClsUID(cmd)
        ' The group follows cmd directly, since the insertion point is set after it before the
        ' markers are added.
        cmds.InsertionPointAfter(cmd)

        Dim uidDef As New ClsUID
        Dim uidGroupEnd As New ClsUID

        Dim cmdDefinitionStart As PCDLRN.Command
        Dim cmdDefinitionEnde As PCDLRN.Command
        Dim cmdInsPoint As PCDLRN.Command
        cmdDefinitionStart = cmds.Add(OBTYPE.DEFINITION_START, True)
        uidDef = New ClsUID(cmdDefinitionStart)
        cmdDefinitionEnde = cmds.Add(OBTYPE.DEFINITION_END, True)
        uidGroupEnd = New ClsUID(cmdDefinitionEnde)

        ' All IDs in this writer are fixed strings, not taken from CSVFeature, so each call writes
        ' DEFINITION_P1_P2, P1, P2 and LINE_P1_P2 again.
        cmdDefinitionStart.ID = "DEFINITION_P1_P2"
        cmd = uidDef.FindCommandAndPositionCursorBehindIt


        cmdInsPoint = cmds.Add(OBTYPE.NORMFEAT, True)
        cmdInsPoint.Marked = True
        Dim ID As String = "P1"
        Dim ID2 As String = "P2"
        cmdInsPoint.ID = ID


        Dim pFeature As PCDLRN.FeatCmd = cmdInsPoint.FeatureCommand

        ' P1 takes the first vector point's position and vector; P2 below does the same with the
        ' second.
        pFeature.PutData(_VP1.Point.ToPCDPointData, FDATA_TYPES.POINT_XYZ, FDATA_DATASET.POINT_NOM, FDATA_COORDSYS.COORDSYS_MESS)
        pFeature.PutData(_VP1.Vector.ToPCDPointData, FDATA_TYPES.VECTOR_IJK, FDATA_DATASET.POINT_NOM, FDATA_COORDSYS.COORDSYS_MESS)
        pFeature.Evaluate(EVALUATION_TYPES.REEVAL_TYPE)
        cmdInsPoint.SetToggleString(1, ENUM_FIELD_TYPES.FELD_TOGGLE_NOM_BESTIMMUNG, 0)
        cmdInsPoint.SetToggleString(1, ENUM_FIELD_TYPES.FELD_TOGGLE_SIMULTAN, 0)
        cmdInsPoint.SetToggleString(1, ENUM_FIELD_TYPES.FELD_TOGGLE_NOMTOL, 0)
        cmdInsPoint.Compute()
        cmdInsPoint.ReDraw()

        Dim cmdInsPoint1 As PCDLRN.Command
        ' The second point uses its own variables, and its ID matches the second reference of the
        ' line command.
        cmdInsPoint1 = cmds.Add(OBTYPE.NORMFEAT, True)
        cmdInsPoint1.Marked = True
        cmdInsPoint1.ID = ID2
        Dim pFeature1 As PCDLRN.FeatCmd = cmdInsPoint1.FeatureCommand

        pFeature1.PutData(_VP2.Point.ToPCDPointData, FDATA_TYPES.POINT_XYZ, FDATA_DATASET.POINT_NOM, FDATA_COORDSYS.COORDSYS_MESS)
        pFeature1.PutData(_VP2.Vector.ToPCDPointData, FDATA_TYPES.VECTOR_IJK, FDATA_DATASET.POINT_NOM, FDATA_COORDSYS.COORDSYS_MESS)
        pFeature1.Evaluate(EVALUATION_TYPES.REEVAL_TYPE)
        cmdInsPoint1.SetToggleString(1, ENUM_FIELD_TYPES.FELD_TOGGLE_NOM_BESTIMMUNG, 0)
        cmdInsPoint1.SetToggleString(1, ENUM_FIELD_TYPES.FELD_TOGGLE_SIMULTAN, 0)
        cmdInsPoint1.SetToggleString(1, ENUM_FIELD_TYPES.FELD_TOGGLE_NOMTOL, 0)
        cmdInsPoint1.Compute()
        cmdInsPoint1.ReDraw()


        '---------Solllochrichtung-----
        Dim cmdLine As PCDLRN.Command = cmds.Add(OBTYPE.SOLLRICHTUNG, True)
        ' The line command references P1 as element 1 and P2 as element 2, with the same toggles
        ' and texts as the direction commands of the other writers.
        cmdLine.Marked = True
        cmdLine.ID = "LINE_P1_P2"
        cmdLine.PutText(ID, ENUM_FIELD_TYPES.FELD_ZUGEHOERIG, 1)
        cmdLine.PutText(ID2, ENUM_FIELD_TYPES.FELD_ZUGEHOERIG, 2)
        cmdLine.SetToggleString(1, ENUM_FIELD_TYPES.FELD_TOGGLE_NOMTOL, 0)
        cmdLine.SetToggleString(2, ENUM_FIELD_TYPES.FELD_TOGGLE_SIMULTANFUNK, 0)
        cmdLine.SetToggleString(2, ENUM_FIELD_TYPES.FELD_TOGGLE_EXTRA_PFEIL, 0)
        cmdLine.SetToggleString(1, ENUM_FIELD_TYPES.FELD_TOGGLE_ABSTANDSPFEIL, 0)
        cmdLine.SetToggleString(1, ENUM_FIELD_TYPES.FELD_TOGGLE_TEXT_AUF_V1, 0)
        cmdLine.PutText("3", ENUM_FIELD_TYPES.FELD_TOLFAKTORTEXT, 0)
        cmdLine.SetToggleString(1, ENUM_FIELD_TYPES.FELD_TOGGLE_TOLFAK_MANUELL, 0)
        cmdLine.PutText("0", ENUM_FIELD_TYPES.FELD_PFEILLAENGE, 0)
        Dim fFeature As PCDLRN.FeatCmd = cmdLine.FeatureCommand
        fFeature.Evaluate(EVALUATION_TYPES.REEVAL_TYPE)
        cmdLine.ReDraw()

        ' The start marker is set to no output; the result is then taken from behind the end
        ' marker.
        cmd = uidDef.FindCommandAndPositionCursorBehindIt
        cmd.SetToggleString(1, ENUM_FIELD_TYPES.FELD_TOGGLE_NO_OUTPUT, 0)

        cmd = uidGroupEnd.FindCommandAndPositionCursorBehindIt
        If Not cmd Is Nothing Then
          oResult = cmd
        End If

      Catch ex As Exception
        System.Windows.MessageBox.Show(ex.Message, strFnName, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Warning)
      End Try
      Return oResult
    End Function
#End Region

#Region "Schreibt AUTO2-Befehle in das PCD-File"
    ''' <summary>
    ''' schreibt alle AUTO3-Befehle in das PCD-File
    ''' </summary>
    Public Function AutoPlane(cmd As PCDLRN.Command) As PCDLRN.Command
      Dim oResult As PCDLRN.Command = cmd
      Dim strFnName As String = String.Format(CultureInfo.CurrentCulture, "Class {0} - {1}()", "ClsSchreibeFeature", "AutoPlane")
      Try
        If cmd Is Nothing Then
          oResult = Nothing
          Return oResult
        End If
        Dim cmds As Commands = cmd.Parent
        ' Skips writing and returns cmd when a command named CSVFeature.ID exists and is AUTO3; a
        ' command of that name with another type does not stop a second one being added.
        Dim cmdExist As Command = cmds.Item(CSVFeature.ID)
        If Not cmdExist Is Nothing Then
          If cmdExist.Type = OBTYPE.AUTO3 Then
            oResult = cmd
            Return oResult
          End If
        End If

        Dim uid As New ClsUID(cmd)
        cmds.InsertionPointAfter(cmd)

        ' An AUTO3 command named after the feature gets MATHEBENE toggle 3, then its vector and
        ' point as nominal data.
        Dim cmdAuto2 As PCDLRN.Command = cmds.Add(OBTYPE.AUTO3, True)
        cmdAuto2.Marked = True
        cmdAuto2.ID = CSVFeature.ID
        cmdAuto2.SetToggleString(3, ENUM_FIELD_TYPES.FELD_TOGGLE_MATHEBENE, 0)
        Dim pFeature As PCDLRN.FeatCmd = cmdAuto2.FeatureCommand
        pFeature.PutData(CSVFeature.Vector.ToPCDPointData, FDATA_TYPES.VECTOR_IJK, FDATA_DATASET.POINT_NOM, FDATA_COORDSYS.COORDSYS_MESS)
        pFeature.PutData(CSVFeature.Point.ToPCDPointData, FDATA_TYPES.POINT_XYZ, FDATA_DATASET.POINT_NOM, FDATA_COORDSYS.COORDSYS_MESS)
        ' Defaults are written only when IPDDefaults is set; otherwise the command keeps what it
        ' had after Add.
        If Not CSVFeature.IPDDefaults Is Nothing Then
          CSVFeature.IPDDefaults.DefAutoPlane.Write_Defaults(cmdAuto2)
        End If
        cmdAuto2.ReDraw()
        ' Returns the new command itself, so a chained call inserts directly after it.
        oResult = cmdAuto2
      Catch ex As Exception
        System.Windows.MessageBox.Show(ex.Message, strFnName, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Warning)
      End Try
      Return oResult

    End Function
    ''' <summary>
    ''' schreibt alle MEASPLANE-Befehle in das PCD-File
    ''' </summary>
    Public Function MeasPlane(cmd As PCDLRN.Command, _Hits As List(Of VectorPoint), Optional _ID As String = Nothing) As PCDLRN.Command
      Dim oResult As PCDLRN.Command = cmd
      Dim strFnName As String = String.Format(CultureInfo.CurrentCulture, "Class {0} - {1}()", "ClsSchreibeFeature", "MeasPlane")
      Try
        If cmd Is Nothing Then
          oResult = Nothing
          Return oResult
        End If
        Dim cmds As Commands = cmd.Parent
        ' The check uses CSVFeature.ID; cmd comes back unchanged when a MESSEBENE command with
        ' that ID exists.
        Dim cmdExist As Command = cmds.Item(CSVFeature.ID)
        If Not cmdExist Is Nothing Then
          If cmdExist.Type = OBTYPE.MESSEBENE Then
            oResult = cmd
            Return oResult
          End If
        End If

        Dim Uid_Cmd As ClsUID
        Uid_Cmd = New ClsUID(cmd)
        cmds.InsertionPointAfter(cmd)
        Dim CW1 As New ClsCommandWrapper
        Dim CW2 As ClsCommandWrapper
        ' The frame is built first: the plane command, then an ENDE command, both wrapped so each
        ' can be found again by its UID.
        Dim cmdAuto2 As PCDLRN.Command = cmds.Add(OBTYPE.MESSEBENE, True)
        CW1 = New ClsCommandWrapper(cmdAuto2, Nothing)

        CW1.Marked = True
        ' Without _ID the command keeps whatever ID it has after Add.
        If _ID IsNot Nothing Then CW1.ID = _ID
        cmdAuto2 = cmds.Add(OBTYPE.ENDE, True)
        CW2 = New ClsCommandWrapper(cmdAuto2, Nothing)
        ' Moves behind the plane command so the hit points land between it and ENDE.
        CW1.Uid.FindCommandAndPositionCursorBehindIt()
        ' The hit count goes in as text at index 1, e.g. five hits give "5"; an empty list writes
        ' "0" and no points, and a Nothing list throws here, leaving the plane and ENDE commands
        ' in place.
        CW1.PutText(_Hits.Count.ToString, ENUM_FIELD_TYPES.FELD_TEXT, 1)

        ' Each hit becomes a PUNKT command with nominal vector and point, added in list order
        ' after the previous one.
        For Each Hit As VectorPoint In _Hits
          Dim i As Integer = _Hits.IndexOf(Hit) + 1
          Dim currPt As Point = Hit.Point
          Dim currVek As Vektor3 = Hit.Vector
          cmdAuto2 = cmds.Add(OBTYPE.PUNKT, True)
          Dim CW2M As New ClsCommandWrapper(cmdAuto2, Nothing)
          CW2M.WFeature.PutVector(FVECTOR_TYPES.VECTOR_IJK, FDATA_DATASET.POINT_NOM, currVek.I, currVek.J, currVek.K)
          CW2M.WFeature.PutPoint(FPOINT_TYPES.POINT_XYZ, FDATA_DATASET.POINT_NOM, currPt.X, currPt.Y, currPt.Z)
          CW2M.ReDraw()
        Next

        ' ReDraw follows only when Evaluate reports True.
        If CW1.WFeature.Evaluate(EVALUATION_TYPES.REEVAL_TYPE) Then CW1.ReDraw()

        ' The result is the command behind ENDE, so the next writer continues after the whole
        ' block.
        oResult = CW2.Uid.FindCommandAndPositionCursorBehindIt()
      Catch ex As Exception
        System.Windows.MessageBox.Show(ex.Message, strFnName, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Warning)
      End Try
      Return oResult

    End Function
    ''' <summary>
    ''' schreibt alle normalen MEASFEATURE-Befehle in das PCD-File
    ''' </summary>
    Public Function MeasFeature(cmd As PCDLRN.Command, _OBTYPE As PCDLRN.OBTYPE, _Hits As List(Of VectorPoint), Optional _ID As String = Nothing) As PCDLRN.Command
      Dim oResult As PCDLRN.Command = cmd
      Dim strFnName As String = String.Format(CultureInfo.CurrentCulture, "Class {0} - {1}()", "ClsSchreibeFeature", "MeasFeature")
      Try
        If cmd Is Nothing Then
          oResult = Nothing
          Return oResult
        End If
        Dim cmds As Commands = cmd.Parent
        ' The existence check runs only for a non-empty _ID and must match the given _OBTYPE; with
        ' no _ID a new command is always added.
        If (Not _ID Is Nothing) AndAlso (Not String.IsNullOrEmpty(_ID)) Then
          Dim cmdExist As Command = cmds.Item(_ID)
          If Not cmdExist Is Nothing Then
            If cmdExist.Type = _OBTYPE Then
              oResult = cmd
              Return oResult
            End If
          End If
        End If


        Dim Uid_Cmd As ClsUID
        Uid_Cmd = New ClsUID(cmd)
        cmds.InsertionPointAfter(cmd)
        Dim CW1 As New ClsCommandWrapper

        Dim CW2 As ClsCommandWrapper
        ' Same frame as MeasPlane, but the command type comes from the caller.
        Dim cmdAuto2 As PCDLRN.Command = cmds.Add(_OBTYPE, True)
        CW1 = New ClsCommandWrapper(cmdAuto2, Nothing)

        CW1.Marked = True
        If _ID IsNot Nothing Then CW1.ID = _ID
        cmdAuto2 = cmds.Add(OBTYPE.ENDE, True)
        CW2 = New ClsCommandWrapper(cmdAuto2, Nothing)
        CW1.Uid.FindCommandAndPositionCursorBehindIt()
        ' Count is written before the hits are added; five hits give "5", an empty list gives "0"
        ' and no PUNKT commands.
        CW1.PutText(_Hits.Count.ToString, ENUM_FIELD_TYPES.FELD_TEXT, 1)

        For Each Hit As VectorPoint In _Hits
          Dim i As Integer = _Hits.IndexOf(Hit) + 1
          Dim currPt As Point = Hit.Point
          Dim currVek As Vektor3 = Hit.Vector
          cmdAuto2 = cmds.Add(OBTYPE.PUNKT, True)
          Dim CW2M As New ClsCommandWrapper(cmdAuto2, Nothing)
          CW2M.WFeature.PutVector(FVECTOR_TYPES.VECTOR_IJK, FDATA_DATASET.POINT_NOM, currVek.I, currVek.J, currVek.K)
          CW2M.WFeature.PutPoint(FPOINT_TYPES.POINT_XYZ, FDATA_DATASET.POINT_NOM, currPt.X, currPt.Y, currPt.Z)
          CW2M.ReDraw()
        Next

        If CW1.WFeature.Evaluate(EVALUATION_TYPES.REEVAL_TYPE) Then CW1.ReDraw()

        ' The result is the command behind ENDE, after all hit points.
        oResult = CW2.Uid.FindCommandAndPositionCursorBehindIt()
      Catch ex As Exception
        System.Windows.MessageBox.Show(ex.Message, strFnName, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Warning)
      End Try
      Return oResult

    End Function
    ''' <summary>
    ''' schreibt alle normalen const-FEATURE-Befehle in das PCD-File
    ''' </summary>
    Public Function ConstFeature(cmd As PCDLRN.Command, _OBTYPE As PCDLRN.OBTYPE, _ReferencedFeatures As List(Of String), Optional _ID As String = Nothing) As PCDLRN.Command
      Dim oResult As PCDLRN.Command = cmd
      Dim strFnName As String = String.Format(CultureInfo.CurrentCulture, "Class {0} - {1}()", "ClsSchreibeFeature", "ConstFeature")
      Try
        If cmd Is Nothing Then
          oResult = Nothing
          Return oResult
        End If
        Dim cmds As Commands = cmd.Parent
        ' As in MeasFeature, the check needs a non-empty _ID and a matching type to skip writing.
        If (Not _ID Is Nothing) AndAlso (Not String.IsNullOrEmpty(_ID)) Then
          Dim cmdExist As Command = cmds.Item(_ID)
          If Not cmdExist Is Nothing Then
            If cmdExist.Type = _OBTYPE Then
              oResult = cmd
              Return oResult
            End If
          End If
        End If


        Dim Uid_Cmd As ClsUID
        Uid_Cmd = New ClsUID(cmd)
        cmds.InsertionPointAfter(cmd)
        Dim CW1 As New ClsCommandWrapper

        ' No ENDE command is added; this feature gets references to other features instead of hit
        ' points.
        Dim cmdAuto2 As PCDLRN.Command = cmds.Add(_OBTYPE, True)
        CW1 = New ClsCommandWrapper(cmdAuto2, Nothing)

        CW1.Marked = True
        If _ID IsNot Nothing Then CW1.ID = _ID
        ' Positions the cursor behind the new command before its references and toggles are
        ' written.
        CW1.Uid.FindCommandAndPositionCursorBehindIt()

        ' Each ID goes into FELD_ZUGEHOERIG at its 1-based list position, e.g. {"P1","P2"} puts P1
        ' at 1 and P2 at 2; IndexOf returns the first match, so a repeated ID writes to the same
        ' index again.
        For Each strID As String In _ReferencedFeatures
          cmdAuto2.PutText(strID, ENUM_FIELD_TYPES.FELD_ZUGEHOERIG, _ReferencedFeatures.IndexOf(strID) + 1)
        Next


        ' Toggles are set after the references; ReDraw then follows only a successful Evaluate.
        cmdAuto2.SetToggleString(2, ENUM_FIELD_TYPES.FELD_TOGGLE_NOMBESTIMMUNG, 0)
        cmdAuto2.SetToggleString(2, ENUM_FIELD_TYPES.FELD_TOGGLE_EXTRA_PFEIL, 0)
        If CW1.WFeature.Evaluate(EVALUATION_TYPES.REEVAL_TYPE) Then cmdAuto2.ReDraw()
        ' The result is the command behind the new feature, since it has no ENDE command.
        oResult = CW1.Uid.FindCommandAndPositionCursorBehindIt()
      Catch ex As Exception
        System.Windows.MessageBox.Show(ex.Message, strFnName, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Warning)
      End Try
      Return oResult

    End Function


#End Region


  End Class

#End Region

End Namespace
