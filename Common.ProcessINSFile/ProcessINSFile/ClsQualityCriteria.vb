Option Explicit On
Option Infer Off
Option Compare Binary
Imports System.Windows

Namespace ProcessINSFile
''' <summary>
''' Holds the output control text and nine characteristics (X, Y, Z and 1 to 6), all read from one
''' CSV feature, and marks which characteristics the output control lists.
''' </summary>
<Serializable> Public Class ClsQualityCriteria

    ''' <summary>
    ''' Kept so that each ClsCharacteristic reads from the same source. It is ReadOnly, so only the
    ''' constructor can set it.
    ''' </summary>
    Private ReadOnly CSVFeature As ClsCSVFeature

#Region "Properties"

    ''' <summary>
    ''' The raw value of the key "QC.GeoObjectDetail". It can be Nothing, and the constructor checks
    ''' for that before splitting it.
    ''' </summary>
    Public Property Ausgabesteuerung As String
    Public Property Characteristic_X As ClsCharacteristic
    Public Property Characteristic_Y As ClsCharacteristic
    Public Property Characteristic_Z As ClsCharacteristic


    Public Property Characteristic_1 As ClsCharacteristic
    Public Property Characteristic_2 As ClsCharacteristic
    Public Property Characteristic_3 As ClsCharacteristic
    Public Property Characteristic_4 As ClsCharacteristic
    Public Property Characteristic_5 As ClsCharacteristic
    Public Property Characteristic_6 As ClsCharacteristic

