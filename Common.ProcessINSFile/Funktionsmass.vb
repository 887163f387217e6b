' Data holders with no logic of their own: Funktionsmass carries text fields, an optional bitmap,
' a list of point names and a list of tolerance records, and Toleranzausrichtung pairs one
' ENUM_MERKMALAXIS value with an upper and a lower tolerance. The list properties hand out the
' stored list references, so a caller that adds to them changes the owning object's state
' directly.
Imports System.Drawing

Public Class Funktionsmass

    Protected _PosNr As String
    Protected _ID As String
    Protected _Benennung As String
    Protected _Bemerkung As String
    Protected _Cpk As String
    Protected _DimensionBitmap As Bitmap

    ''' <summary>
    ''' Both lists are created with the object, so their getters return Nothing only if a caller
    ''' assigns Nothing through the setter.
    ''' </summary>
    Protected _Messpunkte As New List(Of String)
    Protected _ToleranzAusrichtung As New List(Of Toleranzausrichtung)

    Property PosNr() As String
        Get
            Return _PosNr
        End Get
        Set(ByVal Value As String)
            _PosNr = Value
        End Set
    End Property

    Property ID() As String
        Get
            Return _ID
        End Get
        Set(ByVal Value As String)
            _ID = Value
        End Set
    End Property

    Property Benennung() As String
        Get
            Return _Benennung
        End Get
        Set(ByVal Value As String)
            _Benennung = Value
        End Set
    End Property

    Property Bemerkung() As String
        Get
            Return _Bemerkung
        End Get
        Set(ByVal Value As String)
            _Bemerkung = Value
        End Set
    End Property

    Property Cpk() As String
        Get
            Return _Cpk
        End Get
        Set(ByVal Value As String)
            _Cpk = Value
        End Set
    End Property

    Property DimensionBitmap() As Bitmap
        Get
            Return _DimensionBitmap
        End Get
        Set(ByVal Value As Bitmap)
            _DimensionBitmap = Value
        End Set
    End Property

    Property Messpunkte() As List(Of String)
        Get
            Return _Messpunkte
        End Get
        Set(ByVal Value As List(Of String))
            _Messpunkte = Value
        End Set
    End Property

    Property ToleranzAusrichtung() As List(Of Toleranzausrichtung)
        Get
            Return _ToleranzAusrichtung
        End Get
        Set(ByVal Value As List(Of Toleranzausrichtung))
            _ToleranzAusrichtung = Value
        End Set
    End Property

    ''' <summary>
    ''' New Integer yields 0, so Art reads 0 until it is set.
    ''' </summary>
    Private _Art As New Integer
    Property Art() As Integer
        Get
            Return _Art
        End Get
        Set(ByVal Value As Integer)
            _Art = Value
        End Set
    End Property

End Class

''' <summary>
''' Marked serializable so BinaryFormatter, as used by ADObjectCloner.DeepCopy, can copy instances;
''' its fields are one enum and two doubles.
''' </summary>
<Serializable()>
Public Class Toleranzausrichtung

    ''' <summary>
    ''' Defaults to NONE, so an instance from the parameterless constructor has no axis and both
    ''' tolerances at 0.
    ''' </summary>
    Protected _Ausrichtung As ENUM_MERKMALAXIS = ENUM_MERKMALAXIS.NONE
    Protected _OTol As Double
    Protected _UTol As Double

    Public Sub New()

    End Sub

    Public Sub New(Toleranzausrichtung As ENUM_MERKMALAXIS, ObereToleranz As Double, UntereToleranz As Double)

        Me.Ausrichtung = Toleranzausrichtung
        Me.OTol = ObereToleranz
        Me.UTol = UntereToleranz

    End Sub

    Property Ausrichtung As ENUM_MERKMALAXIS
        Get
            Return _Ausrichtung
        End Get
        Set(ByVal Value As ENUM_MERKMALAXIS)
            _Ausrichtung = Value
        End Set
    End Property

    Property OTol As Double
        Get
            Return _OTol
        End Get
        Set(ByVal Value As Double)
            _OTol = Value
        End Set
    End Property

    Property UTol As Double
        Get
            Return _UTol
        End Get
        Set(ByVal Value As Double)
            _UTol = Value
        End Set
    End Property

    ''' <summary>
    ''' The explicit values fix each member's integer, and NONE is the default used by _Ausrichtung.
    ''' </summary>
    Public Enum ENUM_MERKMALAXIS
        X = 0
        Y = 1
        Z = 2
        D = 3
        NONE = 4
    End Enum

End Class
