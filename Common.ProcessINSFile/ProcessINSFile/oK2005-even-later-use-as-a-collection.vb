' Provides a change-tracking base class and three wrappers, one per K-field enum, each holding a
' single enum value that defaults to NONE. The base raises PropertyChanged whenever
' IsChangeDetected or IsChangeReason is assigned. Each wrapper's sValue turns NONE into an empty
' string and any other value into its enum name, the text GetTraceFieldValue joins into trace
' field text.
Imports System.ComponentModel


Namespace ProcessINSFile

    <Serializable()> Public Class oChangeMangerBase
        Implements INotifyPropertyChanged

        Private _IsChangeDetected As Boolean
        Public Property IsChangeDetected As Boolean
            Get
                IsChangeDetected = _IsChangeDetected
            End Get
            Set(ByVal value As Boolean)
                _IsChangeDetected = value
                ' Raised on every assignment, even when the value does not change.
                OnPropertyChanged("IsChangeDetected")
            End Set
        End Property

        ''' <summary>
        ''' Starts as an empty list; adding items to it raises no event, and only replacing the
        ''' whole list does.
        ''' </summary>
        Dim _IsChangeReason As New List(Of String)
        Public Property IsChangeReason As List(Of String)
            Get
                IsChangeReason = _IsChangeReason
            End Get
            Set(ByVal value As List(Of String))
                _IsChangeReason = value
                OnPropertyChanged("IsChangeReason")
            End Set
        End Property

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Protected Overridable Sub OnPropertyChanged(ByVal propertyName As String)
            'OnPropertyChanged can then be overridden in a descendant if required.
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub

    End Class

    <Serializable()> Public Class oK2005
        Inherits oChangeMangerBase

        ''' <summary>
        ''' NONE marks the field as unset, and GetTraceFieldValue skips it.
        ''' </summary>
        Protected _value As ENUM_K2005 = ENUM_K2005.NONE
        Public Property Value As ENUM_K2005
            Get
                Value = _value
            End Get
            Set(ByVal newValue As ENUM_K2005)
                ' Unlike the base properties, setting Value raises no PropertyChanged event.
                _value = newValue
            End Set
        End Property

        Public ReadOnly Property sValue As String
            Get
                ' Example: NONE gives an empty string, and any other member gives its name.
                sValue = If(Me.Value = ENUM_K2005.NONE, String.Empty, _value.ToString)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Same pattern as oK2005, holding an ENUM_K2006 value.
    ''' </summary>
    <Serializable()> Public Class oK2006
        Inherits oChangeMangerBase

        Protected _value As ENUM_K2006 = ENUM_K2006.NONE
        Public Property Value As ENUM_K2006
            Get
                Value = _value
            End Get
            Set(ByVal newValue As ENUM_K2006)
                _value = newValue
            End Set
        End Property

        Public ReadOnly Property sValue As String
            Get
                sValue = If(Me.Value = ENUM_K2006.NONE, String.Empty, _value.ToString)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Same pattern as oK2005, holding an ENUM_K2434 value.
    ''' </summary>
    <Serializable()> Public Class oK2434
        Inherits oChangeMangerBase

        Protected _value As ENUM_K2434 = ENUM_K2434.NONE
        Public Property Value As ENUM_K2434
            Get
                Value = _value
            End Get
            Set(ByVal newValue As ENUM_K2434)
                _value = newValue
            End Set
        End Property

        Public ReadOnly Property sValue As String
            Get
                sValue = If(Me.Value = ENUM_K2434.NONE, String.Empty, _value.ToString)
            End Get
        End Property
    End Class

End Namespace
