' Holds one named item of probe data and parses its text lines into connections, a connection type
' and autojoints. The three-argument constructor walks the lines once and fills ConnectDictionary
' with keys 1, 2, 3 in line order. It may also take the connection address from the parent item.
' GetConnect and GetComponentType later pick a connection, either the only one or the one at that
' address. IsProbe classifies the item by the type read from its ITEM: line. Each method shows a
' failure in a WPF message box and then rethrows it.
Imports System.Windows

Public Class ProbedatItem
#Region "Declarations"
    Private _ItemName As String
    Private _ParentProbedatItem As ProbedatItem
    Private _ListOfLinesPerItem As List(Of String)
    Private _HxPartName As String
    Private _ConnectionType As String
    Private _ComponentType As COMPONENTTYP
    Private _Tip As Tip
    Private _ConnectDictionary As Dictionary(Of Integer, Connect)
    Private _iConnectionAddress As Integer
    Private _JointDictionary As List(Of String) = New List(Of String)
    Private _AutojointDictionary As Dictionary(Of String, Autojoint)
#End Region
#Region "Subs and Functions"
    ''' <summary>
    ''' Takes only the key as ItemName. The value list is read into a local and not stored, so an
    ''' item made this way has no lines, connections or autojoints.
    ''' </summary>
    Public Sub New(LinesPerItemDictionaryEntry As KeyValuePair(Of String, List(Of String)))
        Dim sMsg As String
        Try
            sMsg = $"{ NameOf(ProbedatItem)} - Sub New()"
            _ItemName = LinesPerItemDictionaryEntry.Key
            Dim dictValueList As List(Of String) = LinesPerItemDictionaryEntry.Value
        Catch ex As Exception
            sMsg = "clsProbeData - Sub New()"
            MessageBox.Show(ex.Message, sMsg, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Throw
        End Try
    End Sub
    Public Sub New(Key As String, Value As List(Of String), ConnectedProbedatItem As ProbedatItem)
        Dim sMsg = $"{ NameOf(ProbedatItem)} - Sub New()"
        Dim sArr() As String

        Try
            If Key IsNot Nothing Then
                ' Only the text before the first space is kept, so "PROBE1 extra" gives ItemName
                ' "PROBE1". A key without spaces is kept whole.
                _ItemName = Key.Split(" "c)(0)
            End If
            _ParentProbedatItem = ConnectedProbedatItem
            _ListOfLinesPerItem = Value
            If ListOfLinesPerItem IsNot Nothing Then
                For Each Item As String In ListOfLinesPerItem
                    If Item.StartsWith("connect", StringComparison.CurrentCulture) = True Then
                        sArr = Item.Split(" "c)
                        ' Splitting on single spaces means repeated spaces add empty fields and
                        ' change the count, so such a line is reported rather than parsed.
                        If sArr.Count = 8 Then

                            Dim MyConnect As New Connect(sArr)
                            If ConnectDictionary Is Nothing Then
                                ' Created lazily, so ConnectDictionary stays Nothing for an item
                                ' without a valid connect line.
                                _ConnectDictionary = New Dictionary(Of Integer, Connect)
                            End If
                            ' Keys run 1, 2, 3 in line order. These are the addresses that
                            ' GetConnect and GetComponentType look up.
                            ConnectDictionary.Add(ConnectDictionary.Count + 1, MyConnect)

                        Else
                            MessageBox.Show($"Connect sArr.Count <> 8 - { ItemName}", sMsg, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                        End If
                    ElseIf Item.StartsWith("ITEM:", StringComparison.CurrentCulture) = True Then
                        sArr = Item.Split(" "c)
                        If sArr.Count = 2 Then
                            ' For example "ITEM: LSPX1H" sets ConnectionType to "LSPX1H". A later
                            ' ITEM: line overwrites an earlier one.
                            _ConnectionType = sArr(1)
                        Else
                            MessageBox.Show($"ITEM: sArr.Count <> 2 - { ItemName}", sMsg, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                        End If
                    ElseIf Item.StartsWith("autojoint", StringComparison.CurrentCulture) = True Then
                        Dim MyAutojoint As New Autojoint(Item)
                        If AutojointDictionary Is Nothing Then
                            _AutojointDictionary = New Dictionary(Of String, Autojoint)
                        End If
                        Select Case MyAutojoint.AngleName
                            Case "A", "B", "C"
                                ' Only angle names A, B and C are stored. A repeated one makes Add
                                ' throw and aborts construction.
                                AutojointDictionary.Add(MyAutojoint.AngleName, MyAutojoint)
                        End Select
                    End If
                Next
            End If
            ' A parent passed here may have no ConnectDictionary. Its address is inherited only
            ' when it has connections and an address above 0.
            If ConnectedProbedatItem IsNot Nothing AndAlso
                ConnectedProbedatItem.ConnectDictionary IsNot Nothing AndAlso
                ConnectedProbedatItem.ConnectDictionary.Count > 0 AndAlso
                ConnectedProbedatItem.iConnectionAddress > 0 Then
                ' Otherwise the address stays 0, and the caller can still set it through the
                ' property.
                Me.iConnectionAddress = ConnectedProbedatItem.iConnectionAddress
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, sMsg, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Throw
        End Try

    End Sub

    Enum COMPONENTTYP
        Connect
        Tip
    End Enum

    Public ReadOnly Property ItemName As String
        Get
            Return _ItemName
        End Get
    End Property


    Public ReadOnly Property ParentProbedatItem As ProbedatItem
        Get
            Return _ParentProbedatItem
        End Get
    End Property
    Public ReadOnly Property ListOfLinesPerItem As List(Of String)
        Get
            Return _ListOfLinesPerItem
        End Get
    End Property

    Public ReadOnly Property HxPartName As String
        Get
            Return _HxPartName
        End Get
    End Property

    Public ReadOnly Property ConnectionType As String
        Get
            Return _ConnectionType
        End Get
    End Property

    Public ReadOnly Property ComponentType As COMPONENTTYP
        Get
            Return _ComponentType
        End Get
    End Property

    Public ReadOnly Property Tip As Tip
        Get
            Return _Tip
        End Get
    End Property
    Public ReadOnly Property ConnectDictionary As Dictionary(Of Integer, Connect)
        Get
            Return _ConnectDictionary
        End Get
    End Property
    ''' <summary>
    ''' Set from the parent in the constructor when the parent has connections. GetComponentType
    ''' reads it as the address into another item's ConnectDictionary.
    ''' </summary>
    Public Property iConnectionAddress As Integer
        Get
            Return _iConnectionAddress
        End Get
        Set(value As Integer)
            _iConnectionAddress = value
        End Set
    End Property
    Public ReadOnly Property JointDictionary As List(Of String)
        Get
            Return _JointDictionary
        End Get
    End Property

    Public ReadOnly Property AutojointDictionary As Dictionary(Of String, Autojoint)
        Get
            Return _AutojointDictionary
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return $"{ ItemName}"
    End Function
    ''' <summary>
    ''' True only for the connection types TESASTAR_MP and LSPX1H, compared exactly. A Nothing
    ''' ConnectionType gives False.
    ''' </summary>
    Function IsProbe() As Boolean
        Dim bRet As Boolean = False
        Try
            Select Case ConnectionType
                Case "TESASTAR_MP", "LSPX1H"
                    bRet = True
            End Select

        Catch ex As Exception
            Dim sMsg = $"{ NameOf(ProbedatItem)} - {NameOf(IsProbe)}()"
            MessageBox.Show(ex.Message, sMsg, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Throw
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' Returns the Type of the only connection when there is one, otherwise the Type of the
    ''' connection whose key equals the given item's iConnectionAddress. With several connections
    ''' and no item it returns an empty string. An address that is not a key throws
    ''' KeyNotFoundException, which is shown and rethrown. ConnectionDescription is not read.
    ''' </summary>
    Function GetComponentType(ConnectionDescription As String, CurrentMultiConnetionProbeItem As ProbedatItem) As String
        Dim RetVal As String = String.Empty
        Dim sMsg = $"{ NameOf(ProbedatItem)} - {NameOf(GetComponentType)}()"
        Try
            If ConnectDictionary Is Nothing Then
                RetVal = False
                Return RetVal
            End If
            If ConnectDictionary.Count = 1 Then
                Return ConnectDictionary.Values(0).Type
            End If
            If CurrentMultiConnetionProbeItem IsNot Nothing Then
                Return ConnectDictionary(CurrentMultiConnetionProbeItem.iConnectionAddress).Type
            End If
        Catch ex As Exception

            MessageBox.Show(ex.Message, sMsg, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Throw
        End Try
        Return RetVal
    End Function
    ''' <summary>
    ''' With a single connection, that connection is returned whatever address is passed. With
    ''' several, the address must be one of the keys 1 to n, or an exception is shown and rethrown.
    ''' Returns Nothing when the item has no connections at all.
    ''' </summary>
    Function GetConnect(iConnectAddress As Integer) As Connect
        Dim RetVal As Connect = Nothing
        Dim sMsg = $"{ NameOf(ProbedatItem)} - {NameOf(GetConnect)}()"
        Try
            If Me.ConnectDictionary IsNot Nothing Then

                If Me.ConnectDictionary.Count = 1 Then
                    Return Me.ConnectDictionary.Values(0)
                ElseIf Me.ConnectDictionary.ContainsKey(iConnectAddress) Then
                    RetVal = Me.ConnectDictionary(iConnectAddress)
                    Return RetVal
                Else
                    Throw New Exception($"Connection for Tip not found")
                End If
            Else
                ' how can this be? No Connection?
                Return RetVal
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, sMsg, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Throw
        End Try
    End Function
#End Region
End Class
