' Turns a CSV feature's measuring task and check direction into dimension commands that are
' appended to an EMSIPlan, and converts numeric strings for the feature. AugabeSteuerungLanromex
' picks a command from MeasuringTask, DirectionOfCheck and the parent's CSVSettings.Bereich, then
' jumps with GoTo to a labelled block that builds one EMSIPlanDimensionLOCATION. Each block adds
' that command to IPCmds.IPCommands and increments the shared counter iDim. FindByID and Find work
' as a pair through the shared field i_IDToFind: FindByID must set it before List.Find calls Find
' for each element. The remaining helpers negate IJK vector components and parse decimal strings,
' showing a message box when conversion fails.
Imports System.Xml.Serialization
Imports System.Windows
Imports Common.CommonEnumerations
Imports Common.Helper.ClsConfigurationReader
Imports Common.Math.mTrigonometric
Imports System.Globalization
Imports Common.ProcessThePPCommands
Imports System.ComponentModel

Namespace ProcessINSFile

    Partial Public Class ClsCSVFeature
        Implements ICloneable, INotifyPropertyChanged, ICSVFeature

#Region "FCS Notes"

        ''' <summary>
        ''' Adds at most one location dimension per call and names it "LAGE" plus the current iDim,
        ''' so with iDim = 3 the command is "LAGE3" and the caller gets 4 back. Every path that adds
        ''' a command ends with Exit Sub or the end of the method right after the increment. A
        ''' direction that no case matches adds nothing and leaves iDim unchanged.
        ''' </summary>
        Private Sub AugabeSteuerungLanromex(ByRef IPCmds As EMSIPlan, CSVFeat As ClsCSVFeature, ByRef iDim As Integer)

            ' The tolerance becomes a symmetric pair of strings, so 0.1 gives "0.1" and "-0.1".
            ' CStr formats with the current culture, so the decimal separator follows the running
            ' system.
            Dim spdimmax As String = CStr(Parent.CSVSettings.DimensionTolerance)
            Dim spdimmin As String = CStr(-Parent.CSVSettings.DimensionTolerance)
            Dim MessachseOberflVect As String = Parent.CSVSettings.DimensionAxisForSurfaceVector 'diese Angabe kommt aus der Fert.Baugruppe 

            Dim MessAufgabe As String = CSVFeat.MeasuringTask

            ' For these five task codes, E, X, Y, Z, P, F and S all go to the same Lage block.
            ' Only the tasks outside this group separate the axes.
            If MessAufgabe = "F" _
            OrElse MessAufgabe = "G" _
            OrElse MessAufgabe = "M" _
            OrElse MessAufgabe = "N" _
            OrElse MessAufgabe = "T" Then
                Select Case CSVFeat.DirectionOfCheck
                    Case "E" 'Lage Abstand einer Fläche (Lage Flächenabstand). Eine Fläche wird gemessen und deren Abstand zur Standardfläche wird ermittelt.
                        GoTo Lage
                    Case "D" 'Durchmesser
                        GoTo Durchmesser 'Zylinder 
                    Case "W" 'Winkel
                        GoTo Winkel
                    Case "L" 'Länge*
                        GoTo Lange
                    Case "V"
                        ' If Bereich is neither value, no command is added and control continues
                        ' to the Exit Sub after the If block.
                        Select Case Parent.CSVSettings.Bereich
                            Case oCSVSettings.ENUM_BEREICH.PRODUKTION
                                ' In PRODUKTION the surface-vector axis goes in the 16th
                                ' constructor argument, and in WERKZEUGBAU it goes in the 17th.
                                ' The same split is used in the Lage block below.
                                Dim oMessache As EMSIPlanDimensionAxis = New EMSIPlanDimensionAxis(MessachseOberflVect, spdimmax, spdimmin)
                                Dim Lage As EMSIPlanDimensionLOCATION = New EMSIPlanDimensionLOCATION("LAGE" & iDim, CSVFeat.CSVFeatureName, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, oMessache, Nothing, Nothing)
                                IPCmds.IPCommands.Add(Lage)
                                iDim = iDim + 1
                                Exit Sub
                            Case oCSVSettings.ENUM_BEREICH.WERKZEUGBAU
                                Dim oMessache As EMSIPlanDimensionAxis = New EMSIPlanDimensionAxis(MessachseOberflVect, spdimmax, spdimmin)
                                Dim Lage As EMSIPlanDimensionLOCATION = New EMSIPlanDimensionLOCATION("LAGE" & iDim, CSVFeat.CSVFeatureName, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, oMessache, Nothing)
                                IPCmds.IPCommands.Add(Lage)
                                iDim = iDim + 1
                                Exit Sub
                        End Select
                    Case "X", "Y", "Z", "P", "F"
                        GoTo Lage
                    Case "S"
                        GoTo Lage
                End Select
            Else
                ' For every other task, each direction letter has its own block, and E goes to
                ' Lage_Flaeche rather than Lage.
                Select Case CSVFeat.DirectionOfCheck
                    Case "E" 'Lage Abstand einer Fläche (Lage Flächenabstand). Eine Fläche wird gemessen und deren Abstand zur Standardfläche wird ermittelt.
                        GoTo Lage_Flaeche
                    Case "V"
                        ' Unlike the first branch, V here ignores Bereich and always puts the
                        ' surface-vector axis in the 17th argument.
                        Dim oMessache As EMSIPlanDimensionAxis = New EMSIPlanDimensionAxis(MessachseOberflVect, spdimmax, spdimmin)
                        Dim Lage As EMSIPlanDimensionLOCATION = New EMSIPlanDimensionLOCATION("LAGE" & iDim, CSVFeat.CSVFeatureName, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, oMessache, Nothing)
                        IPCmds.IPCommands.Add(Lage)
                        iDim = iDim + 1
                        Exit Sub
                    Case "X"
                        GoTo X
                    Case "Y"
                        GoTo Y
                    Case "Z"
                        GoTo Z
                    Case "P"
                        GoTo Position
                    Case "F"
                        GoTo Position_Y_Z
                    Case "S"
                        GoTo Position_andere_Seite
                    Case "D"
                        GoTo Durchmesser
                    Case "W"
                        GoTo Winkel
                    Case "L"
                        GoTo Lange
                End Select
            End If

            ' Reached only when no case matched, or when Bereich matched neither value. It keeps
            ' control from falling into the labelled blocks below.
            Exit Sub

