Imports PCDLRN

Namespace ViewModel_TreeView
''' <summary>
''' Read-only view of a dimension command for the property grid. Every getter reads the live
''' command, so values reflect the program's current state at the time of the read.
''' </summary>
Public Class ViewModel_PCDIsDimension
    Inherits ViewModel_PCDCommand_Base

    ''' <summary>
    ''' Set once in the constructor and never replaced, so every getter reads through this one
    ''' reference; if it is Nothing, each property read throws a NullReferenceException.
    ''' </summary>
    Private ReadOnly _PCDDimensionCmd As DimensionCmd
    Private ReadOnly _PCDCmd As PCDLRN.Command

    ''' <summary>
    ''' With this constructor both command fields stay Nothing, so every property getter fails. Use
    ''' it only where no getter is read.
    ''' </summary>
    Public Sub New()
    End Sub

    Sub New(PCDCmd As PCDLRN.Command, ByVal parent As ViewModel_TreeView_Base)
        MyBase.New(PCDCmd, Nothing)
        _PCDCmd = PCDCmd
        ' DimensionCommand is read a single time here, and a Nothing PCDCmd makes this line throw.
        ' The held reference is then queried again on every property read.
        _PCDDimensionCmd = PCDCmd.DimensionCommand
    End Sub

    Public ReadOnly Property ID As String
        Get
            ' The ID is taken from the dimension view of the command, not from the base command
            ' object.
            Return _PCDDimensionCmd.ID
        End Get
    End Property

    Public ReadOnly Property Angle As Double
        Get
            ' Angle is returned as the raw double the command reports, with no unit conversion or
            ' rounding in this class.
            Return _PCDDimensionCmd.Angle
        End Get
    End Property

    Public ReadOnly Property ArrowMultiplier As Double
        Get
            ' The multiplier is passed through unchanged; this class does not check its range.
            Return _PCDDimensionCmd.ArrowMultiplier
        End Get
    End Property

    ''' <summary>
    ''' Members of enum type are turned into text with ToString so the grid shows a name, not a
    ''' number.
    ''' </summary>
    Public ReadOnly Property AXIS As String
        Get
            Return _PCDDimensionCmd.AXIS.ToString
        End Get
    End Property

    Public ReadOnly Property AxisLetter As String
        Get
            ' AxisLetter is already text and is returned as it is, without the ToString call that
            ' AXIS above needs.
            Return _PCDDimensionCmd.AxisLetter
        End Get
    End Property

    Public ReadOnly Property Bonus As Double
        Get
            ' Bonus is read live like the other numeric members, so it can change between two
            ' reads of the grid.
            Return _PCDDimensionCmd.Bonus
        End Get
    End Property

    ''' <summary>
    ''' The datum and feature names are returned exactly as the command holds them, without checks
    ''' or trimming.
    ''' </summary>
    Public ReadOnly Property Datum1 As String
        Get
            Return _PCDDimensionCmd.Datum1
        End Get
    End Property

    Public ReadOnly Property Datum2 As String
        Get
            ' Visual Basic matches member names without regard to case, so DATUM2 here and NOMINAL
            ' below reach the same members as any other spelling would.
            Return _PCDDimensionCmd.DATUM2
        End Get
    End Property

    Public ReadOnly Property Datum3 As String
        Get
            Return _PCDDimensionCmd.Datum3
        End Get
    End Property

    Public ReadOnly Property Datum1Modifier As String
        Get
            ' Each datum modifier is converted separately, so the three strings are read at
            ' slightly different moments.
            Return _PCDDimensionCmd.Datum1Modifier.ToString
        End Get
    End Property

    Public ReadOnly Property Datum2Modifier As String
        Get
            Return _PCDDimensionCmd.Datum2Modifier.ToString
        End Get
    End Property

    Public ReadOnly Property Datum3Modifier As String
        Get
            Return _PCDDimensionCmd.Datum3Modifier.ToString
        End Get
    End Property

    Public ReadOnly Property DevAngle As Double
        Get
            ' DevAngle is passed through without conversion, in the same way as Angle.
            Return _PCDDimensionCmd.DevAngle
        End Get
    End Property

    Public ReadOnly Property Deviation As Double
        Get
            ' Deviation is read from the command, not computed here from Measured and NOMINAL.
            ' Because each getter is a separate read, a grid that reads all three one after
            ' another can mix values from different moments if the program changes in between.
            Return _PCDDimensionCmd.Deviation
        End Get
    End Property

    Public ReadOnly Property DimensionModifier As String
        Get
            ' Converted to text so that the grid shows a name rather than a number.
            Return _PCDDimensionCmd.DimensionModifier.ToString
        End Get
    End Property

    Public ReadOnly Property Feat1 As String
        Get
            Return _PCDDimensionCmd.Feat1
        End Get
    End Property

    Public ReadOnly Property Feat2 As String
        Get
            Return _PCDDimensionCmd.Feat2
        End Get
    End Property

    Public ReadOnly Property Feat3 As String
        Get
            Return _PCDDimensionCmd.Feat3
        End Get
    End Property

    Public ReadOnly Property GraphicalAnalysis As Boolean
        Get
            ' GraphicalAnalysis and TextualAnalysis are plain booleans, so the grid shows them as
            ' true or false values.
            Return _PCDDimensionCmd.GraphicalAnalysis
        End Get
    End Property

    Public ReadOnly Property IsLocationAxis As Boolean
        Get
            ' IsLocationAxis and IsTruePosAxis are flags read from the live command on every
            ' access. They are never cached here.
            Return _PCDDimensionCmd.IsLocationAxis
        End Get
    End Property

    Public ReadOnly Property IsTruePosAxis As Boolean
        Get
            Return _PCDDimensionCmd.IsTruePosAxis
        End Get
    End Property

    Public ReadOnly Property Length As Double
        Get
            Return _PCDDimensionCmd.Length
        End Get
    End Property

    ''' <summary>
    ''' Max, Min, Measured, NOMINAL, Plus, Minus and OutTol are passed through without rounding. Any
    ''' formatting is left to the view.
    ''' </summary>
    Public ReadOnly Property Max As Double
        Get
            Return _PCDDimensionCmd.Max
        End Get
    End Property

    Public ReadOnly Property Measured As Double
        Get
            Return _PCDDimensionCmd.Measured
        End Get
    End Property

    Public ReadOnly Property Min As Double
        Get
            Return _PCDDimensionCmd.Min
        End Get
    End Property

    Public ReadOnly Property Minus As Double
        Get
            Return _PCDDimensionCmd.Minus
        End Get
    End Property

    Public ReadOnly Property NOMINAL As Double
        Get
            Return _PCDDimensionCmd.NOMINAL
        End Get
    End Property

    Public ReadOnly Property OutputMode As String
        Get
            ' The output mode is shown as text and cannot be set through this read-only property.
            Return _PCDDimensionCmd.OutputMode.ToString
        End Get
    End Property

    Public ReadOnly Property OutTol As Double
        Get
            Return _PCDDimensionCmd.OutTol
        End Get
    End Property

    Public ReadOnly Property ParallelPerpendicular As String
        Get
            ' Converted with ToString like the other enum-typed members.
            Return _PCDDimensionCmd.ParallelPerpendicular.ToString
        End Get
    End Property

    Public ReadOnly Property Plus As Double
        Get
            Return _PCDDimensionCmd.Plus
        End Get
    End Property

    Public ReadOnly Property Profile As String
        Get
            ' The profile setting is turned into text here and is never changed by this class.
            Return _PCDDimensionCmd.Profile.ToString
        End Get
    End Property

    Public ReadOnly Property RadiusType As String
        Get
            Return _PCDDimensionCmd.RadiusType.ToString
        End Get
    End Property

    Public ReadOnly Property TextualAnalysis As Boolean
        Get
            Return _PCDDimensionCmd.TextualAnalysis
        End Get
    End Property

    Public ReadOnly Property TruePositionDatumModifier As String
        Get
            ' Both true position modifiers and TruePosUseAxis below are converted to text on every
            ' read.
            Return _PCDDimensionCmd.TruePositionDatumModifier.ToString
        End Get
    End Property

    Public ReadOnly Property TruePositionModifier As String
        Get
            Return _PCDDimensionCmd.TruePositionModifier.ToString
        End Get
    End Property

    Public ReadOnly Property TruePosUseAxis As String
        Get
            Return _PCDDimensionCmd.TruePosUseAxis.ToString
        End Get
    End Property

    Public ReadOnly Property Units As String
        Get
            ' Units is shown as text only. Length, Max, Min and the tolerances are not converted
            ' to match it in this class.
            Return _PCDDimensionCmd.Units.ToString
        End Get
    End Property

End Class
End Namespace
