' Holds two independent serializable types that share no state and need no call order.
' StatusFeatures is a list of clsStatusFeature entries, with a lookup that tells whether an entry
' with the same CSV feature name, status and type is already in the list. TG_OutputFlags is a bag
' of nine Boolean flags, all False on construction, that can be duplicated with Clone.
Option Explicit On

Imports System.Collections.ObjectModel

Imports Common.PCDWrapper
Imports System.Diagnostics
Imports System.Windows

Imports Common.Math
Imports System.Math

Namespace ProcessINSFile
    ''' <summary>
    ''' Inherits Collection(Of clsStatusFeature), so indexing, Remove and Count come from the base
    ''' class; only Add and the duplicate lookup are defined here.
    ''' </summary>
    <System.Serializable()> _
    Public Class StatusFeatures
        Inherits System.Collections.ObjectModel.Collection(Of clsStatusFeature)

        ''' <summary>
        ''' Forwards straight to the base Add, so the item still goes through Collection's
        ''' InsertItem; the ByRef argument is never reassigned here.
        ''' </summary>
        Overloads Sub Add(ByRef Item As clsStatusFeature)

            MyBase.Add(Item)

        End Sub

        ''' <summary>
        ''' Scans linearly and stops at the first entry whose feature name, status and type all
        ''' equal the arguments. Status is passed ByRef but only read. The result defaults to False,
        ''' so an empty list or a scan with no match returns False.
        ''' </summary>
        Public Function IsFeatureAlreadyInList(ByVal CSVFeat As ClsCSVFeature, ByRef Status As ENUM_STATUS, ByVal Type As ENUM_STATUS_TYPE) As Boolean

            Dim objStatusFeature As clsStatusFeature = Nothing

            Try

                For Each objStatusFeature In Me

                    ' All three keys must match; for example, an entry with the same feature name
                    ' and status but a different Type does not count as already in the list.
                    If objStatusFeature.CSVFeature.CSVFeatureName = CSVFeat.CSVFeatureName AndAlso objStatusFeature.Status = Status AndAlso objStatusFeature.Type = Type Then
                        IsFeatureAlreadyInList = True
                        Exit For
                    End If

                Next

            Catch ex As Exception
                ' If CSVFeat, or an entry's CSVFeature, is Nothing, the member access throws. The
                ' message box reports it, and the function returns False because True is set only
                ' on a match.
                System.Windows.MessageBox.Show(ex.Message, "IsFeatureAlreadyInList", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

        End Function

    End Class

    ''' <summary>
    ''' Each flag is a value-type Boolean, so the whole object is plain data that serializes and
    ''' clones field by field.
    ''' </summary>
    <System.Serializable()> _
    Public Class TG_OutputFlags
        Implements ICloneable

        ''' <summary>
        ''' Hiding the backing fields from the debugger leaves only the public properties visible.
        ''' The fields are Protected so derived classes can set them without going through the
        ''' properties.
        ''' </summary>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _IsXAddedMandatory As Boolean = False
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _IsYAddedMandatory As Boolean = False
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _IsZAddedMandatory As Boolean = False
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _Is_TolItem_1_ERuleDimension As Boolean = False
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _Is_TolItem_2_ERuleDimension As Boolean = False
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _Is_TolItem_3_ERuleDimension As Boolean = False
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _Is_TolItem_4_ERuleDimension As Boolean = False
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _Is_TolItem_5_ERuleDimension As Boolean = False
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _Is_TolItem_6_ERuleDimension As Boolean = False

        Public Property IsXAddedMandatory As Boolean
            Get
                Return _IsXAddedMandatory
            End Get
            Set(value As Boolean)
                _IsXAddedMandatory = value
            End Set
        End Property

        Public Property IsYAddedMandatory As Boolean
            Get
                Return _IsYAddedMandatory
            End Get
            Set(value As Boolean)
                _IsYAddedMandatory = value
            End Set
        End Property

        Public Property IsZAddedMandatory As Boolean
            Get
                Return _IsZAddedMandatory
            End Get
            Set(value As Boolean)
                _IsZAddedMandatory = value
            End Set
        End Property

        ''' <summary>
        ''' Indicates that the tol. item has a template flag (:) in the rule dimensions column
        ''' </summary>
        ''' <remarks></remarks>
        Public Property Is_TolItem_1_ERuleDimension As Boolean
            Get
                Return _Is_TolItem_1_ERuleDimension
            End Get
            Set(value As Boolean)
                _Is_TolItem_1_ERuleDimension = value
            End Set
        End Property


        ''' <summary>
        ''' Tolerance-item flags 1 to 6 are independent: each property reads and writes only its own
        ''' field, and none is derived from another.
        ''' </summary>
        Public Property Is_TolItem_2_ERuleDimension As Boolean
            Get
                Return _Is_TolItem_2_ERuleDimension
            End Get
            Set(value As Boolean)
                _Is_TolItem_2_ERuleDimension = value
            End Set
        End Property

        Public Property Is_TolItem_3_ERuleDimension As Boolean
            Get
                Return _Is_TolItem_3_ERuleDimension
            End Get
            Set(value As Boolean)
                _Is_TolItem_3_ERuleDimension = value
            End Set
        End Property

        Public Property Is_TolItem_4_ERuleDimension As Boolean
            Get
                Return _Is_TolItem_4_ERuleDimension
            End Get
            Set(value As Boolean)
                _Is_TolItem_4_ERuleDimension = value
            End Set
        End Property

        Public Property Is_TolItem_5_ERuleDimension As Boolean
            Get
                Return _Is_TolItem_5_ERuleDimension
            End Get
            Set(value As Boolean)
                _Is_TolItem_5_ERuleDimension = value
            End Set
        End Property

        Public Property Is_TolItem_6_ERuleDimension As Boolean
            Get
                Return _Is_TolItem_6_ERuleDimension
            End Get
            Set(value As Boolean)
                _Is_TolItem_6_ERuleDimension = value
            End Set
        End Property


        ''' <summary>
        ''' MemberwiseClone gives a fully independent copy because every field is a Boolean;
        ''' changing a flag on the clone leaves the source unchanged.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return MemberwiseClone()
        End Function
    End Class

End Namespace