#End Region

    ''' <summary>
    ''' With this constructor every property stays Nothing, so callers must check a characteristic
    ''' before they read IsMandatory or its values.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Sub New(_CSVFeature As ClsCSVFeature)

        ' Used only as the message box caption if construction fails.
        Dim msg As String = (String.Format("{0} - {1}", "ClsQualityCriteria", "Sub New()"))

        ' If any step throws, a message box is shown and the properties not yet set stay Nothing.
        Try
            CSVFeature = _CSVFeature

            ' If _CSVFeature is Nothing, this call throws and the Catch runs. No property gets a
            ' value then, not even Ausgabesteuerung.
            Ausgabesteuerung = CSVFeature.Get_ValueFromDictionaryIfKeyExist("QC.GeoObjectDetail")

            ' All nine characteristics must exist before the output control is parsed. The loop
            ' below sets IsMandatory on these objects, and a Nothing characteristic would throw
            ' there.
            Characteristic_X = New ClsCharacteristic(CSVFeature, "X")
            Characteristic_Y = New ClsCharacteristic(CSVFeature, "Y")
            Characteristic_Z = New ClsCharacteristic(CSVFeature, "Z")

            Characteristic_1 = New ClsCharacteristic(CSVFeature, "1")
            Characteristic_2 = New ClsCharacteristic(CSVFeature, "2")
            Characteristic_3 = New ClsCharacteristic(CSVFeature, "3")
            Characteristic_4 = New ClsCharacteristic(CSVFeature, "4")
            Characteristic_5 = New ClsCharacteristic(CSVFeature, "5")
            Characteristic_6 = New ClsCharacteristic(CSVFeature, "6")

            ' The output control is a slash list, for example "X/Z/2" marks X, Z and 2 as
            ' mandatory. With Option Compare Binary the match is case-sensitive and exact, so "x"
            ' or " Z" marks nothing. Unknown tokens are ignored.
            If Ausgabesteuerung IsNot Nothing Then
                ' Empty parts, as in "X//Z" or a trailing slash, match no case. A repeated token
                ' only sets True again.
                For Each s As String In Ausgabesteuerung.Split("/"c)
                    Select Case s
                        Case "X"
                            Characteristic_X.IsMandatory = True
                        Case "Y"
                            Characteristic_Y.IsMandatory = True
                        Case "Z"
                            Characteristic_Z.IsMandatory = True
                        Case "1"
                            Characteristic_1.IsMandatory = True
                        Case "2"
                            Characteristic_2.IsMandatory = True
                        Case "3"
                            Characteristic_3.IsMandatory = True
                        Case "4"
                            Characteristic_4.IsMandatory = True
                        Case "5"
                            Characteristic_5.IsMandatory = True
                        Case "6"
                            Characteristic_6.IsMandatory = True
                    End Select
                Next
            End If

        Catch ex As Exception
            ' The error is shown and not rethrown, so the caller still gets a partly filled
            ' object.
            MessageBox.Show(ex.Message, msg, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Holds one characteristic's value and its lower and upper tolerance, all kept as strings.
    ''' </summary>
    <Serializable> Public Class ClsCharacteristic

        Private ReadOnly CSVFeature As ClsCSVFeature

        ''' <summary>
        ''' With this constructor the strings stay Nothing and IsMandatory stays False.
        ''' </summary>
        Public Sub New()

        End Sub

        Public Sub New(_CSVFeature As ClsCSVFeature, _AxisLetter As String)

            Dim msg As String = (String.Format("{0} - {1}", "ClsCharacteristic", "Sub New()"))

            Try
                CSVFeature = _CSVFeature
                ' AxisLetter is set before the Select because it chooses the branch and forms
                ' every key name.
                AxisLetter = _AxisLetter

                ' X, Y and Z read position keys, and every other letter reads characteristic keys.
                ' Example for "2": "IPE.Characteristic.2",
                ' "TolCharacteristic2.LowerToleranceValue" and
                ' "TolCharacteristic2.UpperToleranceValue", with no dot after the prefix. Values
                ' stay strings as returned by ConvertToFormattedString.
                Select Case AxisLetter
                    Case "X", "Y", "Z"
                        ' For "Y" the keys are "IPE.Origin.Y", "TolAxisPosY.LowerToleranceValue"
                        ' and "TolAxisPosY.UpperToleranceValue". The same argument 3 is passed to
                        ' every conversion.
                        Characteristic = CSVFeature.ConvertToFormattedString(CSVFeature.Get_ValueFromDictionaryIfKeyExist("IPE.Origin." & AxisLetter), 3)
                        LoTol = CSVFeature.ConvertToFormattedString(CSVFeature.Get_ValueFromDictionaryIfKeyExist("TolAxisPos" & AxisLetter & ".LowerToleranceValue"), 3)
                        UpTol = CSVFeature.ConvertToFormattedString(CSVFeature.Get_ValueFromDictionaryIfKeyExist("TolAxisPos" & AxisLetter & ".UpperToleranceValue"), 3)
                    ' Any letter other than X, Y or Z comes here, not only "1" to "6".
                    Case Else
                        Characteristic = CSVFeature.ConvertToFormattedString(CSVFeature.Get_ValueFromDictionaryIfKeyExist("IPE.Characteristic." & AxisLetter), 3)
                        LoTol = CSVFeature.ConvertToFormattedString(CSVFeature.Get_ValueFromDictionaryIfKeyExist("TolCharacteristic" & AxisLetter & ".LowerToleranceValue"), 3)
                        UpTol = CSVFeature.ConvertToFormattedString(CSVFeature.Get_ValueFromDictionaryIfKeyExist("TolCharacteristic" & AxisLetter & ".UpperToleranceValue"), 3)

                End Select


            Catch ex As Exception
                ' The exception is handled here, so the owning ClsQualityCriteria constructor
                ' still goes on to the next characteristic. The properties not yet set stay
                ' Nothing.
                MessageBox.Show(ex.Message, msg, MessageBoxButton.OK, MessageBoxImage.Asterisk)
            End Try

        End Sub

#Region "Properties"

        Public Property AxisLetter As String
        Public Property Characteristic As String
        Public Property LoTol As String
        Public Property UpTol As String
        ''' <summary>
        ''' Set only by the owning ClsQualityCriteria from its output control list. It is False
        ''' otherwise.
        ''' </summary>
        Public Property IsMandatory As Boolean

#End Region
    End Class
End Class
End Namespace
