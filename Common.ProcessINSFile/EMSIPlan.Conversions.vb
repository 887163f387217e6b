' Turns features of an EMSIPlan into VW commands (VW_CA, VW_CB, VW_DG, VW_GA, VW_Point), choosing
' the target type from the two-letter code at positions 12–13 of each label. It also holds
' reflection helpers that mirror or round plan objects, and a plane lookup by label. Both public
' converters walk the plan, find the source object and take its index in IPCommands. They then
' call Convert_EMSPlanFeature_To_VWFeature, which builds the ClsVWFeature, removes the source
' object and its location dimension, and returns the feature. The caller inserts the new command
' at the source's old index. They read i_Features, i_TGCount and i_sThickness, which are defined
' outside these methods, and every method shows an error in a MessageBox and swallows it.
Imports System.Text
Imports System.Windows
Imports System.Reflection
Imports System.Collections.ObjectModel
Imports Common.BasisKlassen.clsEventrecorder
Imports Common.CommonEnumerations
Imports Common.ProcessIPDFile.ProcessIPDFile
Imports Common.ProcessThePPCommands.ProcessThePPCommands
Imports Common.ProcessINSFile.ProcessINSFile
Imports Common.PCDWrapper.PCDWrapper
Imports Common.SerializableCommentClasses
Imports Common.ProcessINSFile.ENUM_TYPE
Imports Common.Math.WAI.Structures
Imports Common.Math.WAI.Math
Imports Common.Math.CalculationFunctions

