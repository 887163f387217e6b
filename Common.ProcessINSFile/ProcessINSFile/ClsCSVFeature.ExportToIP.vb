' Writes one CSV feature as a single measurement statement line to an open writer, then an
' optional report comment line, then hands the same writer to Write_TGToIPFile. The statement
' keyword and its trailing values are chosen in three tiers. The role name is used when the OPR
' has an operation type, otherwise the measurement strategy name, otherwise the company setting
' together with the PCD feature type. Most branches reuse one shared part holding the name,
' position and vector, plus an optional RMEAS suffix. NegateText supports the flipped-vector case
' by toggling a leading minus sign on the text values.
Option Explicit On
Option Strict On

Imports System.IO
Imports System.Windows

Imports Common.CommonEnumerations
Imports Common.Math
Imports Common.ProcessIPDFile
Imports Common.Resources.Resources

Imports SWF = System.Windows.Forms

Imports Common.BasisKlassen.BasisKlassen

Namespace ProcessINSFile
#Region "Partial Definitions"

    Partial Public Class ClsCSVFeature

        ''' <summary>
        ''' Returns True only after the statement, the comment and Write_TGToIPFile have all run
        ''' without an exception. An unlisted strategy returns False before anything is written. Any
        ''' exception is shown in a message box and also yields False, while lines already written
        ''' stay in the stream.
        ''' </summary>
        Public Function ExportToIP(ByRef SW As StreamWriter, Defaults As Class_IPExport_Defaults, Optional ByVal sRMEAS_ID As String = "") As Boolean
            Dim returnValue As Boolean = False
            Try
                SW.Flush()
                'Erzeugung des entsprechenden Features
                Dim sTemp As String = "FEAT" & "/"
                Dim sAddExport4RMeas As String = ""
                ' With sRMEAS_ID "7" the suffix becomes ",RMEASX(7),RMEASY(7),RMEASZ(7)". When the
                ' ID is empty, no suffix is added and each statement ends straight after its own
                ' values.
                If Not String.IsNullOrEmpty(sRMEAS_ID) Then
                    sAddExport4RMeas = ",RMEASX(" & sRMEAS_ID & "),RMEASY(" & sRMEAS_ID & "),RMEASZ(" & sRMEAS_ID & ")"
                End If
                Dim sVec As String = I & "," & J & "," & K
                ' Flipped features write the negated unflipped vector. The sign is toggled as
                ' text, so unflipped 0,0,1 becomes "-0,-0,-1".
                If Me.IsMarkedForFlipVector Then
                    sVec = NegateText(Me.IUnflipped) & "," & NegateText(Me.JUnflipped) & "," & NegateText(Me.KUnflipped)
                End If
                ' The leading comma lets branches append this directly after the keyword, e.g.
                ' "FEAT/POINT,P1,10,20,30,0,0,1". Every branch except the corner-point and
                ' corner-plane cases uses it or its parts.
                Dim sCommon As String = "," & CSVFeatureName & "," & X & "," & Y & "," & Z & "," & sVec

                ' The role-name tier takes precedence: once the operation type is set, MST and the
                ' company setting are not consulted.
                If Me.OPR.OperationType IsNot Nothing Then
                    Select Case RoleName
                        Case "TELRILIN_CUT_PT"
                            Dim oTempPT As New WAI.Point
                            Dim oAxis As New WAI.Vektor3, dOffset As Double = 0
                            ' If several pairs have the TELRILIN_FORM_PT1 role, the last one wins. If
                            ' there is none, the point and axis keep their default values.
                            For Each oItem As oPair In OPR.Pairs
                                If String.Equals(oItem.RoleName, "TELRILIN_FORM_PT1") Then
                                    With DirectCast(oItem, oPair).CSVFeature
                                        oAxis = New WAI.Vektor3(CDbl(.I), CDbl(.J), CDbl(.K))
                                        Dim Reference As New WAI.Point(CDbl(Me.X), CDbl(Me.Y), CDbl(Me.Z))
                                        ' The offset is read from the MST of the operation's own
                                        ' CSVFeature. If CDbl cannot convert it, or any of the
                                        ' coordinates, the exception lands in the Catch and the
                                        ' method returns False.
                                        dOffset = CDbl(Me.OPR.CSVFeature.MST.FindParamValueByRolename("TELRILIN_OFFSET_PROBING_PT"))

                                        ' The point is moved from this feature's X,Y,Z along the
                                        ' form point's axis, e.g. 10,0,0 with axis 0,0,1 and
                                        ' offset 2 gives 10,0,2.
                                        oTempPT = Reference + (oAxis * dOffset)
                                    End With
                                End If
                            Next

                            sTemp = sTemp & "EDGEPOINT," & CSVFeatureName & "," &
                                    oTempPT.X.ToString("F3") & "," &
                                    oTempPT.Y.ToString("F3") & "," &
                                    oTempPT.Z.ToString("F3")
                            ' The form point's axis is written with five decimals, followed by
                            ' this feature's own I,J,K rather than sVec. Flipping therefore does
                            ' not change this statement's second vector.
                            sTemp = sTemp & "," & oAxis.I.ToString("F5") & "," & oAxis.J.ToString("F5") & "," & oAxis.K.ToString("F5") & "," & I & "," & J & "," & K & sAddExport4RMeas & ";"
                        Case "TELRILIN_CORNER_PLN"
                            ' Here sTemp is replaced instead of appended, so the statement starts
                            ' with "GENCFEAT" rather than "FEAT/". The corner-point case below
                            ' does the same with "CFEAT".
                            sTemp = "GENCFEAT" & "/PLANE" & sCommon & ",1.00000,0.00000,0.00000,0.00000,0.00000,0.00000;"
                        Case "TELRILIN_CORNER_PT"
                            ' sRMEAS_ID is inserted unchanged, so an empty ID yields
                            ' "CFEAT/POINT,name,INTER,;".
                            sTemp = "CFEAT" & "/POINT," & CSVFeatureName & ",INTER," & sRMEAS_ID & ";"
                        Case Else
                            sTemp = sTemp & "POINT" & sCommon & sAddExport4RMeas & ";"
                    End Select

                Else
                    If MST IsNot Nothing Then

                        Select Case MST.StrategyName
                            Case "TELRILIN_AA", "TELRILIN_AC" : sTemp = sTemp & "POINT" & sCommon & sAddExport4RMeas & ";"
                            Case "TELRILIN_LA", "TELRILIN_LB", "TELRILIN_LC", "TELRILIN_LD", "TELRILIN_LE", "TELRILIN_LF", "TELRILIN_LG"
                                'Falls Normteil vorhanden
                                If Me.Normteil Is Nothing Then
                                    Select Case MST.StrategyName
                                        Case "TELRILIN_LC" : sTemp = sTemp & "SPHERE" & sCommon & "," & Var1 & sAddExport4RMeas & ";"
                                        Case "TELRILIN_LE" : sTemp = sTemp & "CIRCLE" & sCommon & "," & Var1 & sAddExport4RMeas & ";"
                                        Case Else : sTemp = sTemp & "POINT" & sCommon & sAddExport4RMeas & ";"
                                    End Select
                                Else
                                    Select Case Me.Normteil.Typ
                                        Case NORMTEILTYP.UNBEKANNT, NORMTEILTYP.GEWINDE
                                            sTemp = sTemp & "CIRCLE" & sCommon & "," & Var1 & sAddExport4RMeas & ";"
                                        Case NORMTEILTYP.GEWINDESTIFT
                                            Dim dH As Double = Me.Normteil.Gewindestift.H
                                            ' The height is written negated through CStr, so H
                                            ' 12.5 appears as "-12.5" after the diameter.
                                            sTemp = sTemp & "CYLINDER" & sCommon & "," &
                                                    Me.Normteil.Gewindestift.D & "," & CStr(-dH) & sAddExport4RMeas & ";"
                                        Case NORMTEILTYP.KEGEL
                                            Dim dT As Double = Me.Normteil.Kegel.T, dH As Double = Me.Normteil.Kegel.H,
                                                dR As Double = Me.Normteil.Kegel.R, dLaenge As Double
                                            ' The cone length is the sum of the three Kegel
                                            ' values, e.g. T 2, H 3, R 1 gives 6, written after D1
                                            ' and D2.
                                            dLaenge = dT + dH + dR
                                            sTemp = sTemp & "CONE" & sCommon & "," &
                                                    Me.Normteil.Kegel.D1 & "," & Me.Normteil.Kegel.D2 & "," & CStr(dLaenge) & sAddExport4RMeas & ";"
                                        Case NORMTEILTYP.KUGEL
                                            sTemp = sTemp & "SPHERE" & sCommon & "," & Me.Normteil.Kugel.D & sAddExport4RMeas & ";"
                                        Case NORMTEILTYP.ZYLINDER
                                            Dim dH As Double = Me.Normteil.Zylinder.H
                                            sTemp = sTemp & "CYLINDER" & sCommon & "," &
                                                    Me.Normteil.Zylinder.D & "," & CStr(-dH) & sAddExport4RMeas & ";"
                                        Case Else
                                    End Select
                                End If

                            Case "TELRILIN_CA", "TELRILIN_CB", "TELRILIN_CD"
                                sTemp = sTemp & "CIRCLE" & sCommon & "," & Var1 & sAddExport4RMeas & ";"

                            Case "TELRILIN_HA", "TELRILIN_HB", "TELRILIN_HD"
                                sTemp = sTemp & "CIRCLE" & sCommon & "," & Var1 & sAddExport4RMeas & ";"

                            Case "TELRILIN_DG", "TELRILIN_DH", "TELRILIN_DI", "TELRILIN_IG", "TELRILIN_IH", "TELRILIN_II"
                                sTemp = sTemp & "RDSLOT" & sCommon & "," & I1 & "," & J1 & "," & K1 & "," & Var1 & "," & Var2 & sAddExport4RMeas & ";"
                            Case "TELRILIN_EG", "TELRILIN_EH", "TELRILIN_EI"
                                sTemp = sTemp & "SQSLOT" & sCommon & "," & I1 & "," & J1 & "," & K1 & "," & Var1 & "," & Var2 & sAddExport4RMeas & ";"
                            Case "TELRILIN_GA", "TELRILIN_GB", "TELRILIN_GD"
                                Dim oTempPT As PCDLRN.PointData
                                ' The vector returned by GetRotatedVectorForHexagon is written
                                ' with five decimals after the shared part. A fixed count of 6
                                ' follows the Var1 value.
                                oTempPT = GetRotatedVectorForHexagon(Me, 30.0)

                                sTemp = sTemp & "POLYGON" & sCommon & ","
                                sTemp = sTemp & oTempPT.I.ToString("F5") & "," & oTempPT.J.ToString("F5") & "," & oTempPT.K.ToString("F5")
                                sTemp = sTemp & "," & Var1 & ",6" & sAddExport4RMeas & ";"
                            Case Else
                                ' Leaving from inside the Try skips the write, the comment and
                                ' Write_TGToIPFile, and shows no message.
                                Return False
                        End Select
                    Else
                        ' Without MST, only DALRODEX and VALVIVIA are handled. Any other company
                        ' throws, which the Catch reports before returning False.
                        Select Case Me.Parent.CSVSettings.Firma
                            Case ENUM_COMPANIES.DALRODEX, ENUM_COMPANIES.VALVIVIA
                                Select Case Me.PCDFeatureFeatureType
                                    ' Each pair of numeric feature types maps to the same keyword.
                                    ' The slot and ellipse forms add the second vector I1,J1,K1
                                    ' and both Var1 and Var2.
                                    Case CType(602, PCDLRN.OBTYPE), CType(640, PCDLRN.OBTYPE) : sTemp = sTemp & "POINT" & sCommon & sAddExport4RMeas & ";"
                                    Case CType(612, PCDLRN.OBTYPE), CType(648, PCDLRN.OBTYPE) : sTemp = sTemp & "CIRCLE" & sCommon & "," & Var1 & sAddExport4RMeas & ";"
                                    Case CType(618, PCDLRN.OBTYPE), CType(650, PCDLRN.OBTYPE) : sTemp = sTemp & "RDSLOT" & sCommon & "," & I1 & "," & J1 & "," & K1 & "," & Var1 & "," & Var2 & sAddExport4RMeas & ";"
                                    Case CType(619, PCDLRN.OBTYPE), CType(651, PCDLRN.OBTYPE) : sTemp = sTemp & "SQSLOT" & sCommon & "," & I1 & "," & J1 & "," & K1 & "," & Var1 & "," & Var2 & sAddExport4RMeas & ";"
                                    Case CType(621, PCDLRN.OBTYPE), CType(649, PCDLRN.OBTYPE) : sTemp = sTemp & "ELLIPSE" & sCommon & "," & I1 & "," & J1 & "," & K1 & "," & Var1 & "," & Var2 & sAddExport4RMeas & ";"
                                    Case Else : Throw New Exception("Not yet supported - " & PCDFeatureFeatureType.ToString())
                                End Select
                            Case Else : Throw New Exception("Not yet supported - " & Me.Parent.CSVSettings.Firma.ToString())
                        End Select
                    End If
                End If
                ' The whole statement is written as one line; all branches that reach here have
                ' ended it with a semicolon.
                SW.WriteLine(sTemp)

                'Comment verwenden
                SW.Flush()
                ' The comment line is written only when TXT and its Items exist and hold at least
                ' one entry.
                If TXT IsNot Nothing AndAlso TXT.Items IsNot Nothing AndAlso TXT.Items.Count > 0 Then
                    Dim sT As String = "COMMENT/REPT,"
                    ' A Visual Basic literal "\n" is the two characters backslash and n, not a
                    ' line break. Items "A" and "B" therefore become "{A\nB}", and the comment
                    ' stays on one line.
                    sT = sT & "{" & String.Join("\n", TXT.Items) & "}," & " COMMENT1 "
                    ' The comment is keyed by the default LocationDimensionID and the feature
                    ' name, e.g. "LOC1_P1".
                    sT = sT & Defaults.LocationDimensionID & "_" & CSVFeatureName & ";"
                    SW.WriteLine(sT)
                    SW.Flush()
                End If

                ' This call is reached only after the statement has been written, so its output
                ' always follows this feature's lines.
                Write_TGToIPFile(SW, Defaults, CSVFeatureName)

                returnValue = True
            Catch ex As Exception
                MessageBox.Show(ex.Message, "ClsCSVFeature - ExportToIP()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
            Return returnValue
        End Function

        ''' <summary>
        ''' Only a leading hyphen is removed, using an ordinal check. Nothing is treated as empty,
        ''' so Nothing returns "-", "-0.5" returns "0.5" and "0" returns "-0".
        ''' </summary>
        Private Shared Function NegateText(ByVal sValue As String) As String
            sValue = If(sValue, "")
            If sValue.StartsWith("-", StringComparison.Ordinal) Then Return sValue.Substring(1)
            Return "-" & sValue
        End Function

    End Class

#End Region 'Partial Definitions
End Namespace