' S outside the first task group gives a location with an X axis in the 3rd argument and a Z axis
' in the 5th, leaving Y empty.
Position_andere_Seite:
            '"S" Abstand Fläche zu Fläche (Flächenrechtsinn)
            Dim oMessache_x_s As EMSIPlanDimensionAxis = New EMSIPlanDimensionAxis("X", spdimmax, spdimmin)
            Dim oMessache_z_s As EMSIPlanDimensionAxis = New EMSIPlanDimensionAxis("Z", spdimmax, spdimmin)
            Dim Lage_xz As EMSIPlanDimensionLOCATION = New EMSIPlanDimensionLOCATION("LAGE" & iDim, CSVFeat.CSVFeatureName, oMessache_x_s, Nothing, oMessache_z_s, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            IPCmds.IPCommands.Add(Lage_xz)
            iDim = iDim + 1
            Exit Sub
' Reached from the first task group for E, X, Y, Z, P, F and S.
Lage:
            Select Case Parent.CSVSettings.Bereich
                Case oCSVSettings.ENUM_BEREICH.PRODUKTION

                    ' PRODUKTION fills X, Y and Z in arguments 3 to 5 and also adds the
                    ' surface-vector axis in argument 16, so one command carries four axes.
                    Dim oMessache_x As EMSIPlanDimensionAxis = New EMSIPlanDimensionAxis("X", spdimmax, spdimmin)
                    Dim oMessache_y As EMSIPlanDimensionAxis = New EMSIPlanDimensionAxis("Y", spdimmax, spdimmin)
                    Dim oMessache_z As EMSIPlanDimensionAxis = New EMSIPlanDimensionAxis("Z", spdimmax, spdimmin)

                    Dim oMessache As EMSIPlanDimensionAxis = New EMSIPlanDimensionAxis(MessachseOberflVect, spdimmax, spdimmin)
                    Dim Lage As EMSIPlanDimensionLOCATION = New EMSIPlanDimensionLOCATION("LAGE" & iDim, CSVFeat.CSVFeatureName, oMessache_x, oMessache_y, oMessache_z, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, oMessache, Nothing, Nothing)
                    IPCmds.IPCommands.Add(Lage)
                    iDim = iDim + 1
                    Exit Sub
                ' WERKZEUGBAU drops the X/Y/Z axes and keeps only the surface-vector axis, in
                ' argument 17.
                Case oCSVSettings.ENUM_BEREICH.WERKZEUGBAU
                    Dim oMessache As EMSIPlanDimensionAxis = New EMSIPlanDimensionAxis(MessachseOberflVect, spdimmax, spdimmin)
                    Dim Lage As EMSIPlanDimensionLOCATION = New EMSIPlanDimensionLOCATION("LAGE" & iDim, CSVFeat.CSVFeatureName, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, oMessache, Nothing)
                    IPCmds.IPCommands.Add(Lage)
                    iDim = iDim + 1
                    Exit Sub
            End Select

            ' An unmatched Bereich ends here without adding a command.
            Exit Sub

' Differs from Lage: in PRODUKTION it sets only X, Y and Z, with no surface-vector axis, while
' WERKZEUGBAU is the same as in Lage.
Lage_Flaeche:
            Select Case Parent.CSVSettings.Bereich
                Case oCSVSettings.ENUM_BEREICH.PRODUKTION

                    Dim oMessache_x As EMSIPlanDimensionAxis = New EMSIPlanDimensionAxis("X", spdimmax, spdimmin)
                    Dim oMessache_y As EMSIPlanDimensionAxis = New EMSIPlanDimensionAxis("Y", spdimmax, spdimmin)
                    Dim oMessache_z As EMSIPlanDimensionAxis = New EMSIPlanDimensionAxis("Z", spdimmax, spdimmin)

                    Dim Lage As EMSIPlanDimensionLOCATION = New EMSIPlanDimensionLOCATION("LAGE" & iDim, CSVFeat.CSVFeatureName, oMessache_x, oMessache_y, oMessache_z, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                    IPCmds.IPCommands.Add(Lage)
                    iDim = iDim + 1
                    Exit Sub
                Case oCSVSettings.ENUM_BEREICH.WERKZEUGBAU
                    Dim oMessache As EMSIPlanDimensionAxis = New EMSIPlanDimensionAxis(MessachseOberflVect, spdimmax, spdimmin)
                    Dim Lage As EMSIPlanDimensionLOCATION = New EMSIPlanDimensionLOCATION("LAGE" & iDim, CSVFeat.CSVFeatureName, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, oMessache, Nothing)
                    IPCmds.IPCommands.Add(Lage)
                    iDim = iDim + 1
                    Exit Sub
            End Select

            Exit Sub

' The X, Y and Z blocks each put a single axis in its own argument position (3, 4 or 5) and leave
' the other two empty.
X:
            Dim oMessache_x_second As EMSIPlanDimensionAxis = New EMSIPlanDimensionAxis("X", spdimmax, spdimmin)

            Dim Lage_x As EMSIPlanDimensionLOCATION = New EMSIPlanDimensionLOCATION("LAGE" & iDim, CSVFeat.CSVFeatureName, oMessache_x_second, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            IPCmds.IPCommands.Add(Lage_x)
            iDim = iDim + 1
            Exit Sub
Y:
            Dim oMessache_y_second As EMSIPlanDimensionAxis = New EMSIPlanDimensionAxis("Y", spdimmax, spdimmin)

            Dim Lage_y As EMSIPlanDimensionLOCATION = New EMSIPlanDimensionLOCATION("LAGE" & iDim, CSVFeat.CSVFeatureName, Nothing, oMessache_y_second, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            IPCmds.IPCommands.Add(Lage_y)
            iDim = iDim + 1
            Exit Sub
Z:
            Dim oMessache_z_second As EMSIPlanDimensionAxis = New EMSIPlanDimensionAxis("Z", spdimmax, spdimmin)

            Dim Lage_z As EMSIPlanDimensionLOCATION = New EMSIPlanDimensionLOCATION("LAGE" & iDim, CSVFeat.CSVFeatureName, Nothing, Nothing, oMessache_z_second, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            IPCmds.IPCommands.Add(Lage_z)
            iDim = iDim + 1
            Exit Sub
' P gives an X and Y pair in arguments 3 and 4.
Position:
            Dim oMessache_x1 As EMSIPlanDimensionAxis = New EMSIPlanDimensionAxis("X", spdimmax, spdimmin)
            Dim oMessache_y1 As EMSIPlanDimensionAxis = New EMSIPlanDimensionAxis("Y", spdimmax, spdimmin)

            Dim Lage_xy As EMSIPlanDimensionLOCATION = New EMSIPlanDimensionLOCATION("LAGE" & iDim, CSVFeat.CSVFeatureName, oMessache_x1, oMessache_y1, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            IPCmds.IPCommands.Add(Lage_xy)
            iDim = iDim + 1
            Exit Sub
' F gives a Y and Z pair in arguments 4 and 5.
Position_Y_Z:
            Dim oMessache_y2 As EMSIPlanDimensionAxis = New EMSIPlanDimensionAxis("Y", spdimmax, spdimmin)
            Dim oMessache_z2 As EMSIPlanDimensionAxis = New EMSIPlanDimensionAxis("Z", spdimmax, spdimmin)

            Dim Lage_yz As EMSIPlanDimensionLOCATION = New EMSIPlanDimensionLOCATION("LAGE" & iDim, CSVFeat.CSVFeatureName, Nothing, oMessache_y2, oMessache_z2, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            IPCmds.IPCommands.Add(Lage_yz)
            iDim = iDim + 1
            Exit Sub
' D, W and L use the direction letter itself as the axis name and place it in argument 17, the
' same slot as the WERKZEUGBAU surface vector.
Durchmesser:
            Dim oMessache_d As EMSIPlanDimensionAxis = New EMSIPlanDimensionAxis("D", spdimmax, spdimmin)
            Dim Lage_d As EMSIPlanDimensionLOCATION = New EMSIPlanDimensionLOCATION("LAGE" & iDim, CSVFeat.CSVFeatureName, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, oMessache_d, Nothing)
            IPCmds.IPCommands.Add(Lage_d)
            iDim = iDim + 1
            Exit Sub
Winkel:
            Dim oMessache_w As EMSIPlanDimensionAxis = New EMSIPlanDimensionAxis("W", spdimmax, spdimmin)
            Dim Lage_w As EMSIPlanDimensionLOCATION = New EMSIPlanDimensionLOCATION("LAGE" & iDim, CSVFeat.CSVFeatureName, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, oMessache_w, Nothing)
            IPCmds.IPCommands.Add(Lage_w)
            iDim = iDim + 1
            Exit Sub
Lange:
            Dim oMessache_l As EMSIPlanDimensionAxis = New EMSIPlanDimensionAxis("L", spdimmax, spdimmin)
            Dim Lage_l As EMSIPlanDimensionLOCATION = New EMSIPlanDimensionLOCATION("LAGE" & iDim, CSVFeat.CSVFeatureName, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, oMessache_l, Nothing)
            IPCmds.IPCommands.Add(Lage_l)
            iDim = iDim + 1

        End Sub

#End Region

        ''' <summary>
        ''' Returns the negated component as text with seven decimals, so "0.5" gives "-0.5000000".
        ''' The argument is passed ByRef but never assigned.
        ''' </summary>
        Private Function Get_FlippedIJKComponent(ByRef sIJK As String) As String

            Dim sReturn As String = ""

            Try

                ' An empty component is returned as it is, so a missing vector part stays empty
                ' and does not become a number.
                If sIJK = String.Empty Then
                    sReturn = sIJK

                Else
                    ' build flipped vector component
                    sReturn = String.Format("{0:0.0000000}", (-CDbl(sIJK)))

                End If

            Catch ex As Exception
                ' If CDbl cannot parse the text, the message is shown and the initial empty string
                ' is returned. CDbl and the format both use the current culture.
                MessageBox.Show(ex.Message, "Get_FlippedIJKComponent", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

            Get_FlippedIJKComponent = sReturn
        End Function

        ''' <summary>
        ''' Returns the first feature whose CSVFeatureName equals ID, or Nothing if none matches. If
        ''' the list is Nothing, or if Find throws for an element, the error is shown and Nothing is
        ''' returned.
        ''' </summary>
        Public Shared Function FindByID(ID As String, ListOfCSV As List(Of ClsCSVFeature)) As ClsCSVFeature

            Dim foundCSVFeatur As ClsCSVFeature = Nothing

            Try

                ' Find takes only the element, so the wanted ID is passed through this shared
                ' field. It has to be assigned before List.Find runs.
                i_IDToFind = ID

                foundCSVFeatur = ListOfCSV.Find(AddressOf Find)

            Catch ex As Exception
                MessageBox.Show(ex.Message, "ClsCSVFeature - FindByID()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

            FindByID = foundCSVFeatur

        End Function

        ''' <summary>
        ''' Predicate for List.Find. It compares against whatever i_IDToFind last held, so calling
        ''' it outside FindByID uses a leftover value. A Nothing element makes the property access
        ''' throw.
        ''' </summary>
        Public Shared Function Find(locCSV As ClsCSVFeature) As Boolean

            If (locCSV.CSVFeatureName = i_IDToFind) Then
                Find = True
            Else
                Find = False
            End If
        End Function

        ''' <summary>
        ''' Null or empty input gives 0.0. On a parse error the message names this instance's
        ''' CSVFeatureName and 0.0 is returned, so a caller cannot tell a real zero from a failure.
        ''' </summary>
        Private Function ConvertToDouble(ByVal sValue As String) As Double
            Dim dValue As Double = 0.0
            Try
                If (String.IsNullOrEmpty(sValue)) Then
                    dValue = 0.0
                Else
                    ' Commas become dots and parsing then uses en-US rules, so "1,5" and "1.5"
                    ' both give 1.5. A value with both separators, such as "1.234,5", turns into
                    ' "1.234.5" and fails.
                    sValue = sValue.Replace(","c, "."c)
                    dValue = Convert.ToDouble(sValue, System.Globalization.CultureInfo.GetCultureInfo("en-US").NumberFormat)
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message & vbCrLf & vbCrLf & CSVFeatureName, "ClsCSVFeature - ConvertToDouble()")
            End Try
            Return dValue
        End Function
    End Class

End Namespace