Partial Public Class EMSIPlan
    Inherits ObservableCollection(Of IPlanCommand)
    Implements ICloneable

    ''' <summary>
    ''' Function converts IP Pierce Point Features to VWM compatible features
    ''' </summary>
    ''' <param name="LocPlan"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Convert_PiercePoints_To_VWMPLochDunkelgrün(ByRef LocPlan As EMSIPlan) As Boolean
        ' Replaces PIERCE or PROJ constructed points, built from a PLANE and a hole or slot
        ' feature, with a VW_CB or VW_DG command. The command's theoretical position is set to
        ' where the feature's axis line meets the plane, and its plane vector is taken from the
        ' plane.
        Dim bRetVal As Boolean = False
        Try
            Dim DeleteList As New List(Of IPlanCommand)
            Dim sType As String = Nothing

            ' The loop reads LocPlan itself but inserts and removes in LocPlan.IPCommands.
            For Each pnCmd As IPlanCommand In LocPlan
                If pnCmd.IType = CFEAT Then
                    Dim CurrentCfeat As EMSIPlanCFEAT = CType(pnCmd, EMSIPlanCFEAT)
                    Dim ipPLANE As Common.Math.WAI.Plane = Nothing
                    Dim ipLINE As Common.Math.WAI.Line = Nothing    'neu: als Vektor aus Hole!
                    Dim strLd As EMSIPlanFeature = Nothing
                    Dim strPl As EMSIPlanFeature = Nothing

                    ' Only a constructed POINT made by PIERCE or PROJ is converted; any other
                    ' CFEAT is left in the plan unchanged.
                    If String.Equals(CurrentCfeat.ConstType, "PIERCE") OrElse String.Equals(CurrentCfeat.ConstType, "PROJ") Then

                        If String.Equals(CurrentCfeat.FeatureType, "POINT") Then

                            ' If several PLANEs or several CB/DH/EH features are referenced, the
                            ' last one seen wins, because each match overwrites strPl or strLd.
                            For Each pnFtr As EMSIPlanFeature In CurrentCfeat.ReferencedFeatureList
                                Select Case pnFtr.FeatureType
                                    Case "PLANE"
                                        strPl = pnFtr
                                        ipPLANE = New Common.Math.WAI.Plane
                                        ipPLANE.X = CType(pnFtr.X, Double)
                                        ipPLANE.Y = CType(pnFtr.Y, Double)
                                        ipPLANE.Z = CType(pnFtr.Z, Double)
                                        ipPLANE.I = CType(pnFtr.I, Double)
                                        ipPLANE.J = CType(pnFtr.J, Double)
                                        ipPLANE.K = CType(pnFtr.K, Double)
                                    Case Else
                                        ' The label must be exactly 14 characters, and the type
                                        ' code is its last two, e.g. "MLABC1234ZLXCB" gives "CB".
                                        ' sType is set for every such label, even when the code is
                                        ' not CB, DH or EH.
                                        If Not pnFtr.Label.Length = 14 Then Continue For
                                        sType = pnFtr.Label.Substring(12, 2)
                                        If sType = "CB" OrElse sType = "DH" OrElse sType = "EH" Then
                                            strLd = pnFtr
                                            ' The line runs through the feature's X,Y,Z along its
                                            ' I,J,K vector, so intersecting it with the plane
                                            ' gives the hole centre on that surface.
                                            ipLINE = New Common.Math.WAI.Line
                                            ipLINE.X = CType(pnFtr.X, Double)
                                            ipLINE.Y = CType(pnFtr.Y, Double)
                                            ipLINE.Z = CType(pnFtr.Z, Double)
                                            ipLINE.I = CType(pnFtr.I, Double)
                                            ipLINE.J = CType(pnFtr.J, Double)
                                            ipLINE.K = CType(pnFtr.K, Double)

                                        End If
                                End Select
                            Next

                            ' Without both a plane and a matching hole or slot feature nothing is
                            ' built, and the CFEAT stays.
                            If ipPLANE IsNot Nothing AndAlso ipLINE IsNot Nothing Then

                                'die Richtigen Features finden und mit dem bestehenden Pkt X,Y,Z IN ZENTRUMS PKT umwandeln  
                                Dim ptZenter As Common.Math.WAI.Point = Common.Math.WAI.Structures.Point3.IntersectLinePlane(ipLINE, ipPLANE)

                                'delete CFEAT
                                Dim Element As IPlanCommand = CType(LocPlan.FindPlanCommandByID(strPl.Label), IPlanCommand)
                                ' The IndexOf check keeps the plane element from being listed
                                ' twice when several CFEATs reference it.
                                If DeleteList.IndexOf(Element) = -1 Then
                                    DeleteList.Add(Element)
                                End If

                                'Nur Hole
                                Select Case sType
                                    Case "CB" '2011-12-05(CB = Hole) kann bei PD auch Kreisbogen sein!

                                        ' The Select above uses sType, which holds the code of the
                                        ' last 14-character non-plane label seen in the scan.
                                        Dim mp As New VW_CB
                                        Dim objCircle As EMSIPlanFeatCIRCLE = LocPlan.FindCircleByID(strLd.Label)
                                        ' The index must be read before
                                        ' Convert_EMSPlanFeature_To_VWFeature removes the circle.
                                        ' Inserting at that index then puts the new command in the
                                        ' circle's old slot: a circle at index 5 is removed, and
                                        ' VW_CB goes in at 5.
                                        Dim ix As Integer = LocPlan.IPCommands.IndexOf(objCircle)
                                        mp.Feature = Convert_EMSPlanFeature_To_VWFeature(strLd, LocPlan, objCircle)
                                        mp.Feature.THEO.X = ptZenter.X
                                        mp.Feature.THEO.Y = ptZenter.Y
                                        mp.Feature.THEO.Z = ptZenter.Z
                                        ' Var1 takes the circle's diameter D; the slot branch
                                        ' below sets no Var1.
                                        mp.Feature.Var1 = CType(objCircle.D, Double)
                                        LocPlan.IPCommands.Insert(ix, mp)
                                        ' The plane vector comes from the referenced PLANE, not
                                        ' from the hole's own I,J,K.
                                        mp.Feature.PlaneVector.I = ipPLANE.I
                                        mp.Feature.PlaneVector.J = ipPLANE.J
                                        mp.Feature.PlaneVector.K = ipPLANE.K
                                        'delete CFEAT
                                        If CurrentCfeat IsNot Nothing Then
                                            ' Removing the CFEAT completes the swap: the
                                            ' construction and the circle are both replaced by the
                                            ' single VW_CB.
                                            LocPlan.IPCommands.Remove(CurrentCfeat)
                                        End If
                                    Case "DH", "EH" 'Schlitze
                                        Dim mp As New VW_DG
                                        ' A round slot is tried first; only if no RDSLOT has that
                                        ' label is a square slot looked up.
                                        Dim objSlot As Object = TryCast(LocPlan.FindPlanCommandByID(strLd.Label), EMSIPlanFeatRDSLOT)

                                        If objSlot Is Nothing Then
                                            objSlot = TryCast(LocPlan.FindPlanCommandByID(strLd.Label), EMSIPlanFeatSQSLOT)
                                        End If

                                        ' As for circles, the slot's index is read before the
                                        ' helper removes it, so VW_DG lands in the slot's old
                                        ' position.
                                        Dim ix As Integer = LocPlan.IPCommands.IndexOf(objSlot)
                                        mp.Feature = Convert_EMSPlanFeature_To_VWFeature(strLd, LocPlan, objSlot)
                                        mp.Feature.THEO.X = ptZenter.X
                                        mp.Feature.THEO.Y = ptZenter.Y
                                        mp.Feature.THEO.Z = ptZenter.Z
                                        LocPlan.IPCommands.Insert(ix, mp)
                                        mp.Feature.PlaneVector.I = ipPLANE.I
                                        mp.Feature.PlaneVector.J = ipPLANE.J
                                        mp.Feature.PlaneVector.K = ipPLANE.K
                                        'delete CFEAT
                                        If CurrentCfeat IsNot Nothing Then
                                            LocPlan.IPCommands.Remove(CurrentCfeat)
                                        End If
                                    Case Else
                                        'nichts

                                End Select


                            End If

                        End If

                    End If
                End If
            Next
        Catch ex As Exception
            ' On an exception the dialog is shown and the loop ends; any conversions made before
            ' the error stay in the plan.
            MessageBox.Show(ex.Message, "Convert_PiercePoints_To_VWMPLochDunkelgrün", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return bRetVal
    End Function

    ''' <summary>
    ''' Function converts all IP Points to VWM compatible Hole and Point Features
    ''' </summary>
    ''' <param name="LocPlan"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Convert_IPFeatures_To_VWMPHoles(ByRef LocPlan As EMSIPlan) As Boolean
        ' Converts plain circles, slots, polygons and points into VW commands, chosen by the
        ' label's type code, and replaces each source object at its own index. CB holes also need
        ' a companion plane that supplies their vector.
        Dim bRetVal As Boolean = False
        Try
            Dim DeleteList As New List(Of IPlanCommand)
            Dim sType As String = Nothing

            For Each pnCmd As IPlanCommand In LocPlan
                Select Case pnCmd.IType
                    ' Unlike the pierce conversion, labels longer than 14 characters are accepted
                    ' here, and the code is still read at index 12.
                    Case CIRCLE, SQSLOT, RDSLOT, POLYGON
                        ' Labels shorter than 14 characters carry no type code and are left
                        ' unconverted.
                        If pnCmd.ILabel.Length < 14 Then Continue For
                        sType = pnCmd.ILabel.Substring(12, 2)
                        ' The CSV data comes from the i_Features entry with the same label, while
                        ' the plan object is only located and removed.
                        Dim pnFeat As EMSIPlanFeature = CType(i_Features.FindByID(pnCmd.ILabel), EMSIPlanFeature)
                        Select Case sType
                            ' CA and CD both become VW_CA, without a plane vector.
                            Case "CA", "CD"
                                Dim mp As New VW_CA
                                Dim objCircle As EMSIPlanFeatCIRCLE = LocPlan.FindCircleByID(pnCmd.ILabel)
                                Dim ix As Integer = LocPlan.IPCommands.IndexOf(objCircle)
                                mp.Feature = Convert_EMSPlanFeature_To_VWFeature(pnFeat, LocPlan, objCircle)
                                LocPlan.IPCommands.Insert(ix, mp)
                            Case "CB"
                                ' A CB circle needs a plane labelled with its own label plus
                                ' "_PLANE_VECTOR_DATA", e.g. "MLABC1234ZLXCB_PLANE_VECTOR_DATA".
                                ' Without one the circle is left unconverted.
                                Dim pln As EMSIPlanFeatPLANE = CType(LocPlan.FindPlanCommandByID(pnCmd.ILabel & "_PLANE_VECTOR_DATA"), EMSIPlanFeatPLANE)
                                If pln Is Nothing Then Continue For
                                Dim mp As New VW_CB
                                Dim objCircle As EMSIPlanFeatCIRCLE = LocPlan.FindCircleByID(pnCmd.ILabel)
                                ' The plane is removed before the circle's index is taken, so ix
                                ' already reflects the shift if the plane came earlier in the
                                ' list.
                                LocPlan.IPCommands.Remove(pln)
                                Dim ix As Integer = LocPlan.IPCommands.IndexOf(objCircle)
                                mp.Feature = Convert_EMSPlanFeature_To_VWFeature(pnFeat, LocPlan, objCircle)
                                LocPlan.IPCommands.Insert(ix, mp)
                                ' The plane's I,J,K become the hole's plane vector; the companion
                                ' plane itself is gone from the plan.
                                mp.Feature.PlaneVector.I = CType(pln.I, Double)
                                mp.Feature.PlaneVector.J = CType(pln.J, Double)
                                mp.Feature.PlaneVector.K = CType(pln.K, Double)
                            ' EG, EH and EI are looked up as square slots only, and DG, DH and DI
                            ' below as round slots only.
                            Case "EG", "EH", "EI"
                                Dim mp As New VW_DG
                                Dim objSlot As EMSIPlanFeatSQSLOT = LocPlan.FindSQSlotByID(pnCmd.ILabel)
                                Dim ix As Integer = LocPlan.IPCommands.IndexOf(objSlot)
                                mp.Feature = Convert_EMSPlanFeature_To_VWFeature(pnFeat, LocPlan, objSlot)
                                LocPlan.IPCommands.Insert(ix, mp)
                            Case "DG", "DH", "DI"
                                Dim mp As New VW_DG
                                Dim objSlot As EMSIPlanFeatRDSLOT = LocPlan.FindRDSlotByID(pnCmd.ILabel)
                                Dim ix As Integer = LocPlan.IPCommands.IndexOf(objSlot)
                                mp.Feature = Convert_EMSPlanFeature_To_VWFeature(pnFeat, LocPlan, objSlot)
                                LocPlan.IPCommands.Insert(ix, mp)
                            Case "GA"
                                Dim mp As New VW_GA
                                ' TryCast gives Nothing if the label belongs to a non-polygon
                                ' feature, and then no VW_GA is inserted.
                                Dim obj As EMSIPlanFeatPOLYGON = TryCast(LocPlan.FindFeatureByID(pnCmd.ILabel), EMSIPlanFeatPOLYGON)
                                If obj IsNot Nothing Then
                                    Dim ix As Integer = LocPlan.IPCommands.IndexOf(obj)
                                    mp.Feature = Convert_EMSPlanFeature_To_VWFeature(pnFeat, LocPlan, obj)
                                    LocPlan.IPCommands.Insert(ix, mp)
                                End If

                            Case Else
                                Continue For
                        End Select
                    ' Points become VW_Point only for codes AA and AC; any other point is left as
                    ' is.
                    Case ENUM_TYPE.POINT
                        If pnCmd.ILabel.Length < 14 Then Continue For
                        sType = pnCmd.ILabel.Substring(12, 2)
                        Dim pnFeat As EMSIPlanFeature = CType(i_Features.FindByID(pnCmd.ILabel), EMSIPlanFeature)
                        Select Case sType
                            Case "AA", "AC"
                                Dim mp As New VW_Point
                                Dim obj As EMSIPlanFeatPOINT = TryCast(LocPlan.FindFeatureByID(pnCmd.ILabel), EMSIPlanFeatPOINT)
                                If obj IsNot Nothing Then
                                    Dim ix As Integer = LocPlan.IPCommands.IndexOf(obj)
                                    mp.Feature = Convert_EMSPlanFeature_To_VWFeature(pnFeat, LocPlan, obj)
                                    LocPlan.IPCommands.Insert(ix, mp)
                                End If
                            Case Else
                                Continue For
                        End Select
                End Select
            Next
        Catch ex As Exception
            ' The error is shown and the rest of the plan stays unconverted.
            MessageBox.Show(ex.Message, "Convert_IPFeatures_To_VWMPHoles", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return bRetVal
    End Function

    ''' <summary>
    ''' Function used to convert an EMSIPlanFeature to ClsVWFeature format 
    ''' and get the Thickness from highest plate.
    ''' </summary>
    ''' <param name="LocPlanFeature"></param>
    ''' <param name="LocPlan"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function Convert_EMSPlanFeature_To_VWFeature(ByVal LocPlanFeature As EMSIPlanFeature, ByRef LocPlan As EMSIPlan, ByVal LocObjectInPlan As Object) As ClsVWFeature
        ' Builds the VW feature and clears the plan of what it replaces: the source object and the
        ' first location dimension whose InputFeatureLabel equals the feature's label. It returns
        ' Nothing if any step throws.
        Dim retval As ClsVWFeature = Nothing
        Try
            Dim mp As New ClsVWFeature
            ' The feature goes through its CSV form, with i_TGCount passed to the CSV conversion,
            ' and the empty second argument is passed as given.
            mp = ClsVWFeature.CreateFromCSVFeature(LocPlanFeature.Convert_ToCSVFeature(i_TGCount), "")

            ' Removing here lets the caller insert the new command at the index the source held.
            If LocObjectInPlan IsNot Nothing Then LocPlan.IPCommands.Remove(LocObjectInPlan)

            If LocPlanFeature.LocationDimension IsNot Nothing Then

                '####### check if FeatureLocation exists.
                Dim objira200Dim As EMSIPlanDimensionLOCATION = Nothing

                ' Only the first location dimension for this label is found and removed; any
                ' further ones stay.
                For Each wsobj As Object In LocPlan.IPCommands
                    Dim Dim_wsobj As EMSIPlanDimensionLOCATION = TryCast(wsobj, EMSIPlanDimensionLOCATION)
                    If Dim_wsobj IsNot Nothing Then
                        If Dim_wsobj.InputFeatureLabel = LocPlanFeature.Feature.Label Then
                            objira200Dim = Dim_wsobj
                            Exit For
                        End If
                    End If
                Next

                ' Removal happens after the loop has exited, so IPCommands is not changed while it
                ' is being enumerated.
                If objira200Dim IsNot Nothing Then
                    LocPlan.IPCommands.Remove(objira200Dim)
                End If

            End If
            ' Every converted feature gets the same thickness, read from i_sThickness.
            mp.ActlThickness = CType(i_sThickness, Double)
            retval = mp

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Convert_EMSPlanFeature_To_VWFeature", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return retval
    End Function

    ''' <summary>
    ''' Returns the feature if it is a POINT or CIRCLE whose label matches sPatternVW, has at least
    ''' 14 characters and carries code BA, BH or BK; otherwise it returns Nothing.
    ''' </summary>
    Public Shared Function IndentifyVWContourPoints(ByRef obj As IPlanCommand) As IPlanFeature
        Dim retval As IPlanFeature = Nothing
        Try
            Dim pnFeat As IPlanFeature = Nothing

            Select Case obj.IType
                Case ENUM_TYPE.POINT, CIRCLE
                    pnFeat = TryCast(obj, IPlanFeature)
            End Select

            If pnFeat IsNot Nothing Then
                ' Any match anywhere in the label is enough; the pattern is not required to cover
                ' the whole label.
                Dim regexFilterText As New System.Text.RegularExpressions.Regex(sPatternVW)
                Dim matchedTexts As System.Text.RegularExpressions.MatchCollection = regexFilterText.Matches(pnFeat.Label)
                If Not matchedTexts.Count = 0 Then
                    ' The jump goes straight to the return with retval still Nothing.
                    If pnFeat.Label.Length < 14 Then GoTo labExit
                    Dim sType As String = pnFeat.Label.Substring(12, 2)

                    Select Case sType
                        Case "BA",
                             "BH",
                             "BK"
                            retval = pnFeat
                    End Select
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "IndentifyVWContourPoints", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
labExit:
        Return retval
    End Function

    ''' <summary>
    ''' Function used to mirror a IPlanCommand object (FEAT, CFEAT or DIM) in the Y-Direction
    ''' </summary>
    ''' <param name="obj"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function MirrorIPObject(ByRef obj As Object) As Boolean
        Dim retval As Boolean = False
        Try
            Dim TypeInfo As PropertyInfo
            Dim PropValue As Object = Nothing

            ' If the property cannot be read, PropValue keeps its earlier value, so each block
            ' relies on readable properties.
            TypeInfo = obj.GetType.GetProperty("Label")
            If TypeInfo IsNot Nothing Then
                If TypeInfo.CanRead Then PropValue = TypeInfo.GetValue(obj, Nothing)
                If TypeInfo.CanWrite Then
                    Dim val As String = CType(Convert.ChangeType(PropValue, TypeInfo.PropertyType), String)
                    SetProperty(obj, "Label", RenameTheFeatureID(val))
                End If
            End If


            ' Negating Y turns 25.0 into -25.0, and negating J below turns the direction vector
            ' the same way.
            TypeInfo = obj.GetType.GetProperty("Y")
            If TypeInfo IsNot Nothing Then
                If TypeInfo.CanRead Then PropValue = TypeInfo.GetValue(obj, Nothing)
                If TypeInfo.CanWrite Then
                    Dim val As Double = CType(Convert.ChangeType(PropValue, TypeInfo.PropertyType), Double)
                    SetProperty(obj, "Y", (val * (-1.0)))
                End If
            End If

            TypeInfo = obj.GetType.GetProperty("J")
            If TypeInfo IsNot Nothing Then
                If TypeInfo.CanRead Then PropValue = TypeInfo.GetValue(obj, Nothing)
                If TypeInfo.CanWrite Then
                    Dim val As Double = CType(Convert.ChangeType(PropValue, TypeInfo.PropertyType), Double)
                    SetProperty(obj, "J", (val * (-1.0)))
                End If
            End If

            ' J2 holds the J component of a second vector, and it is flipped the same way.
            TypeInfo = obj.GetType.GetProperty("J2")
            If TypeInfo IsNot Nothing Then
                If TypeInfo.CanRead Then PropValue = TypeInfo.GetValue(obj, Nothing)
                If TypeInfo.CanWrite Then
                    Dim val As Double = CType(Convert.ChangeType(PropValue, TypeInfo.PropertyType), Double)
                    SetProperty(obj, "J2", (val * (-1.0)))
                End If
            End If

            ' Feature references are renamed with the same rules as Label, so a dimension still
            ' points at the renamed, mirrored feature.
            TypeInfo = obj.GetType.GetProperty("InputFeatureLabel")
            If TypeInfo IsNot Nothing Then
                If TypeInfo.CanRead Then PropValue = TypeInfo.GetValue(obj, Nothing)
                If TypeInfo.CanWrite Then
                    Dim val As String = CType(Convert.ChangeType(PropValue, TypeInfo.PropertyType), String)
                    SetProperty(obj, "InputFeatureLabel", RenameTheFeatureID(val))
                End If
            End If

            TypeInfo = obj.GetType.GetProperty("Feature1")
            If TypeInfo IsNot Nothing Then
                If TypeInfo.CanRead Then PropValue = TypeInfo.GetValue(obj, Nothing)
                If TypeInfo.CanWrite Then
                    Dim val As String = CType(Convert.ChangeType(PropValue, TypeInfo.PropertyType), String)
                    SetProperty(obj, "Feature1", RenameTheFeatureID(val))
                End If
            End If

            TypeInfo = obj.GetType.GetProperty("Feature2")
            If TypeInfo IsNot Nothing Then
                If TypeInfo.CanRead Then PropValue = TypeInfo.GetValue(obj, Nothing)
                If TypeInfo.CanWrite Then
                    Dim val As String = CType(Convert.ChangeType(PropValue, TypeInfo.PropertyType), String)
                    SetProperty(obj, "Feature2", RenameTheFeatureID(val))
                End If
            End If

            ' The comment's DimensionID is kept in Old_DimensionID before it is renamed. If the
            ' property holds Nothing, the next line throws, and the function returns False.
            TypeInfo = obj.GetType.GetProperty("DimensionComment")
            If TypeInfo IsNot Nothing Then
                If TypeInfo.CanRead Then PropValue = TypeInfo.GetValue(obj, Nothing)
                Dim CmtObj As EMSIPlanComment = CType(PropValue, EMSIPlanComment)
                CmtObj.Old_DimensionID = CmtObj.DimensionID
                CmtObj.DimensionID = RenameTheFeatureID(CmtObj.DimensionID)
                CmtObj.ILabel = RenameTheFeatureID(CmtObj.ILabel)
                CmtObj.Text = RenameTheFeatureID(CmtObj.Text)
            End If

            retval = True


        Catch ex As Exception
            MessageBox.Show(ex.Message, "MirrorIPObject", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return retval
    End Function

    ''' <summary>
    ''' Function rounds all for the MTA Export relevant dataset values to 3 decimal positions.
    ''' </summary>
    ''' <param name="obj"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ConvertIPObjectToMTAFormat(ByRef obj As Object) As Boolean
        ' Rounds each listed property that exists and is writable to three decimals by formatting
        ' it with "F3" and converting the text back to the property's type. Absent properties are
        ' skipped.
        Dim retval As Boolean = False
        Try
            Dim TypeInfo As PropertyInfo
            Dim PropValue As Object = Nothing
            Dim listOfPropToRound As String() = {"X", "Y", "Z", "D", "L", "W", "A", "D1", "D2", "X2", "Y2", "Z2"}

            'round all dimension information to 3 decimal positions
            For Each Prop As String In listOfPropToRound
                TypeInfo = obj.GetType.GetProperty(Prop)
                If TypeInfo IsNot Nothing Then
                    If TypeInfo.CanRead Then PropValue = TypeInfo.GetValue(obj, Nothing)

                    If TypeInfo.CanWrite Then
                        Dim val As Double = CType(Convert.ChangeType(PropValue, TypeInfo.PropertyType), Double)
                        ' For example 12.34567 becomes "12.346", which is stored as 12.346 for a
                        ' Double property or as the text for a String property.
                        Dim valStr As String = val.ToString("F3")
                        PropValue = Convert.ChangeType(valStr, TypeInfo.PropertyType)
                        TypeInfo.SetValue(obj, PropValue, Nothing)
                    End If
                End If

            Next

        Catch ex As Exception
            MessageBox.Show(ex.Message, "ConvertIPObjectToMTAFormat", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return retval
    End Function

    ''' <summary>
    ''' Converts val to the property's type before setting it, and returns False if the property
    ''' does not exist or the conversion or set fails. obj must not be Nothing, because GetType is
    ''' called before the Try.
    ''' </summary>
    Public Shared Function SetProperty(ByRef obj As Object, ByVal propertyName As String, ByVal val As Object) As Boolean

        Dim TypeInfo As PropertyInfo = obj.GetType.GetProperty(propertyName)
        Try
            If TypeInfo Is Nothing Then Return False
            val = Convert.ChangeType(val, TypeInfo.PropertyType)
            TypeInfo.SetValue(obj, val, Nothing)
            Return True
        Catch
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Swaps the left and right letters inside feature IDs found in a string and returns the
    ''' modified copy. The input is returned unchanged where nothing matches, and it is also
    ''' returned if an error occurs.
    ''' </summary>
    Public Shared Function RenameTheFeatureID(ByVal sOldID As String) As String

        Dim retval As String = sOldID

        Try

            ' Each match is 12 characters long, and index 1 and index 10 carry L or R. For example
            ' "MLABC1234ZLX" becomes "MRABC1234ZRX".
            Dim regexPattern1 As String = "[MFQBE][LR][A-Z][A-Z][A-Z]\d\d\d\d[_ZAB][LRVHOU_][A-Z_]"
            Dim regexFilterText1 As New System.Text.RegularExpressions.Regex(regexPattern1)
            Dim matchedTexts As System.Text.RegularExpressions.MatchCollection = regexFilterText1.Matches(sOldID)
            ' Characters are replaced one for one in a copy of the same length, so each
            ' match.Index stays valid for every match.
            Dim sChar As Char() = sOldID.ToCharArray

            For Each match As System.Text.RegularExpressions.Match In matchedTexts
                Dim mChar As Char() = match.ToString().ToCharArray()
                Select Case mChar(1)
                    Case "L"c
                        sChar(match.Index + 1) = "R"c
                    Case "R"c
                        sChar(match.Index + 1) = "L"c
                End Select
                ' Index 10 may also be V, H, O, U or _, and those letters are left as they are.
                Select Case mChar(10)
                    Case "L"c
                        sChar(match.Index + 10) = "R"c
                    Case "R"c
                        sChar(match.Index + 10) = "L"c
                End Select
            Next
            retval = New String(sChar)

            ' Each match is 9 characters long, and only index 7 is swapped, so "FPRE123LN" becomes
            ' "FPRE123RN" and a C at that place stays.
            Dim regexPattern2 As String = "[FRK]PR[EG]\d\d\d[LRC][NABFDWF]"
            Dim regexFilterText2 As New System.Text.RegularExpressions.Regex(regexPattern2)
            matchedTexts = regexFilterText2.Matches(retval)
            sChar = retval.ToCharArray

            For Each match As System.Text.RegularExpressions.Match In matchedTexts
                Dim mChar As Char() = match.ToString().ToCharArray()
                Select Case mChar(7)
                    Case "L"c
                        sChar(match.Index + 7) = "R"c
                    Case "R"c
                        sChar(match.Index + 7) = "L"c
                End Select
            Next
            retval = New String(sChar)

        Catch ex As Exception
            ' On error the dialog is shown and retval keeps the input or the result of the first
            ' pass.
            MessageBox.Show(ex.Message, "RenameTheFeatureID", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return retval
    End Function

    ''' <summary>
    ''' Finds the first PLANE whose label contains sID, with the character at index 10 allowed to be
    ''' any of O, U, V, H, L or R. For example "ABCDEFGHIJKLMN" becomes the pattern
    ''' "ABCDEFGHIJ[OUVHLR]LMN".
    ''' </summary>
    Public Function FindPlaneByID(ByVal sID As String) As EMSIPlanFeatPLANE
        Dim RetValFeature As EMSIPlanFeatPLANE = Nothing
        Try
            ' sID needs at least 11 characters, or Substring throws and Nothing is returned. The
            ' other characters go into the pattern unescaped, so regex symbols in sID act as
            ' pattern syntax.
            Dim tmpID As String = sID.Substring(0, 10) & "[OUVHLR]" & sID.Substring(11, sID.Length - 11)
            Dim regexFilterText As New System.Text.RegularExpressions.Regex(tmpID)
            For Each pnFeat As IPlanCommand In IPCommands
                Dim matchedTexts As System.Text.RegularExpressions.MatchCollection = regexFilterText.Matches(pnFeat.ILabel)
                ' The pattern is not anchored, so it can match inside a longer label, but a label
                ' with two matches is passed over.
                If matchedTexts.Count = 1 AndAlso pnFeat.IType = ENUM_TYPE.PLANE Then
                    RetValFeature = CType(pnFeat, EMSIPlanFeatPLANE)
                    Exit For
                End If
            Next
        Catch ex As Exception
            ' The error is shown and Nothing is returned.
            MessageBox.Show(ex.Message, "EMSIPlan - FindPlaneByID()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return RetValFeature
    End Function

End Class
