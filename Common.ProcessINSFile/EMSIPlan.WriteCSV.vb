' Turns features of an inspection plan into CSV lines: a geometry row per feature (PT, PT-C, BPT,
' CIR, SLT, HEX, PLN, OPR), often followed by an MST strategy line, and tolerance-group TG lines
' followed by their tolerance lines. The feature writers read the shared counters i_TGCount and
' i_MSTCount to build the TG, TXT and MST names in each row, and they advance only i_MSTCount.
' WriteTGLinesToCSVFile numbers its group from its iTG argument, so a TG line matches a feature
' row only when the caller passes the same number that i_TGCount held. Every method catches its
' own exceptions, shows them in a message box and reports the failure through its return value.
Imports Common.BasisKlassen
Imports Common.CommonEnumerations
Imports Common.Helper.NotifyPropertyChangedBase
Imports Common.Math
Imports Common.ProcessIPDFile
Imports Common.ProcessThePPCommands
Imports Common.SerializableCommentClasses
Imports System.Collections.ObjectModel
Imports System.IO
Imports System.Reflection
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Windows
Imports System.Xml.Serialization

Partial Public Class EMSIPlan
  Inherits ObservableCollection(Of IPlanCommand)
  Implements ICloneable

  ''' <summary>
  ''' Writes one feature as a blank line, a geometry row and, for some types, an MST line. Returns
  ''' True when it runs to the end. Returns False when a reference feature is skipped or an
  ''' exception is caught. IsWriteDimension decides whether the row carries TG and TXT references or
  ''' only the MST reference.
  ''' </summary>
  Private Shared Function WriteFeatureToCSVFile(ByRef SW As StreamWriter, EMSIPlanFeature As EMSIPlanFeature, Optional IsWriteDimension As Boolean = False) As Boolean
    Dim bRet As Boolean = False
    Try
      Dim sTELRILIN_AA As String = String.Empty


      ' The label is read by reflection from the concrete feature object, not from the wrapper, so
      ' any feature type with a readable Label property works here; pi is Nothing for the others.
      Dim pi As PropertyInfo = EMSIPlanFeature.Feature.GetType().GetProperty("Label")
      Dim sLbl As String = ""
      If (pi IsNot Nothing) AndAlso pi.CanRead Then
        sLbl = Convert.ChangeType(pi.GetValue(EMSIPlanFeature.Feature, Nothing), pi.PropertyType)
        ' The label must have at least 14 characters. Characters 12 and 13 (zero-based) become
        ' the suffix, so a label ending in "AA" at those positions gives "TELRILIN_AA". Shorter
        ' labels, or a feature without a readable Label property, leave sTELRILIN_AA empty.
        If sLbl.Length >= 14 Then
          sTELRILIN_AA = "TELRILIN_" & sLbl.Substring(12, 2)
        End If
      End If

      ' Example: with i_TGCount = 4 and i_MSTCount = 7 these give "TXT4", "TG4" and "MST7". The
      ' IsWriteDimension branch below decides which of them reach the row.
      Dim sTxt As String = "TXT" & i_TGCount
      Dim sTg As String = "TG" & i_TGCount
      Dim sMST As String = "MST" & i_MSTCount

      If String.IsNullOrEmpty(EMSIPlanFeature.Label) Then
        sTxt = ""
        sTg = ""
      End If
      ' A known feature with the same reflected label that is flagged as a location-dimension
      ' reference suppresses the write unless a dimension is being written. The early exit leaves
      ' bRet False, so the caller gets the same result as on an error.
      For Each cf As IPlanBasicFeature In i_Features

        If cf.Label = sLbl AndAlso (cf.IsReferenceForLocationDimension = True And (IsWriteDimension = False)) Then Exit Function
      Next

      ' Both branches keep sMST. Example: with IsWriteDimension False and i_MSTCount 7, the TG and
      ' TXT columns are empty and the row ends in ",MST7".
      If IsWriteDimension Then
        sTxt = "TXT" & i_TGCount
        sTg = "TG" & i_TGCount
      Else
        sTxt = ""
        sTg = ""
        sMST = "MST" & i_MSTCount
      End If

      If EMSIPlanFeature IsNot Nothing Then
        SW.WriteLine("")
        ' A FeatureType that matches no case writes only the blank line and still returns True.
        Select Case EMSIPlanFeature.FeatureType
          Case "POINT"
            ' CType throws if Feature holds another type; the Catch below then turns that into a
            ' False result.
            Dim EMSIPlanFeatPoint As EMSIPlanFeatPoint = CType(EMSIPlanFeature.Feature, EMSIPlanFeatPoint)
            If EMSIPlanFeatPoint IsNot Nothing Then
              ' With OPR set, its text goes out first as a line of its own and the row is tagged
              ' PT-C. That branch writes no MST line and does not advance i_MSTCount, although its
              ' row names sMST.
              If EMSIPlanFeatPoint.OPR Is Nothing Then
                ' Column order: label, X, Y, Z, I, J, K, seven empty columns, TG reference, layer,
                ' i_sThickness, two empty columns, TXT reference, MST reference.
                SW.WriteLine("PT," & EMSIPlanFeatPoint.Label &
                             "," & EMSIPlanFeatPoint.X & "," & EMSIPlanFeatPoint.Y & "," & EMSIPlanFeatPoint.Z &
                             "," & EMSIPlanFeatPoint.I & "," & EMSIPlanFeatPoint.J & "," & EMSIPlanFeatPoint.K &
                             ",,,,,,,," & sTg & "," & EMSIPlanFeatPoint.Layer & "," & i_sThickness & ",,," & sTxt &
                             "," & sMST)



                ' Only points whose label suffix gives "TELRILIN_AA" get a strategy line. The number
                ' after the MST name is the count of values that follow: 5 when RMEAS adds the
                ' reference pair, otherwise 3.
                If sTELRILIN_AA = "TELRILIN_AA" Then
                  Dim sMSTLine As String = "MST," & sMST
                  If Not String.IsNullOrEmpty(EMSIPlanFeatPoint.RMEAS) Then
                    ' Example: with RMEAS "P1" and sMST "MST7" the line reads
                    ' "MST,MST7,5,TELRILIN_AA,TELRILIN_OFFSET_PROBING_PT_AA,0.000,TELRILIN_MEASURE_REF,P1".
                    sMSTLine = sMSTLine & ",5,TELRILIN_AA,TELRILIN_OFFSET_PROBING_PT_AA,0.000,TELRILIN_MEASURE_REF," & EMSIPlanFeatPoint.RMEAS
                  Else
                    sMSTLine = sMSTLine & ",3,TELRILIN_AA,TELRILIN_OFFSET_PROBING_PT_AA,0.000"
                  End If
                  SW.WriteLine(sMSTLine)
                  ' The counter advances only after an MST line is written. A PT row without the
                  ' TELRILIN_AA suffix still names sMST, and the next feature gets the same MST
                  ' number.
                  i_MSTCount = i_MSTCount + 1
                End If

              Else
                SW.WriteLine(EMSIPlanFeatPoint.OPR)
                SW.WriteLine("PT-C," & EMSIPlanFeatPoint.Label &
                             "," & EMSIPlanFeatPoint.X & "," & EMSIPlanFeatPoint.Y & "," & EMSIPlanFeatPoint.Z &
                              "," & EMSIPlanFeatPoint.I & "," & EMSIPlanFeatPoint.J & "," & EMSIPlanFeatPoint.K &
                             ",,,,,,,," & sTg & "," & EMSIPlanFeatPoint.Layer & "," & i_sThickness & ",,," & sTxt &
                             "," & sMST)
              End If
            End If

          Case "EDGEPOINT"
            Dim EMSIPlanFeatEDGEPOINT As EMSIPlanFeatEDGEPOINT = CType(EMSIPlanFeature.Feature, EMSIPlanFeatEDGEPOINT)
            If EMSIPlanFeatEDGEPOINT IsNot Nothing Then
              ' BPT rows put a second vector (I2, J2, K2) after three empty columns. They end in
              ' six empty columns instead of an MST reference, and no MST line follows.
              SW.WriteLine("BPT," & EMSIPlanFeatEDGEPOINT.Label &
                           "," & EMSIPlanFeatEDGEPOINT.X & "," & EMSIPlanFeatEDGEPOINT.Y & "," & EMSIPlanFeatEDGEPOINT.Z &
                           "," & EMSIPlanFeatEDGEPOINT.I & "," & EMSIPlanFeatEDGEPOINT.J & "," & EMSIPlanFeatEDGEPOINT.K &
                           ",,,," & EMSIPlanFeatEDGEPOINT.I2 & "," & EMSIPlanFeatEDGEPOINT.J2 & "," & EMSIPlanFeatEDGEPOINT.K2 &
                           ",," & sTg & "," & EMSIPlanFeatEDGEPOINT.Layer & "," & i_sThickness & ",,," & sTxt &
                           ",,,,,,")
            End If

          Case "CIRCLE"
            Dim EMSIPlanFeatCIRCLE As EMSIPlanFeatCIRCLE = CType(EMSIPlanFeature.Feature, EMSIPlanFeatCIRCLE)
            If EMSIPlanFeatCIRCLE IsNot Nothing Then
              ' After K comes one empty column, then the diameter D, four empty columns and INNER.
              ' The direction I, J, K is repeated at the end of the row after the MST reference
              ' and two empty columns.
              SW.WriteLine("CIR," & EMSIPlanFeatCIRCLE.Label &
                           "," & EMSIPlanFeatCIRCLE.X & "," & EMSIPlanFeatCIRCLE.Y & "," & EMSIPlanFeatCIRCLE.Z &
                           "," & EMSIPlanFeatCIRCLE.I & "," & EMSIPlanFeatCIRCLE.J & "," & EMSIPlanFeatCIRCLE.K &
                           ",," & EMSIPlanFeatCIRCLE.D & ",,,,,INNER," & sTg & "," & EMSIPlanFeatCIRCLE.Layer & "," &
                           i_sThickness & ",,," & sTxt & "," & sMST &
                           ",,," & EMSIPlanFeatCIRCLE.I & "," & EMSIPlanFeatCIRCLE.J & "," & EMSIPlanFeatCIRCLE.K)
              ' The strategy line is written even when sTELRILIN_AA is empty, leaving that field
              ' blank. The five values match the count 5.
              SW.WriteLine("MST," & sMST & ",5," & sTELRILIN_AA & ",TELRILIN_OFFSET_PROBING_PT,0.300,TELRILIN_DIST_PLANE_PT,3.000")
              ' Each CIR, SLT and HEX row uses one MST number, so the next feature writes the next
              ' name.
              i_MSTCount = i_MSTCount + 1
            End If

          Case "RDSLOT"
            Dim EMSIPlanFeatRDSLOT As EMSIPlanFeatRDSLOT = CType(EMSIPlanFeature.Feature, EMSIPlanFeatRDSLOT)
            If EMSIPlanFeatRDSLOT IsNot Nothing Then
              ' RDSLOT and SQSLOT write the same SLT layout: FLAT, width W, length L and a second
              ' vector. Only the source type differs.
              SW.WriteLine("SLT," & EMSIPlanFeatRDSLOT.Label & "," & EMSIPlanFeatRDSLOT.X & "," & EMSIPlanFeatRDSLOT.Y &
                           "," & EMSIPlanFeatRDSLOT.Z & "," & EMSIPlanFeatRDSLOT.I & "," & EMSIPlanFeatRDSLOT.J &
                           "," & EMSIPlanFeatRDSLOT.K & ",FLAT" & "," & EMSIPlanFeatRDSLOT.W & "," & EMSIPlanFeatRDSLOT.L &
                           "," & EMSIPlanFeatRDSLOT.I2 & "," & EMSIPlanFeatRDSLOT.J2 & "," & EMSIPlanFeatRDSLOT.K2 &
                           ",INNER," & sTg &
                           "," & EMSIPlanFeatRDSLOT.Layer & "," & i_sThickness & ",,," & sTxt & "," & sMST)
              SW.WriteLine("MST," & sMST & ",5," & sTELRILIN_AA & ",TELRILIN_OFFSET_PROBING_PT,0.300,TELRILIN_DIST_PLANE_PT,3.000")
              i_MSTCount = i_MSTCount + 1
            End If

          Case "SQSLOT"
            Dim EMSIPlanFeatSQSLOT As EMSIPlanFeatSQSLOT = CType(EMSIPlanFeature.Feature, EMSIPlanFeatSQSLOT)
            If EMSIPlanFeatSQSLOT IsNot Nothing Then
              SW.WriteLine("SLT," & EMSIPlanFeatSQSLOT.Label & "," & EMSIPlanFeatSQSLOT.X & "," & EMSIPlanFeatSQSLOT.Y &
                           "," & EMSIPlanFeatSQSLOT.Z & "," & EMSIPlanFeatSQSLOT.I & "," & EMSIPlanFeatSQSLOT.J &
                           "," & EMSIPlanFeatSQSLOT.K & ",FLAT" & "," & EMSIPlanFeatSQSLOT.W & "," & EMSIPlanFeatSQSLOT.L &
                           "," & EMSIPlanFeatSQSLOT.I2 & "," & EMSIPlanFeatSQSLOT.J2 & "," & EMSIPlanFeatSQSLOT.K2 &
                           ",INNER," & sTg &
                           "," & EMSIPlanFeatSQSLOT.Layer & "," & i_sThickness & ",,," & sTxt & "," & sMST)
              SW.WriteLine("MST," & sMST & ",5," & sTELRILIN_AA & ",TELRILIN_OFFSET_PROBING_PT,0.300,TELRILIN_DIST_PLANE_PT,3.000")
              i_MSTCount = i_MSTCount + 1
            End If

          Case "POLYGON"
            Dim EMSIPlanFeatPOLYGON As EMSIPlanFeatPOLYGON = CType(EMSIPlanFeature.Feature, EMSIPlanFeatPOLYGON)
            ' L is derived from D by ComputeOuterDiameterForHexagon and goes into the column right
            ' after D.
            Dim L As String = ComputeOuterDiameterForHexagon(EMSIPlanFeatPOLYGON.D)
            If EMSIPlanFeatPOLYGON IsNot Nothing Then
              SW.WriteLine("HEX," & EMSIPlanFeatPOLYGON.Label & "," & EMSIPlanFeatPOLYGON.X & "," & EMSIPlanFeatPOLYGON.Y &
                           "," & EMSIPlanFeatPOLYGON.Z & "," & EMSIPlanFeatPOLYGON.I & "," & EMSIPlanFeatPOLYGON.J &
                           "," & EMSIPlanFeatPOLYGON.K & ",," & EMSIPlanFeatPOLYGON.D & "," & L &
                           "," & EMSIPlanFeatPOLYGON.I2 & "," & EMSIPlanFeatPOLYGON.J2 & "," & EMSIPlanFeatPOLYGON.K2 &
                           ",INNER," & sTg &
                           "," & EMSIPlanFeatPOLYGON.Layer & "," & i_sThickness & ",,," & sTxt & "," & sMST)
              SW.WriteLine("MST," & sMST & ",5," & sTELRILIN_AA & ",TELRILIN_OFFSET_PROBING_PT,0.300,TELRILIN_DIST_PLANE_PT,3.000")
              i_MSTCount = i_MSTCount + 1
            End If

        End Select
      End If
      ' Reached also when no case matched, so True means no exception, not that a row was written.
      bRet = True
    Catch ex As Exception
      ' Lines already written before the exception stay in the stream; only the return value
      ' signals the failure.
      MessageBox.Show(ex.Message, "WriteFeatureToCSVFile", _
                      MessageBoxButton.OK, MessageBoxImage.Exclamation)
    End Try
    Return bRet
  End Function

  ''' <summary>
  ''' Writes constructed features. A PLANE of type CAST becomes a PLN row that takes its position
  ''' and vector from the first referenced feature. A POINT of type PROJ becomes an OPR line naming
  ''' the first two references, followed by a short PT-C line. Every other combination writes only
  ''' the blank line. It returns the same results as WriteFeatureToCSVFile.
  ''' </summary>
  Private Shared Function WriteCFEATToCSVFile(ByRef SW As StreamWriter,
                                                  EMSIPlanCFEAT As EMSIPlanCFEAT,
                                                  Optional IsWriteDimension As Boolean = False) As Boolean
    Dim bRet As Boolean = False
    Try
      Dim sTELRILIN_AA As String = String.Empty
      Dim sTxt As String = "TXT" & i_TGCount
      Dim sTg As String = "TG" & i_TGCount
      Dim sMST As String = "MST" & i_MSTCount

      If String.IsNullOrEmpty(EMSIPlanCFEAT.Label) Then
      End If
      ' A constructed feature that is a location-dimension reference is skipped unless a dimension
      ' is being written; the result is then False.
      If EMSIPlanCFEAT.IsReferenceForLocationDimension AndAlso
         (IsWriteDimension = False) Then
        Exit Function
      End If

      If EMSIPlanCFEAT IsNot Nothing Then
        SW.WriteLine("")
        Select Case EMSIPlanCFEAT.FeatureType
          Case "PLANE"
            Select Case EMSIPlanCFEAT.ConstType
              Case "CAST"
                If EMSIPlanCFEAT.ReferencedFeatureList IsNot Nothing Then
                  If EMSIPlanCFEAT.ReferencedFeatureList.Count > 0 Then
                    Dim EMSIPlanCFEAT2 As EMSIPlanCFEAT = TryCast(EMSIPlanCFEAT.ReferencedFeatureList(0), EMSIPlanCFEAT)
                    ' Only the first referenced entry counts. If TryCast gives Nothing, no PLN row
                    ' is written and the block holds just the blank line.
                    Dim refFeat As EMSIPlanFeature = TryCast(EMSIPlanCFEAT.ReferencedFeatureList(0), EMSIPlanFeature)
                    If refFeat IsNot Nothing Then

                      With refFeat
                        ' The label comes from the constructed feature; X to K and Layer come from
                        ' the referenced one. The TG, TXT and MST columns stay empty.
                        SW.WriteLine("PLN," & EMSIPlanCFEAT.Label &
                                     "," & .X & "," & .Y & "," & .Z &
                                     "," & .I & "," & .J & "," & .K &
                                     ",,,,,,,,,," & .Layer & "," & i_sThickness & ",,,,,,,")
                      End With
                    End If
                  End If
                End If
            End Select

          Case "POINT"
            Select Case EMSIPlanCFEAT.ConstType
              Case "PROJ"
                If EMSIPlanCFEAT.ReferencedFeatureList IsNot Nothing Then
                  ' Needs at least two references, and the count field is fixed at 2. Example:
                  ' "OPR,P3,PROJ,2,P1,PL1" followed by "PT-C,P3".
                  If EMSIPlanCFEAT.ReferencedFeatureList.Count > 1 Then
                    SW.WriteLine("OPR," & EMSIPlanCFEAT.Label & ",PROJ,2," & EMSIPlanCFEAT.ReferencedFeatureList(0).Label & "," & EMSIPlanCFEAT.ReferencedFeatureList(1).Label)
                    SW.WriteLine("PT-C," & EMSIPlanCFEAT.Label)
                  End If
                End If

            End Select

        End Select
      End If
      bRet = True
    Catch ex As Exception
      MessageBox.Show(ex.Message, "WriteFeatureToCSVFile", _
                      MessageBoxButton.OK, MessageBoxImage.Exclamation)
    End Try
    Return bRet
  End Function

  ''' <summary>
  ''' Collects column items and tolerance lines through AddAxisToTG, choosing the axes by feature
  ''' type. It then writes a TG line numbered iTG and the tolerance lines to SW and/or stores them
  ''' in TG; either target may be Nothing.
  ''' </summary>
  Public Shared Function WriteTGLinesToCSVFile(ByRef SW As StreamWriter, ByVal DimensionAxisList As List(Of EMSIPlanDimensionAxis), ByVal sReferenceFeatureType As String, ByRef TG As ProcessINSFile.CSV_TG, ByVal iTG As Integer, Optional FeatureID As String = "") As Boolean
    Dim bRet As Boolean = False

    Try
      Dim csvTolLineList As New List(Of String)
      Dim csvLineItemsList As New List(Of String)
      ' An AUTO axis takes precedence: when present it is passed for every column of point,
      ' circle, polygon and slot features.
      Dim datumA As EMSIPlanDimensionAxis = GetSelectedDimensionAxis("AUTO", DimensionAxisList)

      Select Case sReferenceFeatureType

        Case "POINT", "EDGEPOINT"
          If (datumA IsNot Nothing) Then

            EMSIPlan.AddAxisToTG(csvLineItemsList, csvTolLineList, "X", datumA)
            EMSIPlan.AddAxisToTG(csvLineItemsList, csvTolLineList, "Y", datumA)
            EMSIPlan.AddAxisToTG(csvLineItemsList, csvTolLineList, "Z", datumA)
            EMSIPlan.AddAxisToTG(csvLineItemsList, csvTolLineList, "P", datumA)

          Else
            ' Without AUTO, an RT axis, or else a T axis, fills the shared tolerance strings for
            ' every axis before the AddAxisToTG calls below. Only then is the P column added.
            Dim datumRT As EMSIPlanDimensionAxis = GetSelectedDimensionAxis("RT", DimensionAxisList)
            Dim datumT As EMSIPlanDimensionAxis = GetSelectedDimensionAxis("T", DimensionAxisList)

            If datumRT Is Nothing And datumT IsNot Nothing Then
              datumRT = datumT
            End If
            If datumRT IsNot Nothing Then
              ' N3 follows the current culture: an LTol of 0.1 gives "0.100", or "0,100" under a
              ' German culture.
              XAxisLTol = CDbl(datumRT.LTol).ToString("N3")
              XAxisUTol = CDbl(datumRT.UTol).ToString("N3")
              YAxisLTol = CDbl(datumRT.LTol).ToString("N3")
              YAxisUTol = CDbl(datumRT.UTol).ToString("N3")
              ZAxisLTol = CDbl(datumRT.LTol).ToString("N3")
              ZAxisUTol = CDbl(datumRT.UTol).ToString("N3")
              DAxisLTol = CDbl(datumRT.LTol).ToString("N3")
              DAxisUTol = CDbl(datumRT.UTol).ToString("N3")
              LAxisLTol = CDbl(datumRT.LTol).ToString("N3")
              LAxisUTol = CDbl(datumRT.UTol).ToString("N3")
              TAxisLTol = CDbl(datumRT.LTol).ToString("N3")
              TAxisUTol = CDbl(datumRT.UTol).ToString("N3")
              MAxisLTol = CDbl(datumRT.LTol).ToString("N3")
              MAxisUTol = CDbl(datumRT.UTol).ToString("N3")
            End If
            ' X, Y and Z are looked up by their own names; a missing axis passes Nothing to
            ' AddAxisToTG.
            Dim datum As EMSIPlanDimensionAxis = GetSelectedDimensionAxis("X", DimensionAxisList)

            EMSIPlan.AddAxisToTG(csvLineItemsList, csvTolLineList, "X", datum)
            EMSIPlan.AddAxisToTG(csvLineItemsList, csvTolLineList, "Y", GetSelectedDimensionAxis("Y", DimensionAxisList))
            EMSIPlan.AddAxisToTG(csvLineItemsList, csvTolLineList, "Z", GetSelectedDimensionAxis("Z", DimensionAxisList))
            If Not (datumRT Is Nothing) Then
              EMSIPlan.AddAxisToTG(csvLineItemsList, csvTolLineList, "P", datumRT)
            End If
          End If

        Case "CIRCLE", "POLYGON"
          ' Schnittpunkt und Durchmesser werden wie beim Punkt behandelt mit der Ausnahme,
          ' dass bei der Existenz einer AUTO-Achse, für Durchmesser auch eine AUTO-Spalte eingefügt wird
          If (datumA IsNot Nothing) Then

            EMSIPlan.AddAxisToTG(csvLineItemsList, csvTolLineList, "X", datumA)
            EMSIPlan.AddAxisToTG(csvLineItemsList, csvTolLineList, "Y", datumA)
            EMSIPlan.AddAxisToTG(csvLineItemsList, csvTolLineList, "Z", datumA)
            EMSIPlan.AddAxisToTG(csvLineItemsList, csvTolLineList, "B", datumA)

          Else
            EMSIPlan.AddAxisToTG(csvLineItemsList, csvTolLineList, "X", GetSelectedDimensionAxis("X", DimensionAxisList))
            EMSIPlan.AddAxisToTG(csvLineItemsList, csvTolLineList, "Y", GetSelectedDimensionAxis("Y", DimensionAxisList))
            EMSIPlan.AddAxisToTG(csvLineItemsList, csvTolLineList, "Z", GetSelectedDimensionAxis("Z", DimensionAxisList))
            ' The diameter column is added as B but its tolerance comes from the axis named D.
            EMSIPlan.AddAxisToTG(csvLineItemsList, csvTolLineList, "B", GetSelectedDimensionAxis("D", DimensionAxisList))
          End If


        Case "RDSLOT", "SQSLOT"
          ' Im Gegensatz zu CIRCLE und POLYGON folgt auf das D für Durchmesser ein optionalesL für Länge
          If (datumA IsNot Nothing) Then

            EMSIPlan.AddAxisToTG(csvLineItemsList, csvTolLineList, "X", datumA)
            EMSIPlan.AddAxisToTG(csvLineItemsList, csvTolLineList, "Y", datumA)
            EMSIPlan.AddAxisToTG(csvLineItemsList, csvTolLineList, "Z", datumA)
            EMSIPlan.AddAxisToTG(csvLineItemsList, csvTolLineList, "B", datumA)
            EMSIPlan.AddAxisToTG(csvLineItemsList, csvTolLineList, "L", datumA)

          Else
            EMSIPlan.AddAxisToTG(csvLineItemsList, csvTolLineList, "X", GetSelectedDimensionAxis("X", DimensionAxisList))
            EMSIPlan.AddAxisToTG(csvLineItemsList, csvTolLineList, "Y", GetSelectedDimensionAxis("Y", DimensionAxisList))
            EMSIPlan.AddAxisToTG(csvLineItemsList, csvTolLineList, "Z", GetSelectedDimensionAxis("Z", DimensionAxisList))
            EMSIPlan.AddAxisToTG(csvLineItemsList, csvTolLineList, "B", GetSelectedDimensionAxis("D", DimensionAxisList))
            EMSIPlan.AddAxisToTG(csvLineItemsList, csvTolLineList, "L", GetSelectedDimensionAxis("L", DimensionAxisList))
          End If


        ' The evaluation rule for FeatureID decides which single column gets the first dimension
        ' axis; the others get Nothing. If the rule is Nothing, no items are added and no TG line
        ' is written.
        Case "MID"
          Dim s_Auswertevorschrift As String = Nothing
          s_Auswertevorschrift = GetAuswertevorschrift(FeatureID)
          If s_Auswertevorschrift IsNot Nothing Then

            Dim datum As EMSIPlanDimensionAxis = Nothing

            If DimensionAxisList IsNot Nothing Then
              If DimensionAxisList.Count > 0 Then
                ' Takes the first entry regardless of its Axis name.
                datum = DimensionAxisList(index:=0)
              End If
            End If

            Select Case s_Auswertevorschrift
              Case "X"
                EMSIPlan.AddAxisToTG(csvLineItemsList, csvTolLineList, "X", datum)
                EMSIPlan.AddAxisToTG(csvLineItemsList, csvTolLineList, "Y", Nothing)
                EMSIPlan.AddAxisToTG(csvLineItemsList, csvTolLineList, "Z", Nothing)
              Case "Y"
                EMSIPlan.AddAxisToTG(csvLineItemsList, csvTolLineList, "X", Nothing)
                EMSIPlan.AddAxisToTG(csvLineItemsList, csvTolLineList, "Y", datum)
                EMSIPlan.AddAxisToTG(csvLineItemsList, csvTolLineList, "Z", Nothing)
              Case "Z"
                EMSIPlan.AddAxisToTG(csvLineItemsList, csvTolLineList, "X", Nothing)
                EMSIPlan.AddAxisToTG(csvLineItemsList, csvTolLineList, "Y", Nothing)
                EMSIPlan.AddAxisToTG(csvLineItemsList, csvTolLineList, "Z", datum)
                ' Only the Z rule adds an E column for MID features.
                EMSIPlan.AddAxisToTG(csvLineItemsList, csvTolLineList, "E", Nothing)
              Case Else
                EMSIPlan.AddAxisToTG(csvLineItemsList, csvTolLineList, "X", Nothing)
                EMSIPlan.AddAxisToTG(csvLineItemsList, csvTolLineList, "Y", Nothing)
                EMSIPlan.AddAxisToTG(csvLineItemsList, csvTolLineList, "Z", Nothing)
            End Select
          End If

        ' DISTANCE always produces the four columns X, Y, Z and E. A rule of "L" places the axis
        ' in the E column.
        Case "DISTANCE"
          Dim s_Auswertevorschrift As String = Nothing
          s_Auswertevorschrift = GetAuswertevorschrift(FeatureID)
          If s_Auswertevorschrift IsNot Nothing Then

            Dim datum As EMSIPlanDimensionAxis = Nothing

            If DimensionAxisList IsNot Nothing Then
              If DimensionAxisList.Count > 0 Then
                datum = DimensionAxisList(index:=0)
              End If
            End If

            Select Case s_Auswertevorschrift
              Case "X"
                EMSIPlan.AddAxisToTG(csvLineItemsList, csvTolLineList, "X", datum)
                EMSIPlan.AddAxisToTG(csvLineItemsList, csvTolLineList, "Y", Nothing)
                EMSIPlan.AddAxisToTG(csvLineItemsList, csvTolLineList, "Z", Nothing)
                EMSIPlan.AddAxisToTG(csvLineItemsList, csvTolLineList, "E", Nothing)
              Case "Y"
                EMSIPlan.AddAxisToTG(csvLineItemsList, csvTolLineList, "X", Nothing)
                EMSIPlan.AddAxisToTG(csvLineItemsList, csvTolLineList, "Y", datum)
                EMSIPlan.AddAxisToTG(csvLineItemsList, csvTolLineList, "Z", Nothing)
                EMSIPlan.AddAxisToTG(csvLineItemsList, csvTolLineList, "E", Nothing)
              Case "Z"
                EMSIPlan.AddAxisToTG(csvLineItemsList, csvTolLineList, "X", Nothing)
                EMSIPlan.AddAxisToTG(csvLineItemsList, csvTolLineList, "Y", Nothing)
                EMSIPlan.AddAxisToTG(csvLineItemsList, csvTolLineList, "Z", datum)
                EMSIPlan.AddAxisToTG(csvLineItemsList, csvTolLineList, "E", Nothing)
              Case "L"
                EMSIPlan.AddAxisToTG(csvLineItemsList, csvTolLineList, "X", Nothing)
                EMSIPlan.AddAxisToTG(csvLineItemsList, csvTolLineList, "Y", Nothing)
                EMSIPlan.AddAxisToTG(csvLineItemsList, csvTolLineList, "Z", Nothing)
                EMSIPlan.AddAxisToTG(csvLineItemsList, csvTolLineList, "E", datum)
              Case Else
                EMSIPlan.AddAxisToTG(csvLineItemsList, csvTolLineList, "X", Nothing)
                EMSIPlan.AddAxisToTG(csvLineItemsList, csvTolLineList, "Y", Nothing)
                EMSIPlan.AddAxisToTG(csvLineItemsList, csvTolLineList, "Z", Nothing)
                EMSIPlan.AddAxisToTG(csvLineItemsList, csvTolLineList, "E", Nothing)
            End Select
          End If

      End Select

      Dim tgStatement As String
      ' Example: iTG = 3 with items a, b, c gives "TG,TG3,3,a,b,c". The third field is the item
      ' count. Tolerance lines below are written even when there are no items.
      If csvLineItemsList.Count > 0 Then
        tgStatement = "TG,TG" & iTG & "," & csvLineItemsList.Count
        For Each s As String In csvLineItemsList
          tgStatement = tgStatement & "," & s
        Next

        If Not SW Is Nothing Then SW.WriteLine(tgStatement)
        If Not TG Is Nothing Then TG.CSVInputLine = tgStatement
      End If

      For Each s As String In csvTolLineList
        If Not SW Is Nothing Then SW.WriteLine(s)
        ' Each tolerance line is parsed back into a CSV_TOL with default settings. A TG whose
        ' TolItems is Nothing raises an exception, which the Catch reports.
        If Not TG Is Nothing Then TG.TolItems.Add(New ProcessINSFile.CSV_TOL(s, New ProcessINSFile.oCSVSettings()))
      Next
      bRet = True
    Catch ex As Exception
      MessageBox.Show(ex.Message, "WriteTGLinesToCSVFile", _
                      MessageBoxButton.OK, MessageBoxImage.Exclamation)
    End Try
    Return bRet
  End Function

  ''' <summary>
  ''' Returns the first axis whose Axis equals sAxis, or Nothing if none does. A Nothing list raises
  ''' an exception that is shown in a message box, and Nothing is returned.
  ''' </summary>
  Public Shared Function GetSelectedDimensionAxis(ByVal sAxis As String, ByRef DimensionAxisList As List(Of EMSIPlanDimensionAxis)) As EMSIPlanDimensionAxis
    Dim dRet As EMSIPlanDimensionAxis = Nothing
    Try
      For Each d As EMSIPlanDimensionAxis In DimensionAxisList
        If d.Axis = sAxis Then
          dRet = d
          Exit For
        End If
      Next
    Catch ex As Exception
      MessageBox.Show(ex.Message, "GetSelectedDimensionAxis", _
                      MessageBoxButton.OK, MessageBoxImage.Exclamation)
    End Try
    Return dRet
  End Function
End Class
