' Holds one tolerance-bearing record: a name, the raw input line and its index in the source file,
' a list of text items, and a CSV_TOLS collection of tolerance entries. Mirror negates and swaps
' the upper and lower limits of the entries with type code 11, then sets IsMirroredAlready.
' CreateRTToleranceFromXYZAxis looks up a tolerance entry by type. Clone makes a shallow copy of
' the record. Errors in Mirror and CreateRTToleranceFromXYZAxis are shown in a WPF message box
' instead of being rethrown.
Imports System.IO
Imports System.Xml.Serialization
Imports Xml = System.Xml

Namespace ProcessINSFile
''' <summary>
''' copied and modified from Class  CSVTGFelder    module Basistypen^ project Typen^ in .VLB-file Typen.vlb
''' </summary>
''' <remarks>
''' To initiate a Preview        clear of List^ Collection^            new Preview
''' </remarks>
<Serializable()> Public Class CSV_TG

    Implements ICloneable


    'Bezeichnung des Parameter = "Nominal-Entry", Feature Name, Set Name
    Protected _Name As String
    Protected _CSVInputLine As String
    ''' <summary>
    ''' NumberOfItems is stored on its own; this class does not keep it equal to Items.Count.
    ''' </summary>
    Protected _NumberOfItems As Integer
    Protected _IndexOfLineInCSVFile As Integer

    Protected _Items As New List(Of String)
    ''' <summary>
    ''' Created with the instance and exposed read-only, so callers can change the tolerance entries
    ''' but cannot replace the collection itself.
    ''' </summary>
    Protected _TolItems As New CSV_TOLS
    ''' <summary>
    ''' Mirror sets this flag but never checks it, so calling Mirror twice flips the limits back to
    ''' their original values, rounded to three decimals.
    ''' </summary>
    Protected _IsMirroredAlready As Boolean

    Public Overridable Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal Value As String)
            _Name = Value
        End Set
    End Property
    Public Property CSVInputLine() As String
        Get
            Return _CSVInputLine
        End Get
        Set(ByVal Value As String)
            _CSVInputLine = Value
        End Set
    End Property
    Public Overridable Property NumberOfItems() As Integer
        Get
            Return _NumberOfItems
        End Get
        Set(ByVal Value As Integer)
            _NumberOfItems = Value
        End Set
    End Property
    Public Overridable Property IndexOfLineInCSVFile() As Integer
        Get
            Return _IndexOfLineInCSVFile
        End Get
        Set(ByVal Value As Integer)
            _IndexOfLineInCSVFile = Value
        End Set
    End Property


    Public Overridable Property Items() As System.Collections.Generic.List(Of System.String)
        Get
            Return _Items
        End Get
        Set(ByVal Value As System.Collections.Generic.List(Of System.String))
            _Items = Value
        End Set
    End Property


    Public Overridable ReadOnly Property TolItems() As CSV_TOLS
        Get
            Return _TolItems
        End Get
    End Property

    Public Property IsMirroredAlready() As Boolean
        Get
            Return _IsMirroredAlready
        End Get
        Set(ByVal Value As Boolean)
            _IsMirroredAlready = Value
        End Set
    End Property


    '''**************************************************************************
    '''**************************************************************************
    ''' <summary>
    ''' Create a RT-tolerance knowing the dimension type PSX, PSY or PSZ^ and all
    ''' necessary tolerance data from a CSV_TG typed object
    ''' Result of RT-tolerance is returned by property CSVTOLSet
    ''' </summary>
    '''**************************************************************************
    '''**************************************************************************
    Public Function CreateRTToleranceFromXYZAxis(ByVal sAxisType As String) As CSV_TOL


        Dim pCSV_TOL As CSV_TOL = Nothing

        Try
            ' A Nothing result from FindByType means no entry of that type exists; any exception
            ' thrown by the lookup is shown to the user and swallowed.
            pCSV_TOL = TolItems.FindByType(sAxisType)
            If pCSV_TOL Is Nothing Then

                Return Nothing
            End If
        
        Catch ex As Exception
            System.Windows.MessageBox.Show(ex.Message, "CSV_TG^- CreateRTToleranceFromXYZAxis()", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Exclamation)
        End Try

        Return Nothing
    End Function


    '''*********************************************************
    '''*********************************************************
    ''' <summary>
    ''' This function mirrors the CSV_TG-object about the y-axis
    ''' <seealso cref="clsBFAttribteHandling,Afx_Tole_CSV_TG_Mirror"/>
    ''' File name: CSV.bas
    ''' </summary>
    '''*********************************************************
    '''*********************************************************
    Public Function Mirror() As Boolean

        Try
            Dim lLowerToleranz As Double
            Dim lUpperToleranz As Double
            Dim aCSV_Tole As CSV_TOL

            ' Shift the tolerance-items into the negative Half-plane
            For Each aCSV_Tole In Me.TolItems
                ' Only entries whose Type text is exactly 11 are changed; all other tolerance
                ' types are left untouched.
                Select Case aCSV_Tole.Type
                    Case "11"
                        ' Both limits are read into locals first, because the second assignment
                        ' needs the original upper value.
                        lUpperToleranz = ClsCSVFeatures.ToDouble(aCSV_Tole.Upper)
                        lLowerToleranz = ClsCSVFeatures.ToDouble(aCSV_Tole.Lower)
                        ' Negating and swapping keeps the band ordered: upper 0.5 and lower -0.2
                        ' become upper 0.200 and lower -0.500. N3 formats with three decimals in
                        ' the current culture, which may add group separators or use a comma as
                        ' the decimal point.
                        aCSV_Tole.Upper = String.Format("{0,0:N3}", -lLowerToleranz)
                        aCSV_Tole.Lower = String.Format("{0,0:N3}", -lUpperToleranz)

                End Select
            Next aCSV_Tole
            ' Reached only if the loop finished without an exception, and set even when no entry
            ' had type 11.
            IsMirroredAlready = True
            Return True
        Catch ex As Exception
            System.Windows.MessageBox.Show(ex.Message, "CSV_TG - Mirror()", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Exclamation)
            Return False
        End Try


    End Function

    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' MemberwiseClone copies the field references, so Items and TolItems are shared with the
        ' original. Mirroring the clone therefore also changes the original's tolerance limits,
        ' while IsMirroredAlready is set only on the clone.
        Return Me.MemberwiseClone()


    End Function

End Class
End Namespace
