' Turns numeric text from a feature's string dictionaries into doubles or fixed-decimal strings,
' and supplies a lazily built hit-pattern command and the property-change notifier for this
' partial class. Each converter swaps commas for dots and parses with en-US rules, so "1,5" and
' "1.5" read alike. Errors are not thrown to the caller: they are shown in a warning message box,
' and the caller gets 0 or an empty string. The hit-pattern command builds its pattern from the
' feature passed as its parameter and stores it in Hitpattern.
Option Explicit On
Option Strict On
Imports System.ComponentModel
Imports System.Windows
Imports Common.BasisKlassen
Imports Common.CommonEnumerations
Imports Common.Helper
Imports Common.ProcessINSFile.ProcessINSFile
Imports System.Globalization

Namespace ProcessINSFile
    Partial Public Class ClsCSVFeature
        Implements ICloneable
        Implements System.ComponentModel.INotifyPropertyChanged
        Implements ICSVFeature

#Region "private consts"
#End Region

#Region "Initialization"

#End Region

#Region "Routines/Methods/Function"

        ''' <summary>
        ''' Returns 0 for a null dictionary, an empty key, a missing key or text that IsNumeric
        ''' rejects; for example "12,75" becomes "12.75" and parses to 12.75.
        ''' </summary>
        Private Function ConvertToDouble(_Dictionary As Dictionary(Of String, String), _key As String) As Double
            Dim myReturnValue As Double = 0.0
            Try
                If _Dictionary Is Nothing OrElse String.IsNullOrEmpty(_key) Then
                    myReturnValue = 0.0
                Else
                    If _Dictionary.ContainsKey(_key) Then
                        Dim myString As String = _Dictionary(_key)
                        ' Replacing the comma lets values written with a decimal comma parse under
                        ' the fixed en-US number format used below.
                        myString = myString.Replace(","c, "."c)
                        If IsNumeric(myString) Then
                            myReturnValue = System.Convert.ToDouble(myString, System.Globalization.CultureInfo.GetCultureInfo("en-US").NumberFormat)
                        End If
                    End If
                End If
            Catch ex As Exception
                ' The caption holds the class name, a blank line, then the feature name and
                ' method, so the user can see which feature failed; the method still returns 0
                ' afterwards.
                Dim myMessage As String = String.Format("{0}{1}{1}{2} - {3}",
                                                        ConstClassName,
                                                        vbCrLf,
                                                        Me.CSVFeatureName, "ConvertToDouble")
                MessageBox.Show(ex.Message, myMessage, MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try
            Return myReturnValue
        End Function

        ''' <summary>
        ''' Converts a string to a double and gives formatted String back
        ''' </summary>
        ''' <param name="sValue"></param>
        ''' <param name="sDecimals"></param>
        ''' <returns></returns>
        Public Function ConvertToFormattedString(ByVal sValue As String, ByVal sDecimals As String) As String
            Dim myReturnValue As String = String.Empty
            ' The untouched input is kept for the error text, because sValue is rewritten further
            ' down.
            Dim saveValue As String = sValue
            Try
                If String.IsNullOrEmpty(sValue) Then
                    myReturnValue = String.Empty
                Else
                    ' Unlike the dictionary overload, non-numeric text becomes an exception here,
                    ' so it reaches the message box together with the raw value and the feature
                    ' ID.
                    If IsNumeric(sValue) Then
                        'OK take it
                    Else
                        Throw New Exception(String.Format("{0} is not a numeric value", sValue))
                    End If
                    sValue = sValue.Replace(","c, "."c)
                    Dim dFormatCulture As System.Globalization.CultureInfo = System.Globalization.CultureInfo.CurrentCulture
                    dFormatCulture = System.Globalization.CultureInfo.GetCultureInfo("en-US")

                    ' Worked example: "1,5" with sDecimals "2" becomes "1.5", parses to 1.5 and is
                    ' formatted with "F2"; the output uses the thread's current culture, so it
                    ' reads "1.50" under en-US and "1,50" under de-DE.
                    myReturnValue = System.Convert.ToDouble(sValue, dFormatCulture.NumberFormat).ToString("F" & sDecimals)
                End If
            Catch ex As Exception
                Dim myMessage As String = String.Format("{0} - {1}(sValue,sDecimals)", ConstClassName, "ConvertToFormattedString")
                MessageBox.Show(String.Format("{0}{1}{1}{2}{1}{1}{3}", ex.Message, Environment.NewLine, saveValue, Me.ID), myMessage, MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try
            Return myReturnValue
        End Function
        ''' <summary>
        ''' Same conversion for a dictionary entry, but a null dictionary, a missing key or
        ''' non-numeric text quietly yields an empty string; here the comma is replaced before the
        ''' IsNumeric check.
        ''' </summary>
        Public Function ConvertToFormattedString(ByVal _Dictionary As Dictionary(Of String, String), _Key As String, ByVal sDecimals As String) As String
            Dim myReturnValue As String = String.Empty
            Try
                If _Dictionary Is Nothing OrElse String.IsNullOrEmpty(_Key) Then
                    myReturnValue = String.Empty
                Else
                    If _Dictionary.ContainsKey(_Key) Then
                        Dim sValue As String = _Dictionary(_Key)
                        sValue = sValue.Replace(","c, "."c)
                        Dim dFormatCulture As System.Globalization.CultureInfo = System.Globalization.CultureInfo.CurrentCulture
                        dFormatCulture = System.Globalization.CultureInfo.GetCultureInfo("en-US")
                        If IsNumeric(sValue) Then
                            myReturnValue = System.Convert.ToDouble(sValue, dFormatCulture.NumberFormat).ToString("F" & sDecimals)
                        End If
                    End If
                End If
            Catch ex As Exception
                Dim myMessage As String = String.Format("{0} - {1}", ConstClassName, "ConvertToFormattedString")
                MessageBox.Show(ex.Message, myMessage, MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try
            Return myReturnValue
        End Function
#End Region

#Region "Commands"
        ''' <summary>
        ''' Created on first read and reused afterwards, so every binding gets the same command
        ''' instance; its CanExecute always returns true.
        ''' </summary>
        Public ReadOnly Property Command_CreateHitPattern As Common.Helper.nRelayCommand.RelayCommand
            Get
                If _Command_CreateHitPattern Is Nothing Then
                    _Command_CreateHitPattern = New Common.Helper.nRelayCommand.RelayCommand(
                        Sub(obj As Object)
                            Dim myMessage As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", ConstClassName, "Command_CreateHitPattern")
                            Try
                                ' The command works on its parameter, not on Me; a parameter that
                                ' is not a ClsCSVFeature ends in the warning box and leaves
                                ' Hitpattern unchanged.
                                Dim myCSVFeature As ClsCSVFeature = TryCast(obj, ClsCSVFeature)
                                If myCSVFeature Is Nothing Then
                                    Throw New ArgumentNullException("CSVFeature Is Nothing")
                                End If
                                Hitpattern = New VWLochmessung.clsHitPattern(myCSVFeature)
                            Catch ex As Exception
                                MessageBox.Show(ex.Message, myMessage, MessageBoxButton.OK, MessageBoxImage.Warning)
                            End Try
                        End Sub,
                        Function(obj As Object) True)
                End If
                Return _Command_CreateHitPattern
            End Get
        End Property
#End Region

#Region "Enumerations"
        Public Enum ENUM_WRITEPOPOINTCASE
            ''' <summary>
            ''' Not defined
            ''' </summary>
            ''' <remarks></remarks>
            NotDefined

            ''' <summary>
            ''' Wenn als Referenz in anderen Punkten/Kontur (VC) auftaucht aber selber innerhalb einer Kontur aufgenommen wurde
            ''' </summary>
            ''' <remarks></remarks>
            IsReferencedByVCButMeasuredInsideAContourPoint
        End Enum
#End Region

#Region "INotifyPropertyChanged"

        'Implementierung von INotifyPropertyChanged
        ''' <summary>
        ''' The sender is always this instance.
        ''' </summary>
        Protected Overridable Sub OnPropertyChanged(ByVal propertyName As String)
            ' Bound views refresh by matching this exact property name, so callers must pass it
            ' spelled as the property.
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub


#End Region

    End Class
End Namespace
