' Computes the measurement points for one GA-type hole on top of ClsMP, filling the shared
' ClsVWLochMessung with angle-based boundary points and then deriving the VAP, surface, feature
' and position-finding hits from them. The diameter read from Var1 decides how many
' position-finding points are used. BerechneMoves turns the same feature into a ClsFeatureMoves,
' and the two writer methods emit hit collections from ClsVWLochMessung into the measurement
' program under fixed element names. Each calculation and writer method catches its own
' exceptions, shows them in a message box and reports failure through its Boolean result.
Imports System.Windows

Namespace VWLochmessung

    Public Class ClsGA
        Inherits ClsMP

#Region "Constructor"
        Public Sub New(ByVal _CSVFeature As ProcessINSFile.ClsCSVFeature, ByRef _VWLochMessung As ClsVWLochMessung)

            MyBase.New(_CSVFeature, _VWLochMessung)

            Dim aErrorString = String.Format(System.Globalization.CultureInfo.CurrentCulture, "{0} - {1}", "ClsMP", "Sub New()")

        End Sub
#End Region ' Constructor

#Region "Methods"

        ''' <summary>
        ''' Returns True only when every step completes. An exception at any step, such as a Var1
        ''' that CDbl cannot convert, shows a message and returns False, leaving the lists assigned
        ''' so far in place.
        ''' </summary>
        Public Overrides Function BerechneMesspunkte() As Boolean
            Dim bRet As Boolean = False

            Dim aErrorString = String.Format(System.Globalization.CultureInfo.CurrentCulture, "{0} - {1}", "ClsMP", "BerechneMesspunkte")

            Try


                ' An empty Var1 keeps D at its previous value, which still drives the threshold
                ' below. CDbl converts using the current culture, so the decimal separator in Var1
                ' must match it.
                If Not String.IsNullOrEmpty(Me.CSVFeature.Var1) Then
                    Me.D = CDbl(Me.CSVFeature.Var1)
                End If

                ' GA Alle Messpunkte (30° Schritte)
                Dim FeatHitsBP() = New Double() {30, -90, -210} ' {30, -90, -210} Oberfläche
                ' Angles are in degrees, and these three surface points are 120 degrees apart.
                Me.VWLochmessung.SurfHitsBP = Me.GetSurfaceBoundaryPointsForCircle(FeatHitsBP)

                FeatHitsBP = New Double() {30, -30, -90, -150, -210, -270}
                ' Six feature points 60 degrees apart, going once round from 30 down to -270.
                Me.VWLochmessung.FeatHitsBP = Me.GetFeatureBoundaryPointsForCircle(FeatHitsBP)

                FeatHitsBP = New Double() {30}
                ' The VAP uses a single surface point at 30 degrees, the angle that starts each
                ' other set.
                Me.VWLochmessung.VapBP = Me.GetSurfaceBoundaryPointsForCircle(FeatHitsBP)

                Dim aTreshold As Double = 10.0
                ' D at or above 10 gives three position-finding points 120 degrees apart and sets
                ' IsDurchmesserGGZehn, while below 10 gives four points 90 degrees apart. For
                ' example, D = 10 takes the three-point branch and D = 9.5 the four-point one. The
                ' flag is only set to True here, never back to False.
                If Me.D >= aTreshold Then
                    CSVFeature.IsDurchmesserGGZehn = True
                    FeatHitsBP = New Double() {30, -90, -210}
                    Me.VWLochmessung.LagebestHitsBP = Me.GetFeatureBoundaryPointsForCircle(FeatHitsBP)
                Else
                    FeatHitsBP = New Double() {30, -60, -150, -240} ' letzte beide Kommas nur zur Kontrolle 
                    Me.VWLochmessung.LagebestHitsBP = Me.GetFeatureBoundaryPointsForCircle(FeatHitsBP)
                End If

                ' Für GA sind Kreismesspunkte gleich den Punkten für die Durchmessererkennung möglich

                ' die hier berechneten Durchmessermessunkte sind auch die Punkte zum Upsetzen
                ' da kein Versatz des Messkreises, da keine Überlappung mit bestehenden Löchern
                ' würde die beliebige Platzierung in einer Bohrgruppe nicht erlauben


                For Each aPoint In Me.VWLochmessung.FeatHitsBP
                    ' Each feature boundary point's Clone is appended to FeatHitsCALC, which is
                    ' not cleared first, so a repeated call adds six more entries.
                    Me.VWLochmessung.FeatHitsCALC.Add(aPoint.Clone)
                Next

                ' These hit getters run only after every boundary-point list above has been
                ' assigned.
                Me.VWLochmessung.VapHits = Me.GetVAPHits(5.0)
                Me.VWLochmessung.SurfHits = Me.GetSurfaceHits()
                Me.VWLochmessung.FeatHits = Me.GetFeatHits()

                Me.GetLageBestHits()

                ' In den Fällen wenn wir eine gefeinte Oberfläche oder VAP als Rohpunkt übergeben bekommen
                ' sollten wir den Strahl noch mal umdrehen
                Me.VWLochmessung.SurfHits.VerifyPlaneHitsDirection()


                Dim aCmd As PCDLRN.Command = Me.CSVFeature.Cmds.CurrentCommand

                If False Then
                    Me.VWLochmessung.VapHits.SchreibeHitsAlsVektorpunkt(aCmd)

                    Me.VWLochmessung.IstEbene1Hits.SchreibeHitsAlsVektorpunkt(aCmd)
                    Me.VWLochmessung.FeatureHitsAtMeasureDepth.SchreibeHitsAlsVektorpunkt(aCmd)
                    Me.VWLochmessung.SurfPlaneAtMeasureDepthLageErkennung.InsMessprogrammSchreiben(aCmd, "VWLochmessung.SurfPlaneAtMeasureDepthLageErkennung")
                    Me.VWLochmessung.LagebestHits.SchreibeHitsAlsVektorpunkt(aCmd)
                End If



                If False Then
                    Me.VWLochmessung.SurfPlaneFlipped.InsMessprogrammSchreiben(aCmd, "SurfPlaneFlipped")
                    Me.VWLochmessung.SurfPlaneAtMeasureDepthFlipped.InsMessprogrammSchreiben(aCmd, "SurfPlaneAtMeasureDepthFlipped")

                    Me.VWLochmessung.SurfPlaneAtMeasureDepthLageErkennungFlipped.InsMessprogrammSchreiben(aCmd, "SurfPlaneAtMeasureDepthLageErkennungFlipped")

                    Me.VWLochmessung.VapHitsFlipped.SchreibeHitsAlsVektorpunkt(aCmd)
                    Me.VWLochmessung.IstEbene1HitsFlipped.SchreibeHitsAlsVektorpunkt(aCmd)
                    Me.VWLochmessung.FeatureHitsAtMeasureDepthFlipped.SchreibeHitsAlsVektorpunkt(aCmd)

                    Me.VWLochmessung.LagebestHitsFlipped.SchreibeHitsAlsVektorpunkt(aCmd)
                End If

                If False Then
                    Me.SchreibeGAFeature()
                End If

                If False Then
                    Me.SchreibeGAFeatureFlipped()
                End If

                bRet = True

            Catch ex As Exception
                MessageBox.Show(ex.Message, aErrorString, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

            Return bRet

        End Function

        ''' <summary>
        ''' Replaces Moves with a new ClsFeatureMoves for this feature. That constructor traps its
        ''' own errors, so this returns True even when the moves inside were left Nothing.
        ''' </summary>
        Public Overrides Function BerechneMoves() As Boolean
            Dim bRet As Boolean = False

            Dim aErrorString = String.Format(System.Globalization.CultureInfo.CurrentCulture, "{0} - {1}", "ClsMP", "BerechneMoves")

            Try

                Me.Moves = New ClsFeatureMoves(Me.CSVFeature)
                bRet = True

            Catch ex As Exception
                MessageBox.Show(ex.Message, aErrorString, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

            Return bRet


        End Function

#Region "Schreibe Punkte"
        ''' <summary>
        ''' Writes VapHits as vector points into the current command, then the actual plane and two
        ''' circles named IstEbene1, Suchlauf1 and Element. Only the VAP writer receives the
        ''' command.
        ''' </summary>
        Public Function SchreibeGAFeature() As Boolean
            Dim bRet As Boolean = False


            Dim aErrorString = String.Format(System.Globalization.CultureInfo.CurrentCulture, "{0} - {1}", "ClsMP", "SchreibeGAFeature")

            Try
                Dim aCmd As PCDLRN.Command = Me.CSVFeature.Cmds.CurrentCommand

                Me.VWLochmessung.VapHits.SchreibeHitsAlsVektorpunkt(aCmd)
                Me.VWLochmessung.IstEbene1Hits.SchreibeMeasPlane("IstEbene1")
                Me.VWLochmessung.LagebestHits.SchreibeMeasCircke("Suchlauf1")
                Me.VWLochmessung.FeatureHitsAtMeasureDepth.SchreibeMeasCircke("Element")

                bRet = True

            Catch ex As Exception
                MessageBox.Show(ex.Message, aErrorString, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

            Return bRet
        End Function

        ''' <summary>
        ''' Same sequence over the flipped collections, with each element name ending in Flipped.
        ''' </summary>
        Public Function SchreibeGAFeatureFlipped() As Boolean
            Dim bRet As Boolean = False

            Dim aErrorString = String.Format(System.Globalization.CultureInfo.CurrentCulture, "{0} - {1}", "ClsMP", "SchreibeGAFeatureFlipped")

            Try
                Dim aCmd As PCDLRN.Command = Me.CSVFeature.Cmds.CurrentCommand

                Me.VWLochmessung.VapHitsFlipped.SchreibeHitsAlsVektorpunkt(aCmd)
                Me.VWLochmessung.IstEbene1HitsFlipped.SchreibeMeasPlane("IstEbene1Flipped")
                Me.VWLochmessung.LagebestHitsFlipped.SchreibeMeasCircke("Suchlauf1Flipped")
                Me.VWLochmessung.FeatureHitsAtMeasureDepthFlipped.SchreibeMeasCircke("ElementFlipped")

                bRet = True

            Catch ex As Exception
                MessageBox.Show(ex.Message, aErrorString, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

            Return bRet
        End Function

#End Region ' Schreibe Punkte

        ''' <summary>
        ''' Gives, for example, "ID = 7 - " followed by the feature's CAD centre in its string form.
        ''' There is no Try, so a Nothing CSVFeature throws to the caller.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return String.Format("ID = {0} - {1}", Me.ID, Me.CSVFeature.MathAttibutesMTA.FeatureCenterCAD)
        End Function

#End Region ' Methods

    End Class

End Namespace
