' Turns the lines of a NORRALOR CSV export into CSV features and derives measurable circle
' features wherever a deep hole crosses an element seat. Einlesen drives the whole run: it parses
' each data row through Fill_Dictionary, splits the features into seats, deep holes and element
' pins, and intersects each seat cylinder with each deep-hole line, recording the hits on both
' objects. For each seat it then builds circle features at those hits, links pins that lie on the
' seat plane through the module-level pin list, and sorts the seat's circles by angle.
' BereinigeTieflochbohrungICSVFeatures then trims near-duplicate circles at the hole ends, fills
' in computed seats and appends every circle to the main list, which SortCSVFeaturesByTypeAndAngle
' rebuilds from seats and circles alone. Most helpers catch their own errors, show a message box
' and return False or Nothing; only Einlesen and the start/end helper rethrow.
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Globalization
Imports System.Linq
Imports System.Windows


Imports PCDLRN
Imports Common.Math
Imports Common.ProcessINSFile.ProcessINSFile
Imports Common.BasisKlassen.CSVFeatureListExtensions
Imports Common.BasisKlassen.CSVFeatureExtensions


Module NORRALOR_CSV

  ''' <summary>
  ''' Pin list shared between Einlesen, which fills it once the rows are parsed, and
  ''' ZuweisenDesElementstifts, which reads it. It keeps its value across calls, so each new
  ''' Einlesen run replaces the pins from the previous file.
  ''' </summary>
  Dim ElementstiftICSVFeatures As ProcessINSFile.ICSVFeatures = Nothing

  Public Function Einlesen(ByVal FI As System.IO.FileInfo,
                           ByVal al As List(Of String),
                           ByVal sLanguage As String,
                           ByRef AllCSVFeatures As ProcessINSFile.ClsCSVFeatures,
                           Optional ByVal i_AsyncWorker As BackgroundWorker = Nothing) As Boolean

    Dim returnValue As Boolean = False
    Dim sMethodeName As String =
        String.Format(CultureInfo.CurrentCulture,
                      "Module {0} - {1}()",
                      "NORRALOR_CSV",
                      "Einlesen")

    Dim oCSVSettings As ProcessINSFile.oCSVSettings
    Dim SepCh As Char

    Try
      oCSVSettings = AllCSVFeatures.CSVSettings
      SepCh = Nothing


      Dim AllCSVFeaturesLocalize As Localization.CSVConverterView.ViewModel.Localize = AllCSVFeatures.Localize

      ' Progress is reported every iUpdate lines. Above 200 lines this is about one percent of the
      ' file; CInt rounds half to even, so 250 lines gives CInt(2.5) = 2 and 350 lines gives
      ' CInt(3.5) = 4.
      Dim iUpdate As Integer = 1
      Dim oStatusBarInfo As New BasisKlassen.ClsStatusBarInfo
      oStatusBarInfo.Message = String.Format("{0} {1}", AllCSVFeaturesLocalize.Message.Activity_Read, FI.Name)
      oStatusBarInfo.PGBMaximum = al.Count
      oStatusBarInfo.HasAllDefined = True
      oStatusBarInfo.IsIndeterminate = False

      If al.Count > 200 Then
        iUpdate = CInt(al.Count / 100)
      End If

      Dim names() As String = {}

      ' These settings must be present before any row is read; a missing one aborts the import at
      ' once with a message box and a rethrow.
      If oCSVSettings.ProbeFileName Is Nothing Then
        Throw New Exception("ProbeFileName Is Nothing")
      End If

      If oCSVSettings.OffsetArmPoint_T1A0B0 Is Nothing Then
        Throw New Exception("OffsetArmPoint_T1A0B0 Is Nothing")
      End If

      If oCSVSettings.OffsetArmPoint_T2A0B0 Is Nothing Then
        Throw New Exception("OffsetArmPoint_T2A0B0 Is Nothing")
      End If

      ' Plane through the origin whose normal is the T1A0B0 probe offset direction.
      Dim planeT1A0B0 As New Math.WAI.Plane(WAI.Structures.Point3.Origin,
                                            oCSVSettings.OffsetTaster_T1A0B0.ToNormalizedVector)

      ' T2Vector is the T2A0B0 offset with its component along the T1 normal removed, normalized
      ' and then reversed. Every later angle (WinkelZuTipZweiVektor) is measured against it, so it
      ' must be set before any row is parsed.
      oCSVSettings.T2Vector = WAI.Structures.Point3.ProjectPointToPlane(oCSVSettings.OffsetTaster_T2A0B0, planeT1A0B0).ToNormalizedVector.Reverse()

      For iLineNumber As Integer = 0 To al.Count - 1

        ' Every raw line is traced and flushed immediately, so the last traced line shows where a
        ' failing import stopped.
        Trace.WriteLine($"Einlesen_CSVDatei - Line: {iLineNumber} {al(iLineNumber)}")
        Trace.Flush()

        ' Progress is reported only while a worker is attached and still busy; a Nothing worker
        ' keeps the loop silent.
        If Not i_AsyncWorker Is Nothing AndAlso i_AsyncWorker.IsBusy Then
          If iLineNumber Mod iUpdate = 0 Then
            i_AsyncWorker.ReportProgress(iLineNumber, oStatusBarInfo)
          End If
        End If

        ' The separator is chosen once from the header: ';' first, then ','. If neither yields
        ' more than one column, the file is rejected. Blank data lines are skipped and never reach
        ' Fill_Dictionary.
        If iLineNumber = 0 Then
          SepCh = ";"c
          names = al(0).Split(New Char() {SepCh})
          If names.Length = 1 Then
            SepCh = ","c
            names = al(0).Split(New Char() {SepCh})
            If names.Length = 1 Then
              Throw New Exception("The selected CSV File doesn't match with the NORRALOR specifications")
            End If
          End If
        ElseIf Not String.IsNullOrWhiteSpace(al(iLineNumber)) Then

          ' Data lines are split with the separator chosen from the header, so a file that mixes
          ' separators gives misaligned columns.
          Dim ValuesArr() As String = al(iLineNumber).Split(New Char() {SepCh})

          ' Maps header names to this row's values. A Nothing result means Fill_Dictionary hit an
          ' error, for example a row with fewer fields than the header, and the import is aborted.
          Dim oCSVFeature As ClsCSVFeature = Fill_Dictionary(names,
                                                             ValuesArr,
                                                             AllCSVFeatures)

          If oCSVFeature Is Nothing Then Throw New Exception("CSVFeature IsNot Nothing")
          ' Each feature keeps both the header line and its own raw line, so the source row can be
          ' rebuilt later.
          oCSVFeature.CSVInputLines.Add(al(0))
          oCSVFeature.CSVInputLines.Add(al(iLineNumber))
          oCSVFeature.ImportType = ENUM_IMPORT_FROM.NORRALOR_CSV


          '--- When all ok, CSV ist FileMeasurement-Input

          If Not oCSVFeature Is Nothing Then

            oCSVFeature.CSVFullFileName = FI.FullName
            oCSVFeature.CSVFileName = FI.Name

            ' Rows that Read_DataFromDictionary rejects are dropped silently; they never receive
            ' attributes or reach the main list.
            If Not oCSVFeature.Read_DataFromDictionary Then
              Continue For
            End If

            ' Formelementtyp is taken from these attributes, and the three queries below depend on
            ' it, so only rows that reach this line can be classified.
            oCSVFeature.NorralorAttributes = New oNORRALORAttributes(oCSVFeature)
            AllCSVFeatures.AllCSVFeaturesAndOperations.Add(oCSVFeature)
          End If
          '---

        End If

      Next

      ' The main list is split by element type into seats, deep holes and pins. Rows of any other
      ' type take no part in the geometry below.
      Dim ElementsitzICSVFeaturesList As List(Of ICSVFeature) =
          (From ICSVFeatureItem As ICSVFeature In AllCSVFeatures.AllCSVFeaturesAndOperations
          Where ICSVFeatureItem.GetCSVFeature.NorralorAttributes.Formelementtyp = oNORRALORAttributes.ENUM_FORMELEMENTTYP.ELEMENTSITZ_S1H).ToList

      Dim TieflochbohrungICSVFeaturesList As List(Of ICSVFeature) =
        (From ICSVFeatureItem As ICSVFeature In AllCSVFeatures.AllCSVFeaturesAndOperations
         Where ICSVFeatureItem.GetCSVFeature.NorralorAttributes.Formelementtyp = oNORRALORAttributes.ENUM_FORMELEMENTTYP.TIEFLOCHBOHRUNG_S1H).ToList

      Dim ElementstiftICSVFeaturesList As List(Of ICSVFeature) =
        (From ICSVFeatureItem As ICSVFeature In AllCSVFeatures.AllCSVFeaturesAndOperations
         Where ICSVFeatureItem.GetCSVFeature.NorralorAttributes.Formelementtyp = oNORRALORAttributes.ENUM_FORMELEMENTTYP.ELEMENTSTIFT).ToList

      Dim ElementsitzICSVFeatures As New ICSVFeatures(ElementsitzICSVFeaturesList)
      Dim TieflochbohrungICSVFeatures As New ICSVFeatures(TieflochbohrungICSVFeaturesList)
      ' The pin list is stored in the module field rather than passed on, because
      ' ZuweisenDesElementstifts reads it from there.
      ElementstiftICSVFeatures = New ICSVFeatures(ElementstiftICSVFeaturesList)


      For Each oElementsitz As ClsCSVFeature In ElementsitzICSVFeatures

        ' Seat cylinder built from the seat's point, axis vector and its dVar1 and dVar2 values.
        Dim ElementsitzCylinder As New WAI.Cylinder(oElementsitz.Point, oElementsitz.Vector, oElementsitz.dVar1, oElementsitz.dVar2)

        For Each oTieflochbohrung As ClsCSVFeature In TieflochbohrungICSVFeatures

          ' Deep-hole axis as a line from the hole's start point along its vector, with dVar2 as
          ' its length.
          Dim lineTieflochbohrung As New WAI.Line(oTieflochbohrung.Point, oTieflochbohrung.Vector, oTieflochbohrung.dVar2, "")

          ' A Nothing result means this hole does not cross this seat; only non-Nothing lists are
          ' recorded.
          Dim SchnittpunktListeTemp As List(Of WAI.Point) = ElementsitzCylinder.IntersectWithLine(lineTieflochbohrung)

          ' The same point list is stored under the seat ID on the hole and under the hole ID on
          ' the seat. The hole is also added to the seat's collection, which
          ' BerechneMessbareTieflochbohrungen later walks.
          If Not SchnittpunktListeTemp Is Nothing Then

            If oElementsitz.NorralorAttributes.SchnittpunktMitTieflochbohrungCollection Is Nothing Then
              oElementsitz.NorralorAttributes.SchnittpunktMitTieflochbohrungCollection = New ProcessINSFile.ICSVFeatures
            End If

            '------------------------------
            '-- At least 2 Points to compute
            oTieflochbohrung.NorralorAttributes.SchnittpunktListMitElementsitzDictionary.Add(oElementsitz.ID, SchnittpunktListeTemp)
            '------------------------------
            oElementsitz.NorralorAttributes.SchnittpunktListMitTieflochbohrungDictionary.Add(oTieflochbohrung.ID, SchnittpunktListeTemp)
            oElementsitz.NorralorAttributes.SchnittpunktMitTieflochbohrungCollection.Add(oTieflochbohrung)

          End If
        Next

        ' Order matters: circles have to exist before they can be sorted, and every hole has to be
        ' intersected with this seat before the circles are built.
        BerechneMessbareTieflochbohrungen(oElementsitz)
        ZuweisenDesElementstifts(oElementsitz)

        SortMessbareTieflochbohrungenByVector(oElementsitz)

      Next

      ' Runs only after all seats are done, because it relies on every seat having created its
      ' circles and every circle knowing its seat.
      BereinigeTieflochbohrungICSVFeatures(TieflochbohrungICSVFeatures,
                                           AllCSVFeatures)

      ' Must follow the cleanup, since circles enter the main list only there.
      SortCSVFeaturesByTypeAndAngle(AllCSVFeatures)
      returnValue = True

    Catch ex As Exception
      ' Shows the error and then rethrows it, so the caller still has to handle the exception.
      Windows.MessageBox.Show(ex.Message, sMethodeName, MessageBoxButton.OK, MessageBoxImage.Exclamation)
      Throw
    End Try

    Return returnValue

  End Function

  ''' <summary>
  ''' Replaces the main feature list with the seats, in their current order, followed by the
  ''' measurable deep-hole circles in ascending WinkelZuTipZweiVektor order. Every other element
  ''' type, including the original deep holes and pins, is absent from the new list. It returns
  ''' False after a message box on error, leaving the old list in place.
  ''' </summary>
  Public Function SortCSVFeaturesByTypeAndAngle(AllCSVFeatures As ProcessINSFile.ClsCSVFeatures) As Boolean

    Dim returnValue As Boolean = False
    Dim sModuleName As String = String.Empty

    Try

      Dim oAllElements As ICSVFeatures = AllCSVFeatures.AllCSVFeaturesAndOperations

      '-----------------------------
      'Note: Don't change this Query
      Dim oElementsitzListQuery As IEnumerable(Of ICSVFeature) =
          From X As ICSVFeature In oAllElements
          Where X.GetCSVFeature.NorralorAttributes.Formelementtyp = oNORRALORAttributes.ENUM_FORMELEMENTTYP.ELEMENTSITZ_S1H

      Dim oElementsitzList As List(Of ICSVFeature) = oElementsitzListQuery.ToList
      '-----------------------------
      'Note: Don't change this Query
      Dim oMessbareTieflochbohrungList As List(Of ICSVFeature) =
          (From X As ICSVFeature In oAllElements
          Where X.GetCSVFeature.NorralorAttributes.Formelementtyp = oNORRALORAttributes.ENUM_FORMELEMENTTYP.MESSBARE_TIEFLOCHBOHRUNG).ToList

      ' Order By is a stable sort, so circles with equal angles keep their current relative order.
      ' Union also drops any item that appears in both lists.
      Dim oMessbareTieflochbohrungListOrderedByAngleList As List(Of ICSVFeature) =
           (From X As ICSVFeature In oMessbareTieflochbohrungList
           Order By X.GetCSVFeature.NorralorAttributes.WinkelZuTipZweiVektor).ToList

      '----------------------------

      Dim SortedList As List(Of ICSVFeature) = oElementsitzList.Union(oMessbareTieflochbohrungListOrderedByAngleList).ToList

      ' A new collection is assigned instead of reordering the old one in place.
      Dim AllElementsSortedList As New ICSVFeatures(SortedList)

      '-- Überschreiben der bisherig sortierten Liste
      AllCSVFeatures.AllCSVFeaturesAndOperations = AllElementsSortedList

      returnValue = True
    Catch ex As Exception
      sModuleName = String.Format(CultureInfo.CurrentCulture,
                                "Module {0} - {1}()",
                                "NORRALOR_CSV",
                                "SortCSVFeaturesByTypeAndAngle")
      Windows.MessageBox.Show(ex.Message, sModuleName, MessageBoxButton.OK, MessageBoxImage.Exclamation)

    End Try

    Return returnValue

  End Function

  ''' <summary>
  ''' For each deep hole that has measurements, this drops the duplicate circle at the end and the
  ''' start points, then gives every circle that has no seat a computed seat. It then tags all
  ''' remaining circles as measurable deep holes and appends them to the main list. It returns False
  ''' after a message box on any error.
  ''' </summary>
  Public Function BereinigeTieflochbohrungICSVFeatures(ByRef TieflochbohrungICSVFeatures As ICSVFeatures,
                                                       ByRef AllCSVFeatures As ClsCSVFeatures) As Boolean

    Dim returnValue As Boolean = False

    Dim sModuleName As String

    Try

      ' First pass: cleans up duplicates and assigns computed seats per hole.
      For Each _Tieflochbohrung As ClsCSVFeature In TieflochbohrungICSVFeatures
        If Not _Tieflochbohrung.NorralorAttributes.MessungenPerTieflochbohrungCollection Is Nothing Then

          Dim CollectionQuery As ICSVFeatures

          Dim oStartPoint As New WAI.Point
          Dim oEndPoint As New WAI.Point

          ' The end point lies dVar2 along the hole's vector from its start point; for example,
          ' start (0,0,0), vector (0,0,-1) and dVar2 50 give (0,0,-50).
          oEndPoint = _Tieflochbohrung.Point + _Tieflochbohrung.Vector * _Tieflochbohrung.dVar2
          oStartPoint = _Tieflochbohrung.Point

          CollectionQuery = _Tieflochbohrung.NorralorAttributes.MessungenPerTieflochbohrungCollection

          ' The candidates near an endpoint are copied into a new list, so the removal below does
          ' not change a sequence that is still being enumerated.
          Dim KollinearEndPointList As ICSVFeatures =
                  New ICSVFeatures((From CSVFeatureItem1 As ICSVFeature In CollectionQuery
                                    Where (CSVFeatureItem1.GetCSVFeature.Point - oEndPoint).Lenght <= 2.0).ToList)

          Dim KollinearEndPointSingleOrDefault As ICSVFeature

          ' One circle within 2.0 of the endpoint is kept. With exactly two, only the one within
          ' 0.001 of the endpoint is removed. Three or more abort the cleanup with an exception.
          If Not KollinearEndPointList Is Nothing AndAlso KollinearEndPointList.Count > 1 Then
            Select Case KollinearEndPointList.Count
              Case 2
                ' SingleOrDefault throws if both candidates lie within 0.001; the catch below then
                ' ends the whole method with False.
                KollinearEndPointSingleOrDefault = KollinearEndPointList.SingleOrDefault(Function(CSVFeatureItem2 As ICSVFeature) (CSVFeatureItem2.GetCSVFeature.Point - oEndPoint).Lenght <= 0.001)
                If Not KollinearEndPointSingleOrDefault Is Nothing Then
                  _Tieflochbohrung.NorralorAttributes.MessungenPerTieflochbohrungCollection.Remove(KollinearEndPointSingleOrDefault)
                End If
              Case Else
                Throw New Exception("Mehrere messbare Tieflochbohrungen nahe dem Endpunkt wurden gefunden!?")
            End Select
          End If

          ' This query runs after the end-point removal, so it sees the collection as already
          ' cleaned at the end.
          Dim KollinearStartPointList As ICSVFeatures =
                  New ICSVFeatures((From CSVFeatureItem1 As ICSVFeature In CollectionQuery
                                    Where (CSVFeatureItem1.GetCSVFeature.Point - oStartPoint).Lenght <= 2.0).ToList)

          Dim KollinearStartPointSingleOrDefault As ICSVFeature

          ' Same rule at the start point: two near candidates lose the one within 0.001 of the
          ' start, and more than two throw. The message text also names the end point here.
          If Not KollinearStartPointList Is Nothing AndAlso KollinearStartPointList.Count > 1 Then
            Select Case KollinearStartPointList.Count
              Case 2
                KollinearStartPointSingleOrDefault = KollinearStartPointList.SingleOrDefault(Function(CSVFeatureItem2 As ICSVFeature) (CSVFeatureItem2.GetCSVFeature.Point - oStartPoint).Lenght <= 0.001)
                If Not KollinearStartPointSingleOrDefault Is Nothing Then
                  _Tieflochbohrung.NorralorAttributes.MessungenPerTieflochbohrungCollection.Remove(KollinearStartPointSingleOrDefault)
                End If
              Case Else
                Throw New Exception("Mehrere messbare Tieflochbohrungen nahe dem Endpunkt wurden gefunden!?")
            End Select
          End If
          '-----------------------------
          'Note: Don't change this Query
          Dim oElementsitzCorrespondentUnionList As ICSVFeatures =
          New ICSVFeatures(
          (From CSVFeatureItem As ICSVFeature In CollectionQuery
           Where CSVFeatureItem.GetCSVFeature.NorralorAttributes.CorrespondentElementsitz Is Nothing).ToList)
          '-----------------------------
          'Note: Don't change this Query
          Dim oElementsitzCorrespondentList As ICSVFeatures =
          New ICSVFeatures(
          (From CSVFeatureItem As ICSVFeature In CollectionQuery
           Where CSVFeatureItem.GetCSVFeature.NorralorAttributes.CorrespondentElementsitz IsNot Nothing).ToList)

          ' The first circle that already has a seat supplies the template. The clone shares that
          ' seat's NorralorAttributes object rather than getting its own.
          Dim oElementsitzCorrespondent As ClsCSVFeature = Nothing

          If oElementsitzCorrespondentList.Count > 0 Then
            '-- Anpassen des Elementsitzes an den aus dem Kollektiv derzeitig am höchsten stehenen Elementsitz (Beste Annäherung)
            Dim oCSVFeature As ClsCSVFeature = oElementsitzCorrespondentList(0).NorralorAttributes.CorrespondentElementsitz
            oElementsitzCorrespondent = oCSVFeature.Clone
            oElementsitzCorrespondent.NorralorAttributes = oCSVFeature.NorralorAttributes
          End If

          ' If no circle on this hole has a seat, circles without one keep Nothing as
          ' CorrespondentElementsitz.
          If Not oElementsitzCorrespondent Is Nothing Then
            For Each oMessung As ClsCSVFeature In oElementsitzCorrespondentUnionList

              ' Each seatless circle gets its own clone of the template, with its ID suffixed
              ' "_BERECHNET" and Var1 set to "20". Its position comes from the circle and its
              ' orientation from the template.
              Dim oElementsitzComputed As ClsCSVFeature = oElementsitzCorrespondent.Clone
              oElementsitzComputed.IsMarkedForFlipVector = oElementsitzCorrespondent.IsMarkedForFlipVector
              oElementsitzComputed.NorralorAttributes = oElementsitzCorrespondent.NorralorAttributes

              oElementsitzComputed.ID = oElementsitzComputed.ID &
                        "_BERECHNET"

              oElementsitzComputed.Var1 = "20"

              '-------------------------------------
              Dim Computedpoint As WAI.Point = oMessung.Point + oMessung.Vector * 10.0
              ' The computed seat's position is the circle point moved 10 along its vector and
              ' projected onto the template seat plane. For example, a circle at (3,4,15) with
              ' vector (0,0,-1) and a seat plane z = 0 gives (3,4,5), which projects to (3,4,0).
              Dim Plane As New WAI.Plane(oElementsitzCorrespondent.Point, oElementsitzCorrespondent.Vector)
              Dim ProjectedPoint As WAI.Point = Computedpoint.ProjectToPlane(Plane)

              oElementsitzComputed.X = ProjectedPoint.X.ToString
              oElementsitzComputed.Y = ProjectedPoint.Y.ToString
              oElementsitzComputed.Z = ProjectedPoint.Z.ToString
              '-------------------------------------
              oMessung.NorralorAttributes.CorrespondentElementsitz = oElementsitzComputed
            Next
          End If
        End If
      Next

      ' Second pass: runs after every hole is cleaned, so only the circles that survived are
      ' tagged and appended.
      For Each _Tieflochbohrung As ClsCSVFeature In TieflochbohrungICSVFeatures
        If _Tieflochbohrung.NorralorAttributes.MessungenPerTieflochbohrungCollection Is Nothing Then Continue For
        '-- ZUweisen der CorrespondentTieflochMessung bei den Messungen
        For Each _CSVFeature As ICSVFeature In _Tieflochbohrung.NorralorAttributes.MessungenPerTieflochbohrungCollection
          ' Items that are not ClsCSVFeature, or that have no attributes, are skipped and never
          ' reach the main list.
          Dim _Messung = TryCast(_CSVFeature, ClsCSVFeature)
          If _Messung Is Nothing Then Continue For
          If _Messung.NorralorAttributes Is Nothing Then Continue For
          _Messung.NorralorAttributes.CorrespondentTieflochMessung = _Tieflochbohrung
          _Messung.NorralorAttributes.EwiFeatureName = oNORRALORAttributes.ENUM_EWI_FEATURE_NAME.MESSBARETIEFLOCHBOHRUNG
          _Messung.NorralorAttributes.Formelementtyp = oNORRALORAttributes.ENUM_FORMELEMENTTYP.MESSBARE_TIEFLOCHBOHRUNG

          _Messung.CSVFeatureType = "MESSBARE TIEFLOCHBOHRUNG"

          ' The angle is taken from +Z with T2Vector as the reference.
          ' SortCSVFeaturesByTypeAndAngle orders the main list by this value.
          _Messung.NorralorAttributes.WinkelZuTipZweiVektor =
            Math.Winkel.GetWinkelToVector(WAI.Structures.Vektor3.ZPlus,
                                          _Messung.CSVSettings.T2Vector,
                                          _Messung.Vector)

          ' Appends without checking for duplicates. A circle found in the collections of two
          ' holes would be added twice.
          AllCSVFeatures.AllCSVFeaturesAndOperations.Add(_Messung)

        Next
      Next

      returnValue = True
    Catch ex As Exception
      sModuleName = String.Format(CultureInfo.CurrentCulture,
                                "Module {0} - {1}()",
                                "NORRALOR_CSV",
                                "BereinigeTieflochbohrungICSVFeatures")
      Windows.MessageBox.Show(ex.Message, sModuleName, MessageBoxButton.OK, MessageBoxImage.Exclamation)
    End Try

    Return returnValue


  End Function

  ''' <summary>
  ''' Adds two circle features to the hole's measurement collection. The "_START" circle sits at the
  ''' hole's point, facing against the hole vector, at distance 0. The "_END" circle sits dVar2
  ''' further along the vector, keeps the original direction and is at distance dVar2. It returns
  ''' False when the hole has no attributes and rethrows other errors after a message box.
  ''' </summary>
  Private Function BerechneStartUndEndMessungDerTieflochbohrung(ByVal Tieflochbohrung As ClsCSVFeature) As Boolean

    Dim returnValue As Boolean = False

    Dim sModuleName As String

    Try
      If Tieflochbohrung.NorralorAttributes Is Nothing Then
        returnValue = False
        Exit Function
      End If
      '---------------------------------------------
      Dim f As ClsCSVFeature = Tieflochbohrung.Clone
      f.I = f.ConvertToFormattedString(-Tieflochbohrung.dI, 7)
      f.J = f.ConvertToFormattedString(-Tieflochbohrung.dJ, 7)
      f.K = f.ConvertToFormattedString(-Tieflochbohrung.dK, 7)
      f.IUnflipped = f.I
      f.JUnflipped = f.J
      f.KUnflipped = f.K

      ' Both circles are typed as PC-DMIS auto circles with the matching bitmap.
      f.PCDFeatureFeatureType = OBTYPE.AUTO_CIRCLE
      f.PCDFeatureBitmapSourceUri = Resources.GlobalImageSourceUriClass.auto_circle_feature

      f.CSVFeatureName = f.CSVFeatureName &
                       "_START"
      ' Fresh attributes stop the clone from sharing the hole's attribute object and its
      ' dictionaries.
      f.NorralorAttributes = New oNORRALORAttributes
      f.NorralorAttributes.WinkelZuTipZweiVektor =
                    Math.Winkel.GetWinkelToVector(WAI.Structures.Vektor3.ZPlus,
                                                  f.CSVSettings.T2Vector,
                                                  f.Vector)

      f.NorralorAttributes.AbstandZumStartPunkt = 0.0

      If Tieflochbohrung.NorralorAttributes.MessungenPerTieflochbohrungCollection Is Nothing Then Tieflochbohrung.NorralorAttributes.MessungenPerTieflochbohrungCollection = New ICSVFeatures
      Tieflochbohrung.NorralorAttributes.MessungenPerTieflochbohrungCollection.Add(f)

      ' End circle position: f.Point plus dVar2 times the vector. For a point (0,0,0), vector
      ' (0,0,-1) and dVar2 50 this gives (0,0,-50), written with four decimals.
      Dim e As ClsCSVFeature = Tieflochbohrung.Clone
      Dim oStartPoint As WAI.Point = f.Point + (e.dVar2 * e.Vector).ToPoint
      e.X = e.ConvertToFormattedString(oStartPoint.X, 4)
      e.Y = e.ConvertToFormattedString(oStartPoint.Y, 4)
      e.Z = e.ConvertToFormattedString(oStartPoint.Z, 4)

      e.PCDFeatureFeatureType = OBTYPE.AUTO_CIRCLE
      e.PCDFeatureBitmapSourceUri = Resources.GlobalImageSourceUriClass.auto_circle_feature

      e.CSVFeatureName = e.CSVFeatureName & "_END"

      e.NorralorAttributes = New oNORRALORAttributes
      e.NorralorAttributes.WinkelZuTipZweiVektor =
                 Math.Winkel.GetWinkelToVector(WAI.Structures.Vektor3.ZPlus,
                                               e.CSVSettings.T2Vector,
                                               e.Vector)

      e.NorralorAttributes.AbstandZumStartPunkt = e.dVar2

      Tieflochbohrung.NorralorAttributes.MessungenPerTieflochbohrungCollection.Add(e)

      returnValue = True
    Catch ex As Exception
      sModuleName = String.Format(CultureInfo.CurrentCulture,
                                "Module {0} - {1}()",
                                "NORRALOR_CSV",
                                "BerechneStartUndEndMessungDerTieflochbohrung")
      Windows.MessageBox.Show(ex.Message, sModuleName, MessageBoxButton.OK, MessageBoxImage.Exclamation)
      Throw
    End Try

    Return returnValue

  End Function

  ''' <summary>
  ''' Builds one measurable circle for each recorded intersection point between this seat and each
  ''' hole crossing it. Each circle is linked to the seat and to the hole and given its distance
  ''' from the hole's start point. It returns False after a message box on error.
  ''' </summary>
  Public Function BerechneMessbareTieflochbohrungen(ByRef _Elementsitz As ClsCSVFeature) As Boolean

    Dim returnValue As Boolean = False

    Dim sMethodeName As String

    Try


      Dim oMessbareTieflochbohrung As ClsCSVFeature
      ' A seat that no deep hole crosses has no intersection collection and gets no circles.
      If _Elementsitz.NorralorAttributes.SchnittpunktMitTieflochbohrungCollection Is Nothing Then Return True
      ' Holes without an entry for this seat's ID are skipped, so only intersections recorded in
      ' Einlesen produce circles.
      For Each oTieflochbohrung As ClsCSVFeature In _Elementsitz.NorralorAttributes.SchnittpunktMitTieflochbohrungCollection

        If oTieflochbohrung.NorralorAttributes.SchnittpunktListMitElementsitzDictionary Is Nothing Then Continue For
        If Not oTieflochbohrung.NorralorAttributes.SchnittpunktListMitElementsitzDictionary.ContainsKey(_Elementsitz.ID) Then Continue For

        Dim AllElementsitzPointList As List(Of WAI.Point) = oTieflochbohrung.NorralorAttributes.SchnittpunktListMitElementsitzDictionary(_Elementsitz.ID)
        If AllElementsitzPointList Is Nothing Then Continue For

        ' An intersection list with two points yields two circles on this hole.
        For Each oElementsitzPoint In AllElementsitzPointList
          '-- Die beiden berechneten Messpunkte für den Kreis bekomme ich hier als Ergebnis.

          If _Elementsitz.NorralorAttributes.MessbareTieflochbohrungCollection Is Nothing Then _Elementsitz.NorralorAttributes.MessbareTieflochbohrungCollection = New ICSVFeatures

          oMessbareTieflochbohrung = Nothing

          ' The counter is IndexOf(point), passed ByRef as an expression. Only a temporary copy is
          ' incremented, so the ID suffix is the index plus 1: the points at index 0 and 1 get
          ' "_1" and "_2".
          oMessbareTieflochbohrung =
            Create_CSVFeature_FromTieflochbohrung(oTieflochbohrung,
                                                  oElementsitzPoint,
                                                  _Elementsitz,
                                                  AllElementsitzPointList.IndexOf(oElementsitzPoint))

          ' A Nothing result, meaning Create_CSVFeature_FromTieflochbohrung caught an error,
          ' simply skips that point.
          If Not oMessbareTieflochbohrung Is Nothing Then
            ' CorrespondentElementsitz set here is what BereinigeTieflochbohrungICSVFeatures uses
            ' to tell intersection circles from circles without a seat.
            oMessbareTieflochbohrung.NorralorAttributes = New oNORRALORAttributes
            oMessbareTieflochbohrung.NorralorAttributes.Formelementtyp = oNORRALORAttributes.ENUM_FORMELEMENTTYP.MESSBARE_TIEFLOCHBOHRUNG
            oMessbareTieflochbohrung.NorralorAttributes.CorrespondentElementsitz = _Elementsitz
            _Elementsitz.NorralorAttributes.MessbareTieflochbohrungCollection.Add(oMessbareTieflochbohrung)
            ' Straight-line distance from the hole's start point to the circle position.
            oMessbareTieflochbohrung.NorralorAttributes.AbstandZumStartPunkt = (oMessbareTieflochbohrung.Point - oTieflochbohrung.Point).Lenght

            ' The circle is also registered on the hole, where the cleanup pass finds it and later
            ' moves it into the main list.
            If oTieflochbohrung.NorralorAttributes.MessungenPerTieflochbohrungCollection Is Nothing Then oTieflochbohrung.NorralorAttributes.MessungenPerTieflochbohrungCollection = New ICSVFeatures
            oTieflochbohrung.NorralorAttributes.MessungenPerTieflochbohrungCollection.Add(oMessbareTieflochbohrung)
          End If

        Next
      Next

      returnValue = True
    Catch ex As Exception
      sMethodeName = String.Format("{0} - {1}()", "NORRALOR_CSV", "BerechneMessbareTieflochbohrungen")
      Windows.MessageBox.Show(ex.Message, sMethodeName, MessageBoxButton.OK, MessageBoxImage.Exclamation)
    End Try

    Return returnValue

  End Function

  ''' <summary>
  ''' Clones the hole into a circle at the given intersection point and derives the circle's
  ''' direction from the seat geometry. The ID combines the seat ID, the hole ID and the incremented
  ''' counter. It returns Nothing after a message box on error.
  ''' </summary>
  Private Function Create_CSVFeature_FromTieflochbohrung(ByVal _Tieflochbohrung As ClsCSVFeature,
                                                         ByVal _ComputedPoint As WAI.Point,
                                                         ByVal _Elementsitz As ClsCSVFeature,
                                                         ByRef _CounterMessbareBohrungenProTieflochbohrung As Integer) As ClsCSVFeature

    Dim returnValue As ClsCSVFeature = Nothing

    Dim sModuleName As String

    Try
      _CounterMessbareBohrungenProTieflochbohrung += 1
      If _Elementsitz.NorralorAttributes.MessbareTieflochbohrungCollection Is Nothing Then
        _Elementsitz.NorralorAttributes.MessbareTieflochbohrungCollection = New ICSVFeatures
      End If

      ' The seat plane passes through the seat point, with the seat vector as its normal.
      Dim Plane As New WAI.Plane(_Elementsitz.Point, _Elementsitz.Vector)

      Dim Vektor As New WAI.Point

      ' The intersection point is projected onto the seat plane only to get an in-plane direction.
      ' The circle itself keeps the unprojected point.
      Dim ProjectedPoint = WAI.Structures.Point3.ProjectPointToPlane(_ComputedPoint, Plane)

      ' The unit direction from the projected point toward the seat point is combined with the
      ' hole vector through GetOrthoganalProjectedVector. The result is normalized and becomes the
      ' circle's I, J and K.
      Dim kvector = WAI.Structures.Vektor3.GetOrthoganalProjectedVector(
                (-ProjectedPoint + _Elementsitz.Point).ToNormalizedVector,
                _Tieflochbohrung.Vector
            ).Normalize

      Dim f As ClsCSVFeature = _Tieflochbohrung.Clone

      ' Position is written with four decimals and direction with seven, as in the start/end
      ' helper.
      f.X = f.ConvertToFormattedString(_ComputedPoint.X, 4)
      f.Y = f.ConvertToFormattedString(_ComputedPoint.Y, 4)
      f.Z = f.ConvertToFormattedString(_ComputedPoint.Z, 4)

      f.I = f.ConvertToFormattedString(kvector.I, 7)
      f.J = f.ConvertToFormattedString(kvector.J, 7)
      f.K = f.ConvertToFormattedString(kvector.K, 7)
      f.IUnflipped = f.I
      f.JUnflipped = f.J
      f.KUnflipped = f.K

      f.PCDFeatureFeatureType = OBTYPE.AUTO_CIRCLE
      f.PCDFeatureBitmapSourceUri = Resources.GlobalImageSourceUriClass.auto_circle_feature

      ' For example, seat "S1", hole "H7" and counter 2 give the ID "S1_H7_2".
      f.ID = _Elementsitz.ID &
                       "_" & _Tieflochbohrung.ID &
                       "_" & _CounterMessbareBohrungenProTieflochbohrung

      returnValue = f

    Catch ex As Exception
      sModuleName = String.Format("{0} - {1}()", "NORRALOR_CSV", "Create_CSVFeature_FromTieflochbohrung")
      Windows.MessageBox.Show(ex.Message, sModuleName, MessageBoxButton.OK, MessageBoxImage.Exclamation)
    End Try

    Return returnValue
  End Function

  ''' <summary>
  ''' Computes WinkelZuTipZweiVektor for each of the seat's circles and replaces the collection with
  ''' a new one in ascending angle order. A seat without circles returns True unchanged; on error it
  ''' returns False after a message box.
  ''' </summary>
  Public Function SortMessbareTieflochbohrungenByVector(ByRef _Elementsitz As ClsCSVFeature) As Boolean

    Dim returnValue As Boolean = False

    Dim sModuleName As String

    Try

      ' A seat without circles has no collection and nothing to sort.
      If _Elementsitz.NorralorAttributes.MessbareTieflochbohrungCollection Is Nothing Then Return True
      ' Angles must be filled in before the Order By below reads them.
      For Each CSVFeatureItem As ClsCSVFeature In _Elementsitz.NorralorAttributes.MessbareTieflochbohrungCollection
        CSVFeatureItem.NorralorAttributes.WinkelZuTipZweiVektor = Math.Winkel.GetWinkelToVector(
            WAI.Structures.Vektor3.ZPlus,
            CSVFeatureItem.CSVSettings.T2Vector,
            CSVFeatureItem.Vector)
      Next

      '-----------------------------
      'Note: Don't change this Query
      Dim MessbareTieflochbohrungListQuery As IEnumerable(Of ICSVFeature) =
          From X As ICSVFeature In _Elementsitz.NorralorAttributes.MessbareTieflochbohrungCollection

      Dim MessbareTieflochbohrungListOrderedByVectorList As ICSVFeatures =
          New ICSVFeatures(
            (From X As ICSVFeature In MessbareTieflochbohrungListQuery
           Order By X.NorralorAttributes.WinkelZuTipZweiVektor).ToList)


      ' The collection is replaced with a new object, not reordered in place.
      _Elementsitz.NorralorAttributes.MessbareTieflochbohrungCollection = MessbareTieflochbohrungListOrderedByVectorList

      returnValue = True
    Catch ex As Exception
      sModuleName = String.Format("Class {0} - {1}()", "NORRALOR_CSV", "SortMessbareTieflochbohrungenByVector")
      Windows.MessageBox.Show(ex.Message, sModuleName, MessageBoxButton.OK, MessageBoxImage.Exclamation)
    End Try

    Return returnValue

  End Function

  ''' <summary>
  ''' Adds to the seat every pin whose point, projected onto the seat plane, lies strictly closer to
  ''' the seat point than the two radii combined. CorrespondentElementsitzStift ends up as the last
  ''' pin that matches. It returns False if the module pin list has not been set by Einlesen.
  ''' </summary>
  Public Function ZuweisenDesElementstifts(ByRef _Elementsitz As ClsCSVFeature) As Boolean

    Dim returnValue As Boolean = False

    Try

      If ElementstiftICSVFeatures Is Nothing Then Return False
      For Each _Elementstift As ClsCSVFeature In ElementstiftICSVFeatures
        '-- Nur Elementstifte die direkt auf der Ebene des Elementsitz liegen ermitteln
        Dim oPlane As New WAI.Plane(_Elementsitz.Point, _Elementsitz.Vector)
        Dim oProjectedPoint As WAI.Point = WAI.Structures.Point3.ProjectPointToPlane(_Elementstift.Point, oPlane)

        ' Var1 holds a diameter. CDbl parses it using the current culture, so the decimal
        ' separator in the file must match that culture, or the catch returns False.
        Dim dElementsitzRadius As Double = CDbl(_Elementsitz.Var1) / 2.0 '-- Durchmesser /2 = Radius

        Dim dElementstiftRadius As Double = CDbl(_Elementstift.Var1) / 2.0

        ' For example, a seat Var1 of "40" and a pin Var1 of "10" give 20 + 5 = 25. An in-plane
        ' distance of 24 matches, while 25 does not.
        Dim oSumOfRadius As Double = dElementsitzRadius + dElementstiftRadius

        '-- Falls der Mittelpunkt des Elementstifts sich innerhalb wie auch an der Elementsitzgrenze befindet.
        If (_Elementsitz.Point - oProjectedPoint).Lenght < oSumOfRadius Then
          If _Elementsitz.NorralorAttributes.ElementstiftCollection Is Nothing Then
            _Elementsitz.NorralorAttributes.ElementstiftCollection = New ICSVFeatures
          End If
          _Elementsitz.NorralorAttributes.ElementstiftCollection.Add(_Elementstift)
          _Elementsitz.NorralorAttributes.CorrespondentElementsitzStift = _Elementstift
        End If

      Next

      returnValue = True
    Catch ex As Exception
      Dim sModuleName = String.Format("{0} - {1}()", "NORRALOR_CSV", "ZuweisenDesElementstifts")
      Windows.MessageBox.Show(ex.Message, sModuleName, MessageBoxButton.OK, MessageBoxImage.Exclamation)
    End Try

    Return returnValue


  End Function
  ''' <summary>
  ''' Pairs header names with the row's values by column position. Empty header cells are skipped,
  ''' but the index still advances, so later columns stay aligned. If a header name repeats, only
  ''' its first column is kept. Values are trimmed, and whitespace-only values become empty.
  ''' </summary>
  Private Function Fill_Dictionary(
                            ByVal HeaderFields() As String,
                            ByVal FeatureFields() As String,
                            ByVal AllCSVFeatures As ClsCSVFeatures
                            ) As ClsCSVFeature

    Dim returnValue As ClsCSVFeature = Nothing
    Dim sHeaderField As String
    Dim iIndex As Integer = -1

    Try
      Dim FeatureString As String

      Dim oCSVFeature As ClsCSVFeature = New ClsCSVFeature(AllCSVFeatures)

      For Each sHeaderField In HeaderFields
        iIndex += 1
        If Not String.IsNullOrEmpty(sHeaderField) Then
          sHeaderField = sHeaderField.Trim
          If Not oCSVFeature.ImportDictionary.ContainsKey(sHeaderField) Then
            ' A row with fewer fields than the header throws here. The catch then returns Nothing,
            ' and Einlesen aborts on that result.
            FeatureString = FeatureFields(iIndex).Trim
            If String.IsNullOrWhiteSpace(FeatureString) Then FeatureString = String.Empty
            oCSVFeature.ImportDictionary.Add(sHeaderField, FeatureString)

            ' The comparison is ordinal and case-sensitive, so only the exact header
            ' "Component.ID" with a non-empty value sets the flag.
            If String.Equals(sHeaderField, "Component.ID") AndAlso Not String.IsNullOrEmpty(FeatureString) Then
              oCSVFeature.IsIXVIVANMeasuredFeature = True
            End If
          End If
        End If
      Next

      returnValue = oCSVFeature

    Catch ex As Exception
      ' Shows the error but does not rethrow; the Nothing result is how the caller learns of the
      ' failure.
      Windows.MessageBox.Show(ex.Message, "Module IXVIVAN_CSV - Fill_Dictionary()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
    End Try

    Return returnValue

  End Function

End Module
